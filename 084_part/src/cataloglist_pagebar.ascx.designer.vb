Partial Public Class TWInfoManagement_CatalogList_pageBar

    '''<summary>
    '''BarGru control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BarGru As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
