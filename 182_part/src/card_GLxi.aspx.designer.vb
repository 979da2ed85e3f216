Partial Public Class Property_Card_GLXi

    '''<summary>
    '''TabGL control.
    '''</summary>
    '''<remarks>
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TabGL As Global.System.Web.UI.WebControls.Table
End Class
