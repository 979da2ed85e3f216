' Runs one of two steps on the record given by the query value CID, using a connection from
' ClsPub.cnQuatatix. On first load it asks Cls_ExecFunc for "#FileTpls" rows and points the
' IFRAME_ZW frame at Card_OT.aspx with the first row's ID. On a postback with TaoCID filled, it
' runs Cls_FromFileTpls with TaoCID as source and CID as target on the same server and database.
' It then hands the result to the parent window by script and closes it.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports ZaltaTro


Public Class Property_TaoYongZW
    Inherits System.Web.UI.Page


    Private clpub As New ClsPub
#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents TaoCID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents IFRAME_ZW As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents FormTYZW As System.Web.UI.HtmlControls.HtmlForm

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cnMy As SqlClient.SqlConnection
        cnMy = clpub.cnQuatatix()
        Try
        If Page.IsPostBack = True Then
            ' An empty TaoCID writes no script, so the parent window stays open.
            If TaoCID.Value <> "" Then
                Dim ThisCID As Long
                ThisCID = Request.QueryString("CID")

                Dim fromfiletpls_class As New ClTo_F.Cls_FromFileTpls
                With fromfiletpls_class
                    .FromServerName = cnMy.DataSource
                    .FromDatabaseName = cnMy.Database
                    .FromCID = CInt(TaoCID.Value)
                    .ToCID = ThisCID
                    ' ThisCID is overwritten here, so the parent receives this method's return
                    ' value, not the query CID.
                    ThisCID = .FromFileTpls(cnMy)
                End With

                Response.Write("<Script>parent.returnValue=" & ThisCID & ";parent.closeWin()</Script>")
            End If
        Else
            Dim execfunc_class As New ClTo_E.Cls_ExecFunc
            Dim openmycategory_class As New ClTo_O.Cls_OpenCategory

            Dim dt As DataTable

            With execfunc_class
                .XType = "#FileTpls"
                dt = .ExecFunc(cnMy)
            End With
            ' With no rows, no src is set and the frame stays blank.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                IFRAME_ZW.Attributes.Add("src", "Card_OT.aspx?Card=zwmb&CID=" & dt.Rows(0).Item("ID"))
            End If
        End If

        Finally
        ' The connection is closed on both paths and also when an exception propagates.
        If Not cnMy Is Nothing Then
            cnMy.Close()
        End If
        End Try

    End Sub
End Class
