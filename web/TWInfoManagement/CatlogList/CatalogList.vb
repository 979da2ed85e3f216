''' <summary>
''' The list layouts and the tool bar that 144's CatalogListControl names and no part holds, written
''' from it: each layout is given a PageDate and shows its rows as 272's unit list
''' (TWInfoManagement_CatalogList_Dw) does, in a markup of its own (TWInfoManagement/CatlogList/).
''' </summary>
Public Class TWInfoManagement_CatalogList_Ry
    Inherits TWInfoManagement_CatalogList_Dw
End Class

Public Class TWInfoManagement_CatalogList_Ts
    Inherits TWInfoManagement_CatalogList_Dw
End Class

Public Class TWInfoManagement_CatlogList_CatalogList_Rp
    Inherits TWInfoManagement_CatalogList_Dw
End Class

''' <summary>The control's tool bar field: the control uses nothing of it.</summary>
Public Class TWInfoManagement_CatalogList_ToolBar
    Inherits System.Web.UI.UserControl
End Class
