' When the subject field is non-empty, this creates a category under the parent taken from the CID
' query string, writes three extra fields onto the new record, and hands the new ID back to the
' dialog's opener before closing it; otherwise it only shows an alert.
Partial Class Client_Management_CMAddCmCat
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        If Subject.Value <> "" Then
            Dim AddCate As New GARRAVEX.Catalog.AddCategory(CLng(Request.QueryString("CID")))
            AddCate.AC_ToID = CLng(Request.QueryString("CID"))
            AddCate.AC_Subject = Subject.Value
            AddCate.AC_Suffix = "#Category"
            AddCate.AC_GeogID = GeogId.Value
            AddCate.AC_Author = Author.Value
            AddCate.AC_Description = Des.Value
            AddCate.AC_QZH = String.Empty
            AddCate.AC_Tag = Tag.Value
            Dim ioid As Long
            ' The returned ID keys the field writes below, so those writes must follow this call.
            ioid = AddCate.AC_AddCategory()
            Dim dbcd As New GARRAVEXLibrary.GARRAVEX_AddCategory
            dbcd.P_ReFieldValue(ioid, "ZTC", ZTC.Value)
            dbcd.P_ReFieldValue(ioid, "FLH", FLH.Value)
            dbcd.P_ReFieldValue(ioid, "GDBH", "mireMexCM")

            ' Response.End stops the page here, so no further page markup follows the script.
            Response.Write("<Script>window.returnValue=" & CStr(ioid) & ";window.close()</Script>")
            Response.End()
        Else
            Response.Write("<Script>alert('请输入文件夹名称!');</Script>")
        End If
    End Sub

End Class
