' A user control that lists process-model rows (mail templates) as HTML list items and exposes
' Ajax methods to build that HTML and to delete a row. GetMailTplDt loads every model through
' Cls_GetProcessModel, keeps the rows whose Prop matches the requested template type, and decides
' whether edit links may show. GetULHtml and GetULHtml2 turn those rows into markup, with
' GenerateLI producing each list item from one reused StringBuilder. Each data method takes a
' connection from ClsPub.cnQuatatix and closes it in a Finally block.
Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_D

Partial Class ProcessMail_MailTplList
    Inherits System.Web.UI.UserControl
    Protected _funclick1 As String
    Protected _funclick2 As String
    Protected _vEditBtn As Boolean

    ''' <summary>
    ''' Backing field for PARA: the property exposes Int16 but stores a Byte, so the setter narrows
    ''' the value.
    ''' </summary>
    Protected _para As Byte

    ''' <summary>
    ''' Registering the type on each load makes the AjaxMethod-marked functions below callable from
    ''' client script.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 在此处放置用户代码以初始化页面
        Ajax.Utility.RegisterTypeForAjax(GetType(ProcessMail_MailTplList))
    End Sub

    Property funClick1() As String
        Get
            Return _funclick1
        End Get
        Set(ByVal Value As String)
            _funclick1 = Value
        End Set
    End Property

    Property funClick2() As String
        Get
            Return _funclick2
        End Get
        Set(ByVal Value As String)
            _funclick2 = Value
        End Set
    End Property

    Property vEditBtn() As Boolean
        Get
            Return _vEditBtn
        End Get
        Set(ByVal Value As Boolean)
            _vEditBtn = Value
        End Set
    End Property

    Property PARA() As Int16
        Get
            Return _para
        End Get
        Set(ByVal Value As Int16)
            ' CByte accepts 0 to 255; for example, setting PARA to 7 stores 7, while 300 or -1
            ' throws OverflowException.
            _para = CByte(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the rows of one template type, sorted by pmid. veBtn is both input and output: the
    ''' caller's request for edit buttons comes in, and the allowed value goes back.
    ''' </summary>
    Function GetMailTplDt(ByVal tplType As Integer, ByVal pmid As Integer, ByVal para As Int16, ByRef veBtn As Boolean) As DataTable
        Dim ClsPub As New ClsPub
        Dim cn As SqlConnection = ClsPub.cnQuatatix
        Dim mdFdmColl As New DataTable
        Dim mdFdmOfType As New DataTable
        Dim pmclass As Cls_GetProcessModel

        Dim drr As DataRow() = Nothing
        pmclass = New Cls_GetProcessModel
        With pmclass
            .OperationUid = ClsPub.OperationUid
            .Password = ClsPub.Password
            .PMID = pmid
            .Para = para
        End With
        Dim isadmin As Boolean
        Try
            ' If the admin check throws, the connection is closed before the exception is rethrown
            ' to the caller.
            isadmin = ClsPub.IsAdmin(cn, ClsPub.OperationUid, ClsPub.Password)
        Catch
            If Not cn Is Nothing Then cn.Close()
            Throw
        End Try
        ' Buttons stay on only if they were requested and the user is an admin or the type is 2.
        ' For example, tplType 0, a non-admin and veBtn True give False.
        If (isadmin Or tplType = 2) And veBtn Then
            veBtn = True
        Else
            veBtn = False
        End If

        Try
            mdFdmColl = pmclass.GetProcessModel(cn)

            ' Types 0, 1 and 2 filter on the matching prop value. Type 6 reuses the prop=1 rows,
            ' which GetULHtml then groups by UID.
            Select Case tplType
                Case 0
                    drr = mdFdmColl.Select(("prop=0"), "pmid")
                Case 1
                    drr = mdFdmColl.Select(("prop=1"), "pmid")
                Case 2
                    drr = mdFdmColl.Select(("prop=2"), "pmid")
                Case 6
                    drr = mdFdmColl.Select(("prop=1"), "pmid")
            End Select

            ' Clone copies only the schema, so ImportRow can add the filtered rows with their
            ' columns intact.
            mdFdmOfType = mdFdmColl.Clone

            For Each dr As DataRow In drr
                mdFdmOfType.ImportRow(dr)
            Next
        Catch

        Finally
            ' The connection is closed whether the load and filtering succeed or throw.
            If Not cn Is Nothing Then cn.Close()
        End Try
        Return mdFdmOfType
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function DelMailTpl(ByVal pmid As Integer) As Integer
        Dim ClsPub As New ClsPub
        ' res starts at 0, so 0 is returned when DelProcessModel throws.
        Dim res As Integer = 0
        Dim cn As SqlConnection = ClsPub.cnQuatatix
        Dim delmodel As New Cls_DelProcessModel
        With delmodel
            .OperationUid = ClsPub.OperationUid
            .Password = ClsPub.Password
            .PMID = pmid
        End With

        Try
            res = delmodel.DelProcessModel(cn)
        Catch

        Finally
            If Not cn Is Nothing Then cn.Close()
        End Try
        Return res
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetULHtml(ByVal tplType As Integer, ByVal pmid As Integer, ByVal para As Int16, ByVal veBtn As Boolean) As String
        Dim sw As New System.IO.StringWriter
        Dim htw As New System.Web.UI.HtmlTextWriter(sw)
        ' veBtn is passed ByRef here, so this local parameter takes the permitted value before any
        ' list item is built.
        Dim tplDt As DataTable = GetMailTplDt(tplType, pmid, para, veBtn)
        Dim dr As DataRow
        Dim li As String = ""
        Dim pname As String = ""
        Dim Tag As String = ""
        Dim createname As String = ""
        Dim LiString As String = ""
        Dim strbd As New System.Text.StringBuilder
        Dim htmlstring As String = ""
        Dim pid As String

        If tplDt.Rows.Count = 0 Then
            Return String.Empty
        Else
            Dim lastUid, curUid As Integer
            ' uidDt maps each UID to its concatenated list-item HTML. uidHt keeps the first row
            ' seen for that UID, which supplies the group's PMID and UIDName.
            Dim uidDt, uidHt As New Hashtable
            curUid = 0
            lastUid = 0
            htw.AddAttribute("id", "mtplul" & tplType)
            htw.AddAttribute("class", "CtplUL")
            htw.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Ul)
            For i As Integer = 0 To tplDt.Rows.Count - 1
                dr = tplDt.Rows(i)
                pid = dr("PMID").ToString
                createname = dr("CreateName").ToString
                Tag = dr("Tag").ToString
                '姓名,标签,所属组,状态,操作动态生成处理
                If tplType <> 6 Then
                    LiString = GenerateLI(strbd, dr, veBtn)
                    htw.Write(LiString)
                Else
                    ' Rows are grouped by UID. A UID that turns up again after another UID adds
                    ' its list items to its earlier group.
                    curUid = dr("UID")
                    LiString = GenerateLI(strbd, dr, veBtn)
                    If Not uidDt.ContainsKey(curUid) Then
                        uidHt(curUid) = dr
                        uidDt(curUid) = LiString
                    Else
                        Dim tmps As String = uidDt(curUid)
                        tmps += LiString
                        uidDt(curUid) = tmps
                    End If
                    lastUid = curUid
                    ' Groups are written only after the last row, so every row of a UID is already
                    ' collected. Hashtable enumeration does not follow insertion order, so groups
                    ' may appear in a different order than their rows.
                    If i = tplDt.Rows.Count - 1 Then
                        Dim ulstring As String = ""
                        For Each temuid As Integer In uidDt.Keys
                            ' The group's li, img-adjacent anchor and inner ul all take the first
                            ' row's PMID. For example, UID 5 with PMIDs 3 then 9 gives li id 3
                            ' holding ul id 3 with items mtplli3 and mtplli9.
                            ulstring = " <ul class=""inhUL"" id=""" & CType(uidHt(temuid), DataRow).Item("PMID") & """>"
                            ulstring += uidDt(temuid) & "</ul>"
                            htw.AddAttribute("id", CType(uidHt(temuid), DataRow).Item("PMID"))
                            htw.AddAttribute("class", "tplLI")
                            htw.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Li)
                            htw.AddAttribute("style", "CURSOR: hand;")
                            htw.AddAttribute("align", "middle")
                            htw.AddAttribute("src", "images/plus.gif")
                            htw.AddAttribute("onclick", "ExpMailTpl2(this)")
                            htw.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Img)
                            htw.RenderEndTag()
                            htw.AddAttribute("ID", CType(uidHt(temuid), DataRow).Item("PMID"))
                            htw.AddAttribute("style", "CURSOR: hand;")
                            htw.AddAttribute("title", CType(uidHt(temuid), DataRow).Item("UIDName"))
                            htw.AddAttribute("onclick", "ExpMailTpl2(this)")
                            htw.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.A)
                            ' The UID name is HTML-encoded before it is written as the anchor
                            ' text.
                            htw.Write(System.Web.HttpUtility.HtmlEncode(CType(uidHt(temuid), DataRow).Item("UIDName").ToString))
                            htw.RenderEndTag() 'A
                            htw.Write(ulstring)
                            htw.RenderEndTag() ' Li
                        Next
                    End If
                End If
            Next
            ' Closes the ul opened before the loop.
            htw.RenderEndTag()
            Return sw.ToString
        End If
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetULHtml2(ByVal tplType As Integer, ByVal pmid As Integer, ByVal para As Int16, ByVal veBtn As Boolean) As String
        Dim sw As New System.IO.StringWriter
        Dim htw As New System.Web.UI.HtmlTextWriter(sw)
        Dim tplDt As DataTable = GetMailTplDt(tplType, pmid, para, veBtn)
        Dim dr As DataRow
        Dim LiString As String = ""
        Dim strbd As New System.Text.StringBuilder
        Dim htmlstring As String = ""

        If tplDt.Rows.Count = 0 Then
            Return String.Empty
        Else
            For i As Integer = 0 To tplDt.Rows.Count - 1
                dr = tplDt.Rows(i)
                '姓名,标签,所属组,状态,操作动态生成处理
                LiString = GenerateLI(strbd, dr, veBtn)
                htw.Write(LiString)
            Next
            Return sw.ToString
        End If

    End Function

    ''' <summary>
    ''' Builds one li per row as a four- or five-cell table. Text fields are HTML-encoded, and PMID
    ''' is converted to Int64 so that only a number goes into the javascript hrefs.
    ''' </summary>
    Function GenerateLI(ByVal strbd As System.Text.StringBuilder, ByVal Dr As DataRow, ByVal veBtn As Boolean) As String
        Dim litext As String = System.Web.HttpUtility.HtmlEncode(Dr("Subject").ToString)
        Dim pid As Int64
        Dim Tag As String = System.Web.HttpUtility.HtmlEncode(Dr("Tag").ToString)
        Dim UIDName As String = System.Web.HttpUtility.HtmlEncode(Dr("UIDName").ToString)
        Dim Pname As String = System.Web.HttpUtility.HtmlEncode(Dr("PMmName").ToString)
        ' Prop is converted implicitly to Integer and is passed to the edit page.
        Dim pprop As Integer = Dr("Prop")

        pid = Convert.ToInt64(Dr("PMID"))
        ' The caller reuses one builder for every row, so clearing it keeps each return value to
        ' this row's li only.
        strbd.Length = 0
        strbd.Append("<li id=""mtplli" & pid & """ class=""tplLI"">")
        strbd.Append("<table width=""100%""  border=""0"" cellspacing=""0"" cellpadding=""0"">")
        strbd.Append("<tr>" & _
                                "<td width=""34%"" align=""left""><a href=""javascript:MtplClick(" & pid & ")""><font color=""black"">" & litext & "</font></a></td>")
        strbd.Append("<td width=""22%"" align=""left"">" & Tag & "</td>")
        strbd.Append("<td width=""16%"" align=""left"">" & UIDName & "</td>")
        strbd.Append("<td width=""15%"" align=""left"">" & Pname & _
                                "</td>")
        ' With buttons, the edit link opens, for example,
        ' ProcessModel_Edit.aspx?type=edit&pmid=12&prop=1 for pid 12 and prop 1. Without buttons,
        ' an empty 13% cell keeps the widths summing to 100 (34+22+16+15+13).
        If veBtn Then
            strbd.Append("<td width=""13%"" align=""right""><a href=""javascript:DelMailTpl(" & pid & ")"">")
            strbd.Append("删除</a>&nbsp;&nbsp;<a href=""#"" onclick=""javascript:window.open('ProcessModel_Edit.aspx?type=edit&pmid=" + CStr(pid) + "&prop=" + CStr(pprop) + "')"">修改</a></td>")
        Else
            strbd.Append("<td width=""13%"" align=""right"">&nbsp;</td>")
        End If
        strbd.Append("</tr></table>")
        strbd.Append("</li>")
        Return strbd.ToString
    End Function

End Class
