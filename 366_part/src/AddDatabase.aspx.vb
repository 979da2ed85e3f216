Imports System.Data.SqlClient
Imports ZaltaTro
Imports ZaltaTro.ClTo_C


''' <summary>
''' Registers a database for the server named in the "SV" query string, as a dialog opened from a
''' framed tree page. On first load it reads the root description from system info, looks up the
''' server's description, and lists the server's databases from master into a dropdown, or shows a
''' text box if there are none. On submit it passes the server, the chosen or typed name, the posted
''' description and a status of 1 to the add routine. It then writes script that adds a tree node in
''' the opener's left frame, sends the right frame to the server page and closes the dialog, with
''' each value escaped by JsString.
''' </summary>
Public Class Def_AddDatabase
    Inherits System.Web.UI.Page
    Protected WithEvents hidSvDesc As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Submit1 As System.Web.UI.HtmlControls.HtmlInputSubmit
    ''' <summary>
    ''' Set only on the first load: the info value of the root_description row, or a fixed fallback
    ''' text when no such row exists.
    ''' </summary>
    Protected InterDes As String
    Protected ServerName As String
    Protected ServerDes As String
    Protected WithEvents F1 As System.Web.UI.HtmlControls.HtmlForm
#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器所必需的方法调用
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet

        '在此处放置初始化页的用户代码
        If Not Page.IsPostBack Then
            Dim ocls As New ClTo_G.Cls_GetQuatatix_Sys
            Dim ocp As New ClsPub
            Dim oDb As New ClTo_C.Cls_ConnectDb
            Dim cn As New SqlClient.SqlConnection
            Dim dv As DataView
            Dim dt As DataTable
            Try
                cn = ocp.cnQuatatix

                dv = New DataView(ocls.GetQuatatix_Sys(cn))
                ' Picks the system info row named root_description; if several match, only the
                ' first is used.
                dv.RowFilter = "infoName = 'root_description'"
                If dv.Count > 0 Then
                    InterDes = CStr(dv(0)("infovalue"))
                Else
                    InterDes = "整个网络"
                End If
                ' The submit handler reads the query string again instead of this field, because
                ' Protected fields are not kept between requests.
                ServerName = Trim(Request.QueryString("SV"))
                Dim oSr As New ClTo_G.Cls_GetServers
                oSr.OperationUid = ClsPub.OperationUid
                oSr.Password = ClsPub.Password
                oSr.LocalServerName = ""
                oSr.Name = ServerName
                dt = oSr.GetServers(cn)
                ' cn is replaced below, and the Finally block only closes the last connection, so
                ' this one is closed here.
                cn.Close()
                ' This expects GetServers to return at least one row for the name. If it returns
                ' none, Rows(0) throws into the Catch.
                If IsDBNull(dt.Rows(0)("Description")) = True Then
                    ServerDes = CStr(dt.Rows(0)("Name"))
                Else
                    ServerDes = CStr(dt.Rows(0)("Description"))
                End If
                ' ServerDes is not kept across the postback. The hidden field carries it to the
                ' submit handler.
                hidSvDesc.Value = ServerDes

                ' Opens master on the named server. Reusing cn means the Finally block closes and
                ' disposes this connection.
                oDb.ServerName = ServerName
                oDb.DatabaseName = "master"
                cn = oDb.Connect()

                ' Leaves out databases whose owner SID is 0x01, the sa login.
                Dim odap As New SqlClient.SqlDataAdapter("select * from sysdatabases where sid<>0x01", cn)
                ds = New DataSet
                odap.Fill(ds, 0)

                ' No filter and no sort, so every current row is shown. Binding Name as both text
                ' and value posts the database name itself as Select1.
                dv = New DataView(ds.Tables(0), "", "", DataViewRowState.CurrentRows)
                ' With no databases to list, a free-text box is shown instead.
                If ds.Tables(0).Rows.Count > 0 Then
                    Select1.DataSource = dv
                    Select1.DataTextField = "Name"
                    Select1.DataValueField = "Name"
                    Select1.DataBind()
                    Text1.Visible = False
                    Select1.Visible = True
                Else
                    Select1.Visible = False
                    Text1.Visible = True
                End If
                cn.Close()
            Catch
                ' Any failure in the lookups ends here. The page still renders with whatever
                ' fields were already set, and the user sees an alert.
                Response.Write("<script>alert('操作失败')</script>")
            Finally
                ' Close on an already closed SqlConnection does nothing, so this is harmless after
                ' the explicit Close calls above.
                If cn Is Nothing = False Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
    End Sub

    Private Sub Submit1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Submit1.ServerClick
        Dim ocp As New ClsPub
        ' This connection is closed in Finally but not disposed.
        Dim cn As SqlClient.SqlConnection = ocp.cnQuatatix
        Dim oA As New ClTo_A.Cls_AddDbname
        oA.OperationUid = ClsPub.OperationUid
        oA.Password = ClsPub.Password
        oA.ServerName = Trim(Request.QueryString("SV"))
        Dim RDatabaseName As String
        ' A hidden Text1 is not posted, and in VB a Nothing string equals "", so the select's
        ' value is used. Any typed text takes precedence.
        If Request.Form("Text1") = "" Then
            RDatabaseName = Request.Form("Select1")
        Else
            RDatabaseName = Request.Form("Text1")
        End If
        oA.DatabaseName = RDatabaseName
        oA.Description = Request.Form("Description")
        oA.Status = 1
        Try
            oA.AddDbname(cn)
            ' ActionKey is set only after AddDbname returns without throwing.
            ClsPub.ActionKey = "AddDataBase"
            Response.Write("<script>" & vbNewLine)
            ' The parent node is taken from ClsPub.curSV, not from the SV query string used for
            ' the insert.
            Response.Write("window.dialogArguments.top.left.frames[0].AddTreeNode(-1,'" & JsString(ClsPub.curSV) & "','" & JsString(oA.DatabaseName) & "',-1);")
            Response.Write("window.dialogArguments.top.right.location.href='../MisFrame/misServer.aspx?Sv=" & JsString(System.Web.HttpUtility.UrlEncode(oA.ServerName)) & "&SvDesc=" & JsString(System.Web.HttpUtility.UrlEncode(hidSvDesc.Value)) & "';" & vbNewLine)
            Response.Write("self.close();" & vbNewLine)
            Response.Write("</script>")
        Catch ex As Exception
            Response.Write("<script>alert('操作失败')</script>")
        Finally
            If cn Is Nothing = False Then
                cn.Close()
            End If
        End Try
    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            ' The AscW check also escapes non-ASCII letters. Each half of a surrogate pair is
            ' escaped separately, and JavaScript joins the halves back together.
            If (AscW(c) < 128 AndAlso Char.IsLetterOrDigit(c)) OrElse c = "_"c OrElse c = "."c OrElse c = "-"c OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

End Class
