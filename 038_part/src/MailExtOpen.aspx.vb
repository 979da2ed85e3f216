Partial Public Class soacsharp_MailExtOpen
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Streams a stored mail attachment to the browser as a download, keyed by three query-string
    ''' values.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _Connect As New GARRAVEX.UserConn.UserConn
        Dim _SqlConnection As System.Data.SqlClient.SqlConnection
        Dim _Cls_Mail_Ext As New ZaltaTro.ClTo_G.Cls_GetMail_Attach

        Dim _TB As DataTable
        ' CLng and CInt throw on a missing or non-numeric query-string value, before any database
        ' call.
        _Cls_Mail_Ext.CID = CLng(Request.QueryString("ItemID"))
        _Cls_Mail_Ext.Batch = CInt(Request.QueryString("BatchX"))
        _Cls_Mail_Ext.Sequence = CInt(Request.QueryString("SequenceX"))
        _SqlConnection = _Connect.GetSqlDBconn
        _TB = _Cls_Mail_Ext.GetMail_Attach(_SqlConnection)
        ' The connection is closed once the table is loaded; the rows are used after this from
        ' memory.
        _SqlConnection.Close()
        If Not IsNothing(_TB) Then
            Dim _Byte() As Byte
            Dim _FileName As String
            Dim _Suffix As String
            ' Only the first row is used; an empty table would throw here.
            _Byte = _TB.Rows(0).Item("Content")
            ' Subject is UTF-8 then URL-encoded so non-ASCII titles fit the header; a space
            ' becomes "+".
            _FileName = Web.HttpUtility.UrlEncode(System.Text.Encoding.UTF8.GetBytes(_TB.Rows(0).Item("Subject")))
            _Suffix = _TB.Rows(0).Item("Suffix")
            Response.ContentType = "Application/msword"
            Response.AddHeader("Content-Disposition", "attachment; filename=" & _FileName & _Suffix)
            Response.AddHeader("Content-Length", _Byte.Length.ToString)
            Response.Clear()
            Dim _IO As IO.Stream = Response.OutputStream
            _IO.Write(_Byte, 0, _Byte.Length)
            _IO.Close()
        End If

    End Sub
End Class
