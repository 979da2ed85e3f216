Imports System.Web.UI.HtmlControls
Imports System.Web.UI

''' <summary>
''' Renders a stored HTML form for a mail process step and writes edited field values back through
''' the same control. On Load it either rebuilds the form from the database or, if SaveControlText
''' is set, saves that posted markup instead. The host must set NowProcess before Load runs, and
''' SaveControlText too when saving.
''' </summary>
Public Class ProcessMail_ProcessForm
    Inherits System.Web.UI.UserControl

    Protected WithEvents PageControl As HtmlGenericControl

    Public Enum Mode
        ''' <summary>
        ''' 只读
        ''' </summary>
        _ReadOnly = 1
        ''' <summary>
        ''' 编辑
        ''' </summary>
        _Edit = 2
        ''' <summary>
        ''' 打印（同只读）
        ''' </summary>
        Print = _ReadOnly
    End Enum


    Private _MailID As Long
    Public Property MailID() As Long
        Get
            Return _MailID
        End Get
        Set(ByVal value As Long)
            _MailID = value
        End Set
    End Property

    Private _NowProcess As DataRow
    Public Property NowProcess() As DataRow
        Get
            Return _NowProcess
        End Get
        Set(ByVal value As DataRow)
            _NowProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to edit mode, so fields stay editable unless the host switches to _ReadOnly or
    ''' Print, which share the same value.
    ''' </summary>
    Private _TypeMode As Mode = Mode._Edit
    Public Property TypeMode() As Mode
        Get
            Return _TypeMode
        End Get
        Set(ByVal value As Mode)
            _TypeMode = value
        End Set
    End Property

    Private _SaveControlText As String
    Public Property SaveControlText() As String
        Get
            Return _SaveControlText
        End Get
        Set(ByVal value As String)
            _SaveControlText = value
        End Set
    End Property

    ''' <summary>
    ''' An unset SaveControlText also counts as empty in VB comparison, so an unset value renders
    ''' the form. Rendering reads NowProcess("CID") and NowProcess("MailID"), so NowProcess must not
    ''' be Nothing here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If _SaveControlText = String.Empty Then
            GetFormFilesStr(_NowProcess("CID"), _NowProcess("MailID"))
        Else
            SaveForm(_SaveControlText)
        End If
    End Sub

    ''' <summary>
    ''' Only the top-level controls of the parsed markup are visited. The Try around each one skips
    ''' any control that fails the HtmlControl cast, such as literal text between tags, or whose
    ''' save throws. Only controls marked RalveVex="true" are saved, and each is keyed by its MFcID
    ''' attribute.
    ''' </summary>
    Public Function SaveForm(ByVal ControlText As String) As Boolean
        Dim PostControl As Control
        PostControl = Me.TemplateControl.ParseControl("<%@ Control LinePragmas=""false"" %>" & ControlText)
        For Each oControl As Control In PostControl.Controls
            Try
                Dim Hc As HtmlControl = CType(oControl, HtmlControl)
                If Hc.Attributes("RalveVex") = "true" Then
                    SaveControl(Hc.Attributes("MFcID"), GetControlValue(Hc))
                End If
            Catch ex As Exception
            End Try
        Next
    End Function

    ''' <summary>
    ''' Sends one "UpdateValue" request for a single field using the current user's UID and
    ''' password, then closes the connection that UserConn opened.
    ''' </summary>
    Public Sub SaveControl(ByVal MFcID As Long, ByVal Value As String)
        Dim Uc As New GARRAVEX.UserConn.UserConn
        Dim MFci As New ZaltaTro.ClTo_M.Cls_MailFormControlInfo
        MFci.OperationUid = Uc.UserUID
        MFci.Password = Uc.UserPsw
        MFci.Operation = "UpdateValue"
        MFci.MFcID = MFcID
        MFci.Value = Value
        Dim Cn As System.Data.SqlClient.SqlConnection = Uc.GetSqlDBconn
        MFci.MailFormControlInfo(Cn)
        Cn.Close()
        Return
    End Sub

    ''' <summary>
    ''' ofType is read from the control's own attribute and picks the cast. A checkbox (7) is stored
    ''' as "True" or "False", which SetControlValue later converts back to Boolean. Unknown types
    ''' save "".
    ''' </summary>
    Private Function GetControlValue(ByVal HControl As HtmlControls.HtmlControl) As String
        Dim ofType As Short = HControl.Attributes("ofType")
        Select Case ofType
            '单行文本
            Case 0, 1, 2, 3, 4
                Dim TControl As HtmlInputText = HControl
                Return TControl.Value
            '多行文本,长文本
            Case 5, 8
                Dim TControl As HtmlTextArea = HControl
                Return TControl.InnerText
            '下拉 
            Case 6
                Dim TControl As HtmlSelect = HControl
                Return TControl.Value
            Case 7
                Dim TControl As HtmlInputCheckBox = HControl
                Return TControl.Checked.ToString
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Builds the form in three steps: load the form file for the CID and MailID, parse its
    ''' gb2312-encoded bytes into controls, then apply each field definition that matches the file's
    ''' MailFID. If there are no rows, a "[未包含表单]" placeholder is shown instead.
    ''' </summary>
    Public Sub GetFormFilesStr(ByVal CID As Long, ByVal MailID As Long)
        Dim Dt As DataTable = GetFormFiles(CID, MailID)
        If Dt.Rows.Count = 0 Then
            PageControl.Controls.Add(Me.TemplateControl.ParseControl("<%@ Control LinePragmas=""false"" %><br>[未包含表单]<br>"))
            Return
        End If
        ' Only the first form-file row is used, both for the markup and for the MailFID below.
        Dim ByteFile() As Byte = Dt.Rows(0)("Content")
        Dim EnCode As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
        Dim StrFile As String = EnCode.GetString(ByteFile)
        Dim PostControl As Control
        PostControl = Me.TemplateControl.ParseControl("<%@ Control LinePragmas=""false"" %>" & StrFile)
        Dim MailFid As Long = Dt.Rows(0)("MailFID")
        Dt = GetFormControls(MailFid)
        Dim sc As HtmlControls.HtmlGenericControl

        ' Each definition row's Name must match the ID of a top-level control in the parsed
        ' markup. The styles and index calls below depend on PControl being found.
        For Each dr As DataRow In Dt.Rows
            Dim PControl As HtmlControls.HtmlControl = CType(FindControlById(PostControl, dr("Name")), HtmlControls.HtmlControl)
            ' A field becomes a read-only span if any of these holds: the step's Process text does
            ' not appear in CanWrite, the mode is read-only, ProcessState is not 1, or the field
            ' is type 9 or 20. CanWrite is matched by substring, so with CanWrite "1,3" and
            ' Process "3", the field stays editable. VB's Or evaluates every operand, so all the
            ' row columns are read even when an earlier test is already true.
            If dr("CanWrite").ToString.Contains(NowProcess("Process")) = False Or _TypeMode = Mode._ReadOnly Or NowProcess("ProcessState") <> 1 Or dr("ofType") = 9 Or dr("ofType") = 20 Then
                sc = New HtmlControls.HtmlGenericControl("span")
                ' The span's ofType must be set before SetControlValue, which reads that
                ' attribute. Types 9 and 20 keep their own renderers, and every other type becomes
                ' 99, which is HTML-encoded text.
                If dr("ofType") = 9 Or dr("ofType") = 20 Then
                    sc.Attributes.Add("ofType", dr("ofType"))
                Else
                    sc.Attributes.Add("ofType", "99")
                End If
                SetControlValue(sc, dr)
                sc.Attributes.Add("title", dr("Description"))
                sc.Style.Add("width", PControl.Style("width"))
                sc.Style.Add("height", PControl.Style("height"))
                sc.Style.Add("Text-align", "left")
                ' Inserting at the original control's index before removing it keeps the span in
                ' the same place within the markup.
                PostControl.Controls.AddAt(PostControl.Controls.IndexOf(PControl), sc)
                PostControl.Controls.Remove(PControl)
            Else
                ' These attributes travel with the editable markup. MFcID is what SaveForm reads
                ' back to key each saved value.
                PControl.Attributes.Add("runat", "server")
                PControl.Attributes.Add("Description", dr("Description"))
                PControl.Attributes.Add("ClientId", dr("Name"))
                PControl.Attributes.Add("MFcID", dr("MFcID"))
                SetControlValue(PControl, dr)
            End If
        Next
        PageControl.Controls.Add(PostControl)
    End Sub

    ''' <summary>
    ''' Searches direct children only, not deeper levels, and returns Nothing when no child has that
    ''' ID.
    ''' </summary>
    Public Function FindControlById(ByVal Control As Control, ByVal Id As String) As Control
        For Each SonControl As Control In Control.Controls
            If SonControl.ID = Id Then
                Return SonControl
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 设置ＨＴＭＬ控件的属性
    ''' </summary>
    ''' <param name="HControl">设置的控件</param>
    ''' <param name="Dr">DataRow</param>
    Private Sub SetControlValue(ByVal HControl As HtmlControls.HtmlControl, ByVal Dr As DataRow)
        ' The type comes from the control's attribute rather than from the row. For editable
        ' fields that is the template's own ofType; for spans it is the value set just before the
        ' call.
        Dim ofType As Short = HControl.Attributes("ofType")
        Dim Value As String = Dr("Value")
        Dim SubItems As String = Dr("SubItems")
        Select Case ofType
            '单行文本
            Case 0, 1, 2, 3, 4
                Dim TControl As HtmlInputText = HControl
                TControl.Value = Value
                '多行文本
            Case 5, 8
                Dim TControl As HtmlTextArea = HControl
                TControl.InnerText = Value
                '下拉 
            Case 6
                Dim TControl As HtmlSelect = HControl
                ' SubItems is a comma list, so "A,B,C" yields three options, and then the stored
                ' Value selects one of them.
                Dim Items() As String = Split(SubItems, ",")
                For Each Item As String In Items
                    TControl.Items.Add(Item)
                Next
                TControl.Value = Value
            Case 7
                Dim TControl As HtmlInputCheckBox = HControl
                ' Relies on VB's string-to-Boolean conversion, which matches the "True"/"False"
                ' text that GetControlValue saves.
                TControl.Checked = Value
            Case 9
                Dim TControl As HtmlGenericControl = HControl
                TControl.InnerHtml = GetDayBook(Dr("MFcID"))

            Case 20        '目录列
                Dim TControl As HtmlGenericControl = HControl
                ' A stored Value takes precedence. Only an empty value is computed from the
                ' catalog, and CanWrite is passed as the column spec.
                If Value = String.Empty Then
                    Value = GetCatalog_Columns(Dr("CanWrite"), Dr("MFcID"))
                End If
                TControl.InnerHtml = Value
            Case 99
                Dim TControl As HtmlGenericControl = HControl
                TControl.Attributes.Add("class", "divCon")
                ' Encoding runs before the replace, so the inserted <br /> tags survive. Only
                ' carriage returns become breaks, so "a<b"+CR+LF+"c" becomes "a&lt;b<br />"
                ' followed by LF and "c".
                TControl.InnerHtml = System.Web.HttpUtility.HtmlEncode(Value).Replace(Chr(13), "<br />")
        End Select
    End Sub

    ''' <summary>
    ''' Cached on first use for the rest of this control instance, keyed by the CID that NowProcess
    ''' held at that time.
    ''' </summary>
    Private _CatalogDt As DataTable

    ''' <summary>
    ''' 获得流程目录类型的数据
    ''' </summary>
    Public Function GetCatalog_Columns(ByVal Columns As String, ByVal MailfcDID As Long) As String
        Try
            ' A spec containing "-" takes the text after the first dash as the selector: "x-nd"
            ' gives "nd". The spec is resolved from the recipient row of the mail that owns this
            ' field detail.
            If Columns.IndexOf("-") >= 0 Then
                '需要分析流程
                '    如果列包含-n 则为接收人
                '                     "-nd"下一步接收人和接收时间
                Dim Uc As New GARRAVEX.UserConn.UserConn
                Dim Conn As System.Data.SqlClient.SqlConnection = Uc.GetSqlDBconn
                Dim MFDc As New ZaltaTro.ClTo_M.Cls_MailFcDInfo
                MFDc.Operation = "Get_MFcID"
                MFDc.MFcID = MailfcDID
                MFDc.OperationUid = Uc.UserUID
                MFDc.Password = Uc.UserPsw
                Dim AFcDDt As DataTable = MFDc.MailFcDInfo(Conn)
                Conn.Close()
                If AFcDDt.Rows.Count = 0 Then
                    Return ""
                End If
                Dim MailID As Long = AFcDDt.Rows(0).Item("MailID")
                '查找是否流程
                Dim MDBC As New GARRAVEX.ProcessMail.MailBase
                AFcDDt = MDBC.GetMailTo(MailID)
                If AFcDDt.Rows.Count = 0 Then
                    Return ""
                End If
                Dim MDr As DataRow = AFcDDt.Rows(0)
                ' The receiver text is produced only when ProcessState is 2. Any other state, or
                ' any selector besides "n" and "nd", falls through to "".
                If MDr.Item("ProcessState") = 2 Then            '步骤没有完成流程的时候才需要增加
                    Dim idx As String = Split(Columns, "-")(1)
                    Select Case idx
                        Case "n"
                            Return MDr.Item("Receiver")
                        Case "nd"
                            Return MDr.Item("Receiver") & " " & CDate(MDr.Item("Re_Time")).ToLongDateString
                    End Select
                End If
                Return ""
            Else
                '没有-号,判断为模版对应的字段
                If _CatalogDt Is Nothing Then
                    Dim Cc As New GARRAVEX.Catalog.CatalogBase
                    _CatalogDt = Cc.GetCatalog(NowProcess("CID"))
                End If
                ' Without a dash, the spec is used directly as a column name in the first catalog
                ' row. A missing column or an empty table is caught below and yields "".
                Return _CatalogDt.Rows(0).Item(Columns)
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the same detail-to-mail lookup as GetCatalog_Columns. It returns the mail's day-book
    ''' HTML if there is one; otherwise, in edit mode only, it returns a bracketed placeholder for
    ''' the pending opinion. In read-only mode with no day book it returns "".
    ''' </summary>
    Public Function GetDayBook(ByVal MailfcDID As Long) As String


        Dim Uc As New GARRAVEX.UserConn.UserConn
        Dim Conn As System.Data.SqlClient.SqlConnection = Uc.GetSqlDBconn
        Dim MFDc As New ZaltaTro.ClTo_M.Cls_MailFcDInfo
        MFDc.Operation = "Get_MFcID"
        MFDc.MFcID = MailfcDID
        MFDc.OperationUid = Uc.UserUID
        MFDc.Password = Uc.UserPsw
        Dim AFcDDt As DataTable = MFDc.MailFcDInfo(Conn)
        Conn.Close()
        If AFcDDt.Rows.Count = 0 Then
            Return ""
        End If
        Dim MailID As Long = AFcDDt.Rows(0).Item("MailID")

        '查找是否流程
        Dim MDBC As New GARRAVEX.ProcessMail.MailBase
        AFcDDt = MDBC.GetMailTo(MailID)
        If AFcDDt.Rows.Count = 0 Then
            Return ""
        End If
        Dim MDr As DataRow = AFcDDt.Rows(0)
        Dim CID As Long = MDr.Item("CID")

        Dim Mc As New GARRAVEX.ProcessMail.MailBase
        Dim ReStr As String = String.Empty
        If GetStr(MDr.Item("DayBookID")) <> "" Then
            '当邮件有日记的时候输出日记
            ReStr = Mc.GetDayBookFileStr(CID, CInt(GetStr(MDr.Item("DayBookID"))))
            If MDr.Item("AUID").ToString <> "" Then
                Dim Uf As New GARRAVEX.UserConn.UserFunction
                ' The agent name is HTML-encoded, but the day-book body is inserted as HTML
                ' unchanged.
                ReStr = "<font color=""red"" >由 " & System.Web.HttpUtility.HtmlEncode(Uf.CTo_CName(MDr.Item("AUID"))) & " 代理批注：</font><br>" & ReStr
            End If
            ReStr = "<div style=""position:relative; top:0px; left:0px;"">" & ReStr & "</div>"
        ElseIf _TypeMode = Mode._Edit And NowProcess("MailID") = MailID Then
            ReStr = "[您的" & System.Web.HttpUtility.HtmlEncode(GetStr(MDr.Item("Process"))) & "意见]"
        ElseIf _TypeMode = Mode._Edit Then
            ReStr = "[" & System.Web.HttpUtility.HtmlEncode(GetStr(MDr.Item("Receiver"))) & "的" & System.Web.HttpUtility.HtmlEncode(GetStr(MDr.Item("Process"))) & "意见]"
        End If
        Return ReStr
    End Function

    ''' <summary>
    ''' Turns database nulls into "" so that emptiness tests and concatenation work on nullable
    ''' columns.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function
    ''' <summary>
    ''' Returns the field definitions for one form. GetFormFilesStr and SetControlValue read the
    ''' Name, CanWrite, ofType, Description, MFcID, Value and SubItems columns from these rows.
    ''' </summary>
    Public Function GetFormControls(ByVal MailFID As Long) As DataTable
        Dim Uc As New GARRAVEX.UserConn.UserConn
        Dim MFci As New ZaltaTro.ClTo_M.Cls_MailFormControlInfo
        MFci.OperationUid = Uc.UserUID
        MFci.Password = Uc.UserPsw
        MFci.Operation = "Get"
        MFci.MailFID = MailFID
        Dim Cn As System.Data.SqlClient.SqlConnection = Uc.GetSqlDBconn
        Dim Dt As DataTable = MFci.MailFormControlInfo(Cn)
        Cn.Close()
        Return Dt
    End Function

    ''' <summary>
    ''' Uses the "GetC" operation, filtered by both MailID and CID. Callers read the Content and
    ''' MailFID columns from the first row.
    ''' </summary>
    Public Function GetFormFiles(ByVal CID As Long, ByVal MailId As Long) As DataTable
        Dim Uc As New GARRAVEX.UserConn.UserConn
        Dim MFc As New ZaltaTro.ClTo_M.Cls_MailFormInfo
        MFc.OperationUid = Uc.UserUID
        MFc.Password = Uc.UserPsw
        MFc.Operation = "GetC"
        MFc.MailID = MailId
        MFc.CID = CID
        Dim Cn As System.Data.SqlClient.SqlConnection = Uc.GetSqlDBconn
        Dim Dt As DataTable = MFc.MailFormInfo(Cn)
        Cn.Close()
        Return Dt

    End Function

End Class
