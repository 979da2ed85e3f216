Imports System.Web.HttpContext

Partial Public Class Control_HtmlEditor_MediaEditor
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Filled on each load; pramSV and pramDB start from ClsPub and may be replaced by the query
    ''' string.
    ''' </summary>
    Protected MType, pramSV, pramDB As String
    Protected CID As Integer
    Protected TAB, Text As String

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MType = Request.QueryString("MType")
        ' CInt throws an InvalidCastException when CID is not numeric.
        CID = CInt(Request.QueryString("CID"))
        TAB = Request.QueryString("TAB")
        Text = Request.QueryString("Text")
        If ClsPub.SV <> Nothing Then pramSV = ClsPub.SV
        If ClsPub.DB <> Nothing Then pramDB = ClsPub.DB

        ' A non-empty SV in the query string replaces the ClsPub value; for example, ClsPub gives
        ' "A" and ?SV=B gives "B", while a missing SV compares equal to "" and keeps "A".
        If Request.QueryString("SV") <> pramSV And Request.QueryString("SV") <> "" Then pramSV = Request.QueryString("SV")
        If Request.QueryString("DB") <> pramDB And Request.QueryString("DB") <> "" Then pramDB = Request.QueryString("DB")
    End Sub
End Class
