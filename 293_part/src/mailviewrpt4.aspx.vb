Imports ZaltaTro

''' <summary>
''' Builds an overdue-handling reminder notice and records its dispatch. On first load, Page_Load
''' reads CID, BatchID, MailID and Sequence from the query string and fills the form from three
''' lookups on one connection. The catalog subject supplies the caption text. The batch's recipient
''' row matching MailID supplies the receiver and process. The user row found by that receiver's
''' name supplies the unit and contact fields. Button2_ServerClick is registered for Ajax and takes
''' the same ids plus a receiver name and description, which it writes as one process-trace record.
''' </summary>
Public Class MailViewRpt4
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Processor As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Process As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents CName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TraceCaption As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Tracer As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Time As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents unit As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents department As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents address As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents postalcode As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents officephone As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Ajax化相关
        Ajax.Utility.RegisterTypeForAjax(GetType(MailViewRpt4))
        '在此处放置用户代码以初始化页面
        If Not (Me.Page.IsPostBack) Then
            '参数列表：CID，BatchID,MailID,Sequence
            Dim cid As Long
            Dim bid As Int16
            Dim mid As Long
            Dim seq As Integer
            ' These conversions sit outside the Try, so a missing or non-numeric parameter throws
            ' from the page. A BatchID above 32767 overflows CShort.
            cid = CLng(Request.QueryString("CID"))
            bid = CShort(Request.QueryString("BatchID"))
            mid = CLng(Request.QueryString("MailID"))
            seq = CInt(Request.QueryString("Sequence"))
            '处理
            Dim Base As New ClsPub
            Dim Conn As SqlClient.SqlConnection = Nothing
            ' The Catch is empty, so a failed lookup silently leaves every field filled so far
            ' unchanged. Finally still closes the connection.
            Try
                Conn = Base.cnQuatatix
                '第一项：取方案名称
                Dim GetCatalog As New ClTo_G.Cls_GetCatalog
                GetCatalog.CID = cid
                Dim dtCatalog As DataTable = GetCatalog.GetCatalog(Conn)
                If Not dtCatalog Is Nothing Then
                    If dtCatalog.Rows.Count > 0 Then
                        ' The caption is set only when the catalog returns at least one row;
                        ' otherwise the text area keeps its markup value.
                        TraceCaption.Value = "你参与办理的《" & dtCatalog.Rows(0)("Subject") & "》，已超过约定时限，望予尽快办理。"
                    End If
                End If
                '查询本批参与办理者
                Dim GetTo As New ClTo_G.Cls_GetMailTo
                GetTo.Batch = bid
                GetTo.CID = cid
                dtCatalog = GetTo.GetMailTo(Conn)
                If Not dtCatalog Is Nothing Then
                    ' Only the first recipient row whose MailID matches is used. With no match,
                    ' CName, Processor and Process stay empty, and the user lookup below runs with
                    ' an empty name.
                    Dim rowTo() As DataRow = dtCatalog.Select("MailID=" & mid)
                    If rowTo.Length > 0 Then
                        CName.Value = CStr(rowTo(0)("Receiver"))
                        Processor.Value = CName.Value
                        ' strLength gives a display width in which wide characters count twice, so
                        ' the input box fits the name.
                        Processor.Size = strLength(Processor.Value)
                        Process.Value = CStr(rowTo(0)("Process"))
                    End If
                End If
                '填文件
                Tracer.Value = CName.Value       '传阅人
                ' The date uses the server culture's short date format.
                Time.Value = Date.Now.ToShortDateString()       '传阅时间

                Dim ClUser As New ClTo_G.Cls_GetUsers
                ClUser.Mode = 0 '按用户姓名
                ' The full-width colon is stripped so the name matches the user table even if the
                ' receiver text carries one.
                ClUser.Name = Processor.Value.Replace("：", "")
                dtCatalog = ClUser.GetUsers(Conn)
                If Not dtCatalog Is Nothing Then
                    If dtCatalog.Rows.Count > 0 Then
                        ' The DRZW value and a full-width colon are appended to the name; for
                        ' example, a name of two Chinese characters and a two-character DRZW
                        ' becomes six characters ending in "：".
                        Processor.Value = Processor.Value & Base.TrimNullEmpty(dtCatalog.Rows(0)("DRZW"), "") & "："

                        unit.Value = dtCatalog.Rows(0)("GZDW")
                        department.Value = dtCatalog.Rows(0)("SZBM")
                        address.Value = dtCatalog.Rows(0)("DWDZ")
                        postalcode.Value = "邮政编码：" & dtCatalog.Rows(0)("DWYB")
                        officephone.Value = "办公电话：" & dtCatalog.Rows(0)("BGDH")
                    End If
                End If
            Catch
            Finally
                If Not Conn Is Nothing Then
                    Conn.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counts characters, then adds one for each character whose Asc code, after adding 65536 to a
    ''' negative result, exceeds 255. For example, "张三a" gives 3 + 2 = 5 when both Chinese
    ''' characters fall outside 0..255. On Error Resume Next means any failure returns whatever was
    ''' assigned so far.
    ''' </summary>
    Function strLength(ByVal Str As String) As Integer
        On Error Resume Next
        Dim i, j, Char_Len As Integer
        If Len("汉字") = 2 Then
            Char_Len = Len(Str)
            j = Char_Len
            For i = 1 To Char_Len
                '中文字符经Asc计算后，超过255（ANSI 码范围）
                '得到的值小于0，所以必须加上65536
                Dim chrAsc As Integer = Asc(Mid(Str, i, 1))
                If chrAsc < 0 Then
                    chrAsc = chrAsc + 65536
                End If
                If chrAsc > 255 Then
                    j = j + 1
                End If
            Next
            strLength = j
        Else
            strLength = Len(Str)
        End If
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' The method is callable from client script through the type registered in Page_Load, with
    ''' read-write session access.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Button2_ServerClick(ByVal CNameR As String, ByVal Description As String, _
            ByVal Process As String, ByVal cid As Long, ByVal seq As Integer, ByVal bid As Int16, ByVal mid As Long) As Boolean
        Dim Base As New ClsPub
        Dim Conn As SqlClient.SqlConnection = Nothing
        Try
            '备注：选择传阅者为一个列表，手动输入传阅者作为后续处理，本处暂作一个传阅者处理
            Conn = Base.cnQuatatix
            Dim AddProcTrace As New ClTo_A.Cls_AddProcessTrace
            AddProcTrace.MailID = mid
            AddProcTrace.CID = cid
            AddProcTrace.Batch = bid
            AddProcTrace.Sequence = seq
            AddProcTrace.Mode = 2
            AddProcTrace.Process = Process
            ' Date.Now is read three times, so the three dates can differ by a few ticks.
            AddProcTrace.PSDate = Date.Now
            AddProcTrace.PSDate1 = Date.Now
            AddProcTrace.PSDate2 = Date.Now
            '完成处理者
            AddProcTrace.CNameR = CNameR
            AddProcTrace.SMSPhone = ""
            ' The sender name comes from a shared member of ClsPub rather than from the arguments.
            AddProcTrace.CNameT = ClsPub.curCName
            AddProcTrace.Description = Description
            Dim dtCatalog As DataTable = AddProcTrace.AddProcessTrace(Conn)
            ' The connection is closed on both the success and exception paths before returning.
            If Not Conn Is Nothing Then
                Conn.Close()
            End If
            ' Success means only that the call returned a table; its rows are not checked.
            If Not dtCatalog Is Nothing Then
                Return True
            Else
                Return False
            End If
        Catch
            If Not Conn Is Nothing Then
                Conn.Close()
            End If
            Return False
        End Try
    End Function
End Class
