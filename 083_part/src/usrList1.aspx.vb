' On each load, sets UserTree1 to single selection, with a client-side click script and the row
' filter "IsMember=0".
Partial Class UserManager_usrList1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserTree1._OneSelect = True
        UserTree1._Onclick = "a(this.CName,this.Phone);"
        UserTree1._RowFilter = "IsMember=0"
    End Sub

End Class
