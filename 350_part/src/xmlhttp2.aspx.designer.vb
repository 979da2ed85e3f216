Option Strict On
Option Explicit On

Partial Public Class File_Xmlhttp2

End Class
