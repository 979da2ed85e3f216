' Adds a category under the catalog whose ID comes from the CID query value. Loading shows that
' catalog's subject, and clicking the button creates the category from the typed name, hands the
' add call's result back to the opener as the dialog's return value, and closes the window.
Partial Class Client_Management_CMAddCat
    Inherits System.Web.UI.Page
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dbcf As New GARRAVEXLibrary.GARRAVEX_File

        ' CLng throws when CID is missing or not numeric, so the page fails before showing
        ' anything.
        Subject.Text = dbcf.F_Get_Catalog_Columns_Value(CLng(Request.QueryString("CID")), "subject").ToString
    End Sub

    Private Sub Button1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.ServerClick

        ' An empty name skips the add and only shows a browser alert.
        If Text1.Value <> "" Then
            Dim resulti As Long
            Dim ch As New GARRAVEX.Catalog.AddCategory
            ch.AC_ToID = CLng(Request.QueryString("CID"))
            ch.AC_Subject = Text1.Value
            ch.AC_Suffix = "#Category"
            ch.AC_QZH = String.Empty
            ch.AC_Tag = String.Empty

            resulti = ch.AC_AddCategory()

            ' Response.End then stops the page, so this script is the last thing written to the
            ' response.
            Response.Write("<Script>window.returnValue=" & CStr(resulti) & ";window.close()</Script>")
            Response.End()

        Else
            Response.Write("<Script>alert('请输入文件夹名称!');</Script>")
        End If

    End Sub
End Class
