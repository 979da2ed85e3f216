Imports ZaltaTro
Imports HtmlEdit
Imports GARRAVEX

''' <summary>
''' Lets a user edit an HTML document attached to a record and save it back as GB2312-encoded bytes.
''' The record id (CID) and storage table (TAB) come from the query string. On a plain request,
''' Page_Load fills the editor through GetFileContent and Cstring. When the form posts tType "Save",
''' the editor HTML is encoded and stored, and script tells the parent window to close. For the
''' "daybookfiles" table, saving first writes a log entry whose new id becomes the key the content
''' is stored under.
''' </summary>
Public Class Property_Card_ZW
    Inherits System.Web.UI.Page
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents POSTIL As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents TDLow As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents FormZW As System.Web.UI.HtmlControls.HtmlForm

#Region " Web 窗体设计器生成的代码 "

#End Region
    Private tType As String
    Private CID As Long
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' A past absolute expiry plus no-cache headers make the browser fetch fresh content each time
    ''' the editor opens; buffering lets these headers be set before any output.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        EditControl1.ControlHeight = 380
        Dim tabName As String
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        CID = CLng(Request.QueryString("CID"))
        tabName = Request.QueryString("TAB")
        ' A zero id stops everything, so nothing is loaded or saved and TDLow keeps its controls.
        If CID = 0 Then Exit Sub
        tType = Request.Form("tType")
        ' Only a posted "Save" stores content; any other request goes to the load branch below.
        If tType = "Save" Then
            If tabName = "daybookfiles" Then
                '记录文件操作日志
                Dim clsaddday As New ZaltaTro.ClTo_A.Cls_AddDayBook
                Dim dt As DataTable
                With clsaddday
                    CType(clsaddday, ClToMod.ClsAcNec).CID = CID
                    .Address = ""
                    .Description = ""
                    .Author = ClsPub.curCName
                    .Process = "批注"
                    .Time = Now.ToString
                    Dim DayConn As System.Data.SqlClient.SqlConnection = UserConn.GetSqlDBconn
                    dt = .AddDayBook(DayConn)
                    DayConn.Close()
                End With
                ' If no table comes back, the popup is closed without saving; an empty table keeps
                ' the query-string CID.
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        CID = CLng(dt.Rows(0)("id"))
                    End If
                Else
                    Response.Write("<Script>window.close();</Script>")
                    Exit Sub
                End If
            End If
            Dim rtf() As Byte
            Dim strB As System.Text.Encoding
            ' GB2312 matches the decoding in Cstring, so saved text reads back unchanged.
            strB = System.Text.Encoding.GetEncoding("gb2312")
            rtf = strB.GetBytes(EditControl1.GetInnerHTML_hasImg(CID))
            ' Defaults to "FILES" here, while GetFileContent defaults to "Files" when reading.
            If tabName = "" Then
                tabName = "FILES"
            End If
            Dim PicConn As System.Data.SqlClient.SqlConnection
            PicConn = UserConn.GetSqlDBconn
            Try
                ClToMod.rsToBin(rtf, CID, UserConn.UserUID, ".htm", tabName, PicConn, "", 0)
            Finally
                PicConn.Close()
            End Try
            ' Response.End in either branch stops the page, so the TDLow clearing below runs only
            ' on the load path.
            If tabName = "FILES" Then
                Response.Write("<script>parent.isClose++;</script>")
                Response.End()
            Else
                ' Escapes the name for a single-quoted script string, e.g. a'b becomes a\'b;
                ' turning "<" into \x3C keeps "</Script>" from ending the block early.
                Dim jsTab As String = tabName.Replace("\", "\\").Replace("'", "\'").Replace("<", "\x3C").Replace(vbCr, "\r").Replace(vbLf, "\n")
                Response.Write("<Script>parent.returnValue='" & jsTab & "';parent.closeWin();</Script>")
                Response.End()
            End If
        ElseIf tabName <> "daybookfiles" Then
            Dim dt As DataTable = GetFileContent(CID, tabName)
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)("Content")) Then
                    EditControl1.content_innerHTML = Cstring(dt.Rows(0)("Content"))
                End If
            End If
        End If
        ' Reached with an empty name only when loading, because saving replaces it with "FILES"
        ' and then ends the response.
        If tabName = "" Then
            TDLow.Controls.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reads the stored document for a record, sending the current user's id and password along
    ''' with the record id and table name.
    ''' </summary>
    Public Function GetFileContent(ByVal CID As Long, ByVal Tab As String) As DataTable
        If Tab = "" Then Tab = "Files"
        Dim clsget As New ZaltaTro.ClTo_G.Cls_GetRtfFile
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        With clsget
            CType(clsget, ClToMod.ClsAcNec).CID = CID
            .TableName = Tab
            CType(clsget, ClToMod.ClsAcNew).OperationUid = UserConn.UserUID
            CType(clsget, ClToMod.ClsAcNew).Password = UserConn.UserPsw
            Dim FileConn As System.Data.SqlClient.SqlConnection = UserConn.GetSqlDBconn
            Dim dt As DataTable = .GetRtfFile(FileConn)
            FileConn.Close()
            Return dt
        End With
    End Function


    ''' <summary>
    ''' Decodes stored bytes as GB2312; an empty array gives "".
    ''' </summary>
    Public Function Cstring(ByRef by() As Byte) As String
        If by.Length > 0 Then
            Dim chars() As Char
            Dim strb As System.Text.Encoding
            strb = System.Text.Encoding.GetEncoding("gb2312")
            chars = strb.GetChars(by, 0, by.Length)
            Dim str As New String(chars)
            Return str
        End If
        Return ""
    End Function

End Class
