' Module ClassTo_M, written from its caller (372_VeldeLix's PublicVar, which makes one Cls_MenuRight and
' calls nothing on it): the class of the procedure MenuRight, a node's context menu.
Public Module ClassTo_M
    Public Class Cls_MenuRight
        Inherits AToMod.ClsAcNec
    End Class
End Module
