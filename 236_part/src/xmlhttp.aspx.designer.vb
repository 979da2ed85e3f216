Option Strict On
Option Explicit On

Partial Public Class File_XMLHTTP

End Class
