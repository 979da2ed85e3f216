Partial Class UserManager_usrList4

    '''<summary>
    '''Text1 control.
    '''</summary>
    Protected WithEvents Text1 As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Button1 control.
    '''</summary>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DataList1 control.
    '''</summary>
    Protected WithEvents DataList1 As Global.System.Web.UI.WebControls.DataList
End Class
