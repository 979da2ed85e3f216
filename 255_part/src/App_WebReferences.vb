' Implements an SMS sending page whose Ajax methods turn catalog entries into phone numbers, send
' text messages and render a paged list of sent messages. Page_Load passes the Cids query value to
' getAddress, which reads the catalog through GetCidsCatalog and fills the recipient box. SendSMS
' splits the recipient text and message, and each piece goes through SMSreceive; that method also
' files a copy into the mailbox folder from GetMailBoxId. GetPageHTML gets one page of rows from
' TW_SMS_GetPageData and renders two user controls to HTML through SMSViewManager.
Option Strict Off
Option Explicit On

Imports ASClass
Imports ASClass.Struct
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.IO
Imports System.text
Imports System.Data
Imports System.Web.Configuration
Imports BelnezoXMLsrc
Imports GARRAVEX
Imports GARRAVEX.Login
Imports GARRAVEX.UserConn
Imports GARRAVEXLibrary
Imports System.Web
Imports System.Web.UI
Imports BelnezoModWeb

Public Class TWInfoManagement_SMSSend
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents MailTo As System.Web.UI.HtmlControls.HtmlTextArea

    Protected WithEvents UserTree1 As TWInfoManagement_UserTree

    Protected WithEvents AjaxFileList As System.Web.UI.HtmlControls.HtmlForm

    Public SystemName As String = String.Empty

    Protected Overloads ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Overloads ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_SMSSend))   '注册Ajax脚本，必须加，原因：体现在page_Load事件在最早加载，哪个事件最后加载，只能加在你事件中
        ' Cids must be in the query string: ToString on a missing value throws before any address
        ' is added.
        Dim Cids As String = Request.QueryString("Cids").ToString()
        ' Appends to the current value, so text already in the box is kept.
        MailTo.Value &= getAddress(Cids)
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function getAddress(ByVal Cids As String) As String
        Dim str As String = String.Empty
        Dim catalog As DataTable = GetCidsCatalog(Cids)
        For Each row As DataRow In catalog.Rows
            ' Skips rows whose suffix starts with "#"; a "#" later in the suffix does not skip the
            ' row.
            If row("suffix").ToString.IndexOf("#") = 0 Then Continue For
            ' Only Kind 1 and Kind 2 rows add a number; other kinds are ignored. Kind 1 first
            ' checks that the mobile column exists, while Kind 2 reads it directly.
            Select Case row("Kind")
                Case 1
                    If (row.Table.Columns.Contains("移动电话") AndAlso Not IsDBNull(row("移动电话"))) AndAlso row("移动电话").ToString <> String.Empty Then
                        ' Each number ends with ";  ". SendSMS splits on ";" and trims, so the
                        ' padding and the empty entry after the last separator are dropped.
                        str &= row("移动电话").ToString & ";  "
                    End If
                Case 2
                    If Not IsDBNull(row("移动电话")) AndAlso row("移动电话").ToString <> String.Empty Then
                        str &= row("移动电话").ToString & ";  "
                    End If
            End Select
        Next
        Return str
    End Function

    Public Function GetCidsCatalog(ByVal Cids As String) As DataTable
        Dim soap As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID()
        Dim Dt_catalog As DataTable
        Dim Conn As SqlClient.SqlConnection
        Dim c As New GARRAVEX.UserConn.UserConn
        Conn = c.GetSqlDBconn
        ' The catalog call uses the current user's UID and password, and the connection is closed
        ' once the table comes back.
        soap.CIDs = Cids
        '*****固定用法*******
        soap.OperationUid = c.UserUID
        soap.Password = c.UserPsw
        Dt_catalog = soap.GetCatalogFromCID(Conn)
        Conn.Close()
        Return Dt_catalog
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function SendSMS(ByVal MailTo As String, ByVal MailText As String) As String
        ' SystemName is appended before splitting, so it counts toward the chunk lengths.
        MailText &= SystemName
        ' Each SMS carries at most 70 characters.
        Dim SMSNum As Short = 70
        Dim rmphone As String
        Dim i As Short
        Dim msubject As String
        Try
            Dim mu() As String
            mu = Split(MailTo, ";")
            For Each mto As String In mu
                '对mto遍历,用";"分隔
                rmphone = mto
                rmphone = rmphone.Trim()
                If rmphone <> String.Empty Then
                    i = 0
                    Do While i < MailText.Length
                        ' Takes the smaller of 70 and the characters left. For a 150-character
                        ' text, the chunks are 70, 70 and 10, so each number gets three SMSreceive
                        ' calls.
                        msubject = MailText.Substring(i, IIf(SMSNum < (MailText.Length - i), SMSNum, (MailText.Length - i)))
                        i += msubject.Length
                        ' An exception from any chunk jumps to the Catch and returns its message.
                        ' Chunks and numbers handled before it have already been sent.
                        Call SMSreceive(-9999, rmphone, msubject)
                    Loop
                End If
            Next mto
            ' Callers get the string "True" on success and the exception text otherwise, not a
            ' Boolean.
            Return "True"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Sends one SMS chunk, then saves a record of it as an HTML file in the user's send folder
    ''' when one is configured.
    ''' </summary>
    Sub SMSreceive(ByVal ID As Int32, ByVal Mphone As String, ByVal subject As String)
        Dim c As New GARRAVEX.UserConn.UserConn
        Dim soapsms As New ZaltaTro.ClTo_S.Cls_SMSreceive
        Dim Conn As System.Data.SqlClient.SqlConnection
        Conn = c.GetSqlDBconn
        Try
            soapsms.OperationUid = c.UserUID
            soapsms.Password = c.UserPsw
            soapsms.ID = ID
            soapsms.Mphone = Mphone
            soapsms.ToName = Mphone
            soapsms.Subject = subject
            soapsms.SMSreceive(Conn)
        Finally
            ' The connection is closed even when the send throws. The exception still propagates,
            ' and the mailbox copy is skipped.
            Conn.Close()
        End Try

        '保存到内部邮箱发件箱
        Dim MailBox As Long = GetMailBoxId()
        ' A mailbox id of 0 means no folder is configured, so no copy is saved.
        If MailBox <> 0 Then
            ' The file title keeps at most the first 100 characters of the chunk. The body
            ' HTML-encodes the text and the number before inserting them into markup.
            NewFile(MailBox, "【短信】" & subject.Substring(0, IIf(subject.Length > 100, 100, subject.Length)), _
                    "<div><b>短信：" & HttpUtility.HtmlEncode(subject) & "</b></div><div>发送：" & HttpUtility.HtmlEncode(Mphone) & "</div><div>时间：" & Now.ToShortDateString & " " & Now.ToShortTimeString & "</div>")
        End If
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPageHTML(ByVal Status As Integer, ByVal PageSize As Integer, ByVal PageIndex As Integer) As String
        Dim PageHtml As String = String.Empty
        ' '分页
        Dim TW_SMSnew As New TW_SMS_GetPageData
        ' pagedata.PageIndex is the clamped index, so the page bar below uses it rather than the
        ' requested PageIndex.
        Dim pagedata As ASClass.Struct.PageDate = TW_SMSnew.Get_PageData(Status, PageSize, PageIndex)
        '页面
        Dim SendList As SMSViewManager(Of TWInfoManagement_SMSSendList) = New SMSViewManager(Of TWInfoManagement_SMSSendList)
        Dim SendListU As TWInfoManagement_SMSSendList = SendList.LoadViewControl("~/TWInfoManagement/SMSSendList.ascx")
        SendListU.PageDate = pagedata
        ' The list HTML comes first and the page bar HTML is appended after it, forming one string
        ' for the client.
        PageHtml = SendList.RenderView(SendListU)
        ' '分页
        Dim pagebar As SMSViewManager(Of TWInfoManagement_CatalogList_pageBar) = New SMSViewManager(Of TWInfoManagement_CatalogList_pageBar)
        Dim pagebarU As TWInfoManagement_CatalogList_pageBar = pagebar.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_pageBar.ascx")
        pagebarU.PageIndex = pagedata.PageIndex
        pagebarU.PageSize = PageSize
        pagebarU.RowCount = pagedata.DataCount
        PageHtml &= pagebar.RenderView(pagebarU)
        Return PageHtml
    End Function

    ''' <summary>
    ''' Reads the system parameter "gSend" plus the operator UID as a folder id. A missing or empty
    ''' value gives 0; a non-numeric value makes CLng throw.
    ''' </summary>
    Private Function GetMailBoxId() As Long
        Dim soapApp As New ClsPub
        Dim soap As ZaltaTro.ClTo_G.Cls_GetSysPara
        Dim sqlconnection As SqlClient.SqlConnection = soapApp.cnQuatatix
        Dim sysPara As String
        soap = New ZaltaTro.ClTo_G.Cls_GetSysPara()
        soap.SysPara = "gSend" & soapApp.Gca.OperationUid
        sysPara = soap.GetSysPara(sqlconnection)
        sqlconnection.Close()
        If sysPara Is Nothing Then
            GetMailBoxId = 0
        ElseIf IsDBNull(sysPara) Then
            GetMailBoxId = 0
        ElseIf sysPara = "" Then
            GetMailBoxId = 0
        Else
            GetMailBoxId = CLng(sysPara)
        End If

    End Function
    '新增 邮件加入文件柜
    Function NewFile(ByVal CID As Long, ByVal Subject As String, ByVal Text As String) As Long
        Dim GARRAVEX_News As GARRAVEX_Add_File
        GARRAVEX_News = New GARRAVEX_Add_File
        GARRAVEX_News.Cat_Subject = Subject
        GARRAVEX_News.Cat_Suffix = ".htm"
        GARRAVEX_News.Cat_ToFolderID = CID
        GARRAVEX_News.Catalog.Author = GARRAVEX_News.UserCName
        GARRAVEX_News.Catalog.FileDate = Now
        GARRAVEX_News.Catalog.Tag = ""
        GARRAVEX_News.Catalog.Description = ""
        ' The current request's uploaded files are passed along with the HTML body.
        Return GARRAVEX_News.AF_NewFile_Html(Text, HttpContext.Current.Request.Files)
    End Function
End Class
''' <summary>
''' Renders a user control to a string outside the normal page lifecycle. LoadViewControl must come
''' first, because RenderView uses the holder page the control was loaded into.
''' </summary>
Public Class SMSViewManager(Of T As UserControl)
    Private m_pageHolder As Page
    Public Function LoadViewControl(ByVal path As String) As T

        ' Each load creates a fresh holder page, the loaded control's own.
        m_pageHolder = New Page()
        Dim userControl As T = CType(m_pageHolder.LoadControl(path), T)

        Return userControl

    End Function

    ''' <summary>
    ''' Adds the control to its holder page and runs that page with Server.Execute, capturing the
    ''' output in the StringWriter. Passing False means the current form and query collections are
    ''' not kept.
    ''' </summary>
    Public Function RenderView(ByVal control As T) As String

        Dim sb As StringWriter = New StringWriter()
        control.Page.Controls.Add(control)

        HttpContext.Current.Server.Execute(control.Page, sb, False)

        Return sb.ToString()
    End Function
End Class

'分页
Public Class TW_SMS_GetPageData
    ''' <summary>
    ''' Fetches every SMS with the given Status, keeps only the rows whose oUid equals the current
    ''' user's UID, and pages that subset.
    ''' </summary>
    Function Get_PageData(ByVal Status As Integer, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        Dim GARRAVEX As Global.GARRAVEX.UserConn.UserConn = New Global.GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection
        conn = GARRAVEX.GetSqlDBconn
        Dim SMS As New ZaltaTro.ClTo_S.Cls_SMSsendGet
        '*****固定用法*******
        SMS.OperationUid = GARRAVEX.UserUID
        SMS.Password = GARRAVEX.UserPsw
        SMS.Status = Status
        Dim table As Data.DataTable = SMS.SMSsendGet(conn)
        conn.Close()
        Dim rows() As DataRow = table.Select("oUid=" & GARRAVEX.UserUID)
        ' Clone copies only the schema, so the filtered rows are copied in by value.
        Dim newtable As Data.DataTable = table.Clone

        For Each row As DataRow In rows
            newtable.Rows.Add(row.ItemArray)
        Next
        Return Get_PageData(newtable, PageSize, PageIndex)
    End Function

    ''' <summary>
    ''' PageSize must be positive, since the integer division throws on zero. With 23 rows and
    ''' PageSize 10, PageCount is 2 plus 1, so 3. A PageIndex of 5 clamps to 2, giving From 20 and
    ''' To 23, and rows Noid 20 to 22 are returned.
    ''' </summary>
    Function Get_PageData(ByVal Dt As Data.DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        ' Adds a Noid column to the table passed in, so a given table can go through this method
        ' only once.
        Dt = Format(Dt)
        Dim DataCount As Integer = Dt.Rows.Count            '总记录数
        Dim PageCount As Integer = DataCount \ PageSize             '总页数
        Dim Index_Page As Integer = PageIndex                       '第几页
        If DataCount Mod PageSize > 0 Then PageCount += 1
        If Index_Page < 0 Then Index_Page = 0
        ' With no rows, PageCount is 0, so the index becomes -1 and the Noid range selects
        ' nothing.
        If Index_Page > PageCount - 1 Then Index_Page = PageCount - 1
        Dim FromNO As Long = Get_From(Index_Page, PageSize)
        Dim ToNo As Long = Get_To(Index_Page, PageSize, DataCount)
        Return New ASClass.Struct.PageDate With {.DataCount = DataCount, .PageCount = PageCount, .Date_Table = Get_PageData(Dt, FromNO, ToNo), .PageIndex = Index_Page}
    End Function

    '-----------获取数据
    Private Function Get_PageData(ByVal Dt_XML As Data.DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As DataTable
        ' Both bounds are inclusive, which is why Get_To subtracts 1.
        Dim Drs() As Data.DataRow = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)
        Dim DtXML_BJ As Data.DataTable = Dt_XML.Clone
        If Drs.Length > 0 Then
            For i As Integer = 0 To Drs.Length - 1 Step 1
                DtXML_BJ.Rows.Add(Drs(i).ItemArray)                                   '将找到的记录加入到临时分页表中
            Next
        End If
        Return DtXML_BJ
    End Function

    '--------获取起始记录
    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Long
        Return PageIndex * PageSize
    End Function

    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Long
        Dim ToNo As Long = (PageIndex + 1) * PageSize - 1
        ' Capping at DataCount rather than DataCount - 1 selects the same rows, because the
        ' highest Noid is DataCount - 1.
        If ToNo > DataCount Then ToNo = DataCount
        Return ToNo
    End Function

    Private Function Format(ByVal Dt As Data.DataTable) As Data.DataTable
        ' Numbers rows 0 to n-1 in their current order, which is the order the page ranges follow.
        Dt.Columns.Add(New DataColumn("Noid", Type.GetType("System.Int32")))
        Dim i As Integer = 0
        Do While i < Dt.Rows.Count
            Dt.Rows(i)("Noid") = i
            ' Increments i by one. The value from Math.Min is discarded.
            Math.Min(System.Threading.Interlocked.Increment(i), i - 1)
        Loop
        Return Dt
    End Function
End Class
