Option Strict On
Option Explicit On

Partial Public Class TWInfoManagement_Recount_TSAJ

End Class
