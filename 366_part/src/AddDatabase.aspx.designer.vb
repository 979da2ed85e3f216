Option Strict On
Option Explicit On

Partial Public Class Def_AddDatabase
End Class
