Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_I
Imports ZaltaTro.ClToMod.ClsAcNew
Imports Ajax

Partial Public Class UserManager_usrList4
    Inherits System.Web.UI.Page

    Dim users As New Cls_IsUserName
    ''' <summary>
    ''' Query object shared by the search button and both Ajax methods; each caller sets
    ''' OperationUid, Password, Mode and Name before calling GetUsers, and gGrpMemsYDDH also changes
    ''' Name and Mode while it walks groups.
    ''' </summary>
    Dim gUsr As New Cls_GetUsers
    Dim gGrpM As New Cls_GetGroupMembers

    ''' <summary>
    ''' Registering the page type with the Ajax library lets client script call the functions marked
    ''' AjaxMethod below; the full list is bound only on the first request, so postbacks keep the
    ''' DataList as it stands until the search button rebinds it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utility.RegisterTypeForAjax(GetType(UserManager_usrList4))
        If Not Page.IsPostBack Then
            Call DataListBind()
        End If
    End Sub

    ''' <summary>
    ''' Search handler: an empty Text1 uses Mode 2, the same mode DataListBind uses for the full
    ''' list, and any other text uses Mode 0, a lookup by name. The result is rebuilt into the same
    ''' two-column table (YDDH, PInfo) that DataListBind produces, so the DataList template sees
    ''' identical fields.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim gUsrDt As DataTable
        Dim pub As New ClsPub
        Dim nr As DataRow
        Dim ndt As New DataTable
        ndt.Columns.Add(New DataColumn("YDDH", GetType(String)))
        ndt.Columns.Add(New DataColumn("PInfo", GetType(String)))
        Me.gUsr.OperationUid = pub.Gca.OperationUid
        Me.gUsr.Password = pub.Gca.Password
        Me.gUsr.Name = Me.Text1.Value
        If Me.Text1.Value.Trim = String.Empty Then
            Me.gUsr.Mode = 2
        Else
            Me.gUsr.Mode = 0
        End If
        ' The connection is closed in the Finally block, so it is released even if GetUsers or the
        ' group recursion throws.
        Dim DB_cn As SqlConnection = pub.cnQuatatix
        Try
        gUsrDt = gUsr.GetUsers(DB_cn)
        If Not (gUsrDt Is Nothing) Then
            '排序
            If gUsrDt.Rows.Count > 0 Then
                ' Rows are ordered by GZDW, then SZBM, then CNAME; the empty row filter keeps
                ' every current row.
                Dim gdv As New DataView(gUsrDt, "", "GZDW,SZBM,CNAME ASC", DataViewRowState.CurrentRows)
                Dim imgTx As String = ""
                For Each drv As DataRowView In gdv
                    nr = ndt.NewRow
                    ' IIf evaluates both strings and picks by the flag: IsMember 0 gives
                    ' Author_OK.gif, and any other value gives Author_OK2.gif.
                    imgTx = IIf(drv("IsMember") = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
                    ' For a group, this is the comma-joined list of member numbers collected
                    ' recursively; for a plain user, it is the user's own YDDH. Passing Me.gUsr
                    ' means its Name and Mode are left changed after the call.
                    nr("YDDH") = gGrpMemsYDDH(drv("UID"), TrimNullEmpty(drv("Name"), ""), _
                                                         TrimNullEmpty(drv("YDDH"), ""), drv("IsMember"), Me.gUsr, DB_cn)
                    '判断是普通用户还是组
                    If Convert.ToBoolean(drv("IsMember")) Then
                        ' Group markup: the checkbox id is Mpckb plus the UID, and its value
                        ' carries the encoded number list. Both the name link and the number link
                        ' click that checkbox, so selecting either text toggles it. The name falls
                        ' back to Name when CName is empty.
                        nr("PInfo") = "<table cellpadding=0 cellpacing=0 width=""100%""><tr>" & _
                                "<td width=""10""><input type=""checkbox"" name=""Mpckb"" id=""Mpckb" & drv("UID") & """ style=""filter:progid:DXImageTransform.Microsoft.gradient(startcolorstr=#FFFFFFFF,endcolorstr=#efefefef,gradientType=0);width:23px;zoom:1;"" onfocus=""blur()"" value=""" & HtmlText(nr("YDDH")) & """></td>" & _
                                       "<td width=""16"">" & imgTx & "</td><td width=""45%"" align=""left"">" & _
                                  "<div><a href=""#"" onclick=""Mpckb" & drv("UID") & ".click()""><font color=""0000FF"">" & HtmlText(TrimNullEmpty(drv("CName"), drv("Name"))) & " </font></a></div>" & _
                                  "<div><a href=""#"" onclick=""Mpckb" & drv("UID") & ".click()""><font color=""0000FF"">" & HtmlText(TrimNullEmpty(drv("YDDH"))) & "</font></a></div></td>" & _
                                  "<td width=""40%""><div><font color=""0000FF"">" & HtmlText(TrimNullEmpty(drv("SZBM"), "")) & "</font></div><div><font color=""0000FF""> " & HtmlText(TrimNullEmpty(drv("DRZW"), "")) & "</font></div></td></tr></table>"
                    Else
                        ' Plain-user markup differs from the group markup only in styling: the
                        ' name cell is colored #003399 instead of each text being wrapped in blue
                        ' font tags.
                        nr("PInfo") = "<table cellpadding=0 cellpacing=0 width=""100%""><tr>" & _
                                "<td width=""10""><input type=""checkbox"" name=""Mpckb"" id=""Mpckb" & drv("UID") & """ style=""filter:progid:DXImageTransform.Microsoft.gradient(startcolorstr=#FFFFFFFF,endcolorstr=#efefefef,gradientType=0);width:23px;zoom:1;"" onfocus=""blur()"" value=""" & HtmlText(nr("YDDH")) & """></td>" & _
                                "<td width=""16"">" & imgTx & "</td><td width=""45%"" align=""left"" style=""color:#003399"">" & _
                                "<div><a href=""#"" onclick=""Mpckb" & drv("UID") & ".click()"">" & HtmlText(TrimNullEmpty(drv("CName"), drv("Name"))) & "</a></div><div>" & HtmlText(TrimNullEmpty(drv("YDDH"))) & "</div></td>" & _
                                "<td width=""40%""><div>" & HtmlText(TrimNullEmpty(drv("SZBM"), "")) & "</font></div><div>" & HtmlText(TrimNullEmpty(drv("DRZW"), "")) & "</div></td></tr></table>"
                    End If
                    ndt.Rows.Add(nr)
                Next
            End If
            Dim dv As New DataView(ndt)
            ' ndt is created at the top of the method, so this branch runs whenever GetUsers
            ' returned a table, and it binds an empty table when there were no rows.
            If Not (ndt Is Nothing) Then
                Dim pds As PagedDataSource = New PagedDataSource
                pds.DataSource = dv
                pds.AllowPaging = True
                ' The page size equals the row count, so every search match appears on the single
                ' first page, whereas the initial list shows 12 per page.
                pds.PageSize = dv.Count
                pds.CurrentPageIndex = 0
                DataList1.DataSource = pds
                DataList1.DataBind()
            End If
        End If
        Finally
            DB_cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the named column of the first user whose name matches UsrCName, or an empty string
    ''' when nothing matches. For example, FieldName "YDDH" returns that user's YDDH value.
    ''' </summary>
    <Ajax.AjaxMethod(HttpSessionStateRequirement.Read)> _
     Function getSpecifyFieldValue(ByVal FieldName As String, ByVal UsrCName As String) As String
        Dim pub As New ClsPub
        Dim gUsrDt As DataTable
        Dim rt As String
        Dim def_r As String = ""
        Me.gUsr.OperationUid = pub.Gca.OperationUid
        Me.gUsr.Password = pub.Gca.Password
        Me.gUsr.Mode = 0
        Me.gUsr.Name = UsrCName
        Dim DB_cn As SqlConnection = pub.cnQuatatix
        gUsrDt = gUsr.GetUsers(DB_cn)
        If Not (gUsrDt Is Nothing) Then
            Dim gdv As New DataView(gUsrDt)
            If gdv.Count > 0 Then
                rt = gdv(0)(FieldName)
                DB_cn.Close()
                ' The jump skips the default assignment, so the found value is returned; the
                ' connection has already been closed on this path.
                GoTo StepReturn
            End If
        End If
        DB_cn.Close()
        rt = def_r
StepReturn:
        Return rt
    End Function

    ''' <summary>
    ''' Returns the phone numbers for a name. For a group, it returns the tel of each direct member
    ''' joined by commas; for a user, it returns that user's tel; when no row is found, it returns
    ''' an empty string.
    ''' </summary>
    <Ajax.AjaxMethod(HttpSessionStateRequirement.Read)> _
    Function getUsrPhoneNum(ByVal UsrCName As String) As String
        Dim pub As New ClsPub
        Dim gUsrDt As DataTable
        Dim gUph As String
        Dim def_r As String = ""
        Me.gUsr.OperationUid = pub.Gca.OperationUid
        Me.gUsr.Password = pub.Gca.Password
        Me.gUsr.Mode = 0
        Me.gUsr.Name = UsrCName
        Dim DB_cn As SqlConnection = pub.cnQuatatix
        gUsrDt = gUsr.GetUsers(DB_cn)
        gUph = ""
        If Not (gUsrDt Is Nothing) Then
            Dim gdv As New DataView(gUsrDt)
            If gdv.Count > 0 Then
                ' Only direct members are read here, unlike gGrpMemsYDDH, which descends into
                ' subgroups.
                If gdv(0)("IsMember") = 1 Then
                    '说明是组，获取组成员及对应电话
                    Me.gGrpM.OperationUid = pub.Gca.OperationUid
                    Me.gGrpM.Password = pub.Gca.Password
                    Me.gGrpM.GroupUid = gdv(0)("UID")
                    gUsrDt = Me.gGrpM.GetGroupMembers(DB_cn)
                    If Not (gUsrDt Is Nothing) Then
                        If gUsrDt.Rows.Count > 0 Then
                            For Each dr As DataRow In gUsrDt.Rows
                                gUph += dr("tel") + ","
                            Next
                        End If
                    End If
                    ' The trailing comma is trimmed: members with tel "139" and "138" build
                    ' "139,138," and return "139,138".
                    def_r = gUph.TrimEnd(",")
                Else
                    def_r = gdv(0)("tel")
                End If
            End If
        End If
        DB_cn.Close()
        Return def_r
    End Function


    ''' <summary>
    ''' Builds the initial full list with Mode 2. It uses a local Cls_GetUsers that shadows the
    ''' field, so the shared gUsr is not changed on first load. Rows and markup are built exactly as
    ''' in Button1_Click.
    ''' </summary>
    Private Sub DataListBind()
        Dim gUsrDt As DataTable
        Dim nr As DataRow
        Dim ndt As New DataTable
        ndt.Columns.Add(New DataColumn("YDDH", GetType(String)))
        ndt.Columns.Add(New DataColumn("PInfo", GetType(String)))
        Dim pub As New ClsPub
        Dim gUsr As New Cls_GetUsers
        gUsr.OperationUid = pub.Gca.OperationUid
        gUsr.Password = pub.Gca.Password
        gUsr.Mode = 2
        Dim DB_cn As SqlConnection = pub.cnQuatatix
        gUsrDt = gUsr.GetUsers(DB_cn)
        If Not (gUsrDt Is Nothing) Then
            '排序
            If gUsrDt.Rows.Count > 0 Then
                Dim gdv As New DataView(gUsrDt, "", "GZDW,SZBM,CNAME ASC", DataViewRowState.CurrentRows)
                '显示图片
                Dim imgTx As String = ""
                For Each drv As DataRowView In gdv
                    nr = ndt.NewRow
                    imgTx = IIf(drv("IsMember") = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
                    nr("YDDH") = gGrpMemsYDDH(drv("UID"), TrimNullEmpty(drv("name"), ""), _
                                                         TrimNullEmpty(drv("YDDH"), ""), drv("IsMember"), gUsr, DB_cn)

                    '判断是普通用户还是组,并拼出详细信息
                    If Convert.ToBoolean(drv("IsMember")) Then
                        nr("PInfo") = "<table cellpadding=0 cellpacing=0 width=" & Chr(34) & "100%" & Chr(34) & "><tr>" & _
                                "<td width=" & Chr(34) & "10" & Chr(34) & "><input type=" & Chr(34) & "checkbox" & Chr(34) & _
                                " name=" & Chr(34) & "Mpckb" & Chr(34) & " id=" & Chr(34) & "Mpckb" & drv("UID") & Chr(34) & _
                                " style=" & Chr(34) & "filter:progid:DXImageTransform.Microsoft.gradient(startcolorstr=#FFFFFFFF,endcolorstr=#efefefef,gradientType=0);width:23px;zoom:1;" & Chr(34) & _
                                " onfocus=" & Chr(34) & "blur()" & Chr(34) & _
                                " value=" & Chr(34) & HtmlText(nr("YDDH")) & Chr(34) & ">" & "</td>" & _
                              "<td width=" & Chr(34) & "16" & Chr(34) & ">" & imgTx & "</td><td width=" & Chr(34) & _
                              "45%" & Chr(34) & " align=" & Chr(34) & "left" & Chr(34) & ">" & _
                              "<div>" & _
                              "<a href=" & Chr(34) & "#" & Chr(34) & " onclick=" & Chr(34) & "Mpckb" & drv("UID") & ".click()" & Chr(34) & "><font color=" & Chr(34) & "0000FF" & Chr(34) & ">" & HtmlText(TrimNullEmpty(drv("CName"), drv("Name"))) & " </font></a></div>" & _
                              "<div>" & _
                              "<a href=" & Chr(34) & "#" & Chr(34) & " onclick=" & Chr(34) & "Mpckb" & drv("UID") & ".click()" & Chr(34) & "><font color=" & Chr(34) & "0000FF" & Chr(34) & ">" & HtmlText(TrimNullEmpty(drv("YDDH"))) & "</font></a></div></td>" & _
                              "<td width=" & Chr(34) & "40%" & Chr(34) & "><div><font color=" & Chr(34) & "0000FF" & Chr(34) & ">" & HtmlText(TrimNullEmpty(drv("SZBM"), "")) & "</font></div><div><font color=" & Chr(34) & "0000FF" & Chr(34) & "> " & HtmlText(TrimNullEmpty(drv("DRZW"), "")) & "</font></div></td></tr></table>"
                    Else
                        nr("PInfo") = "<table cellpadding=0 cellpacing=0 width=" & Chr(34) & "100%" & Chr(34) & "><tr>" & _
                                       "<td width=" & Chr(34) & "10" & Chr(34) & "><input type=" & Chr(34) & "checkbox" & Chr(34) & _
                                       " name=" & Chr(34) & "Mpckb" & Chr(34) & " id=" & Chr(34) & "Mpckb" & drv("UID") & Chr(34) & _
                                       " style=" & Chr(34) & "filter:progid:DXImageTransform.Microsoft.gradient(startcolorstr=#FFFFFFFF,endcolorstr=#efefefef,gradientType=0);width:23px;zoom:1;" & Chr(34) & _
                                       " onfocus=" & Chr(34) & "blur()" & Chr(34) & _
                                       " value=" & Chr(34) & HtmlText(nr("YDDH")) & Chr(34) & ">" & "</td>" & _
                                 "<td width=" & Chr(34) & "16" & Chr(34) & ">" & imgTx & "</td><td width=" & Chr(34) & _
                                 "45%" & Chr(34) & " align=" & Chr(34) & "left" & Chr(34) & " style=" & Chr(34) & "color:#003399" & Chr(34) & ">" & _
                                 "<div>" & _
                                 "<a href=" & Chr(34) & "#" & Chr(34) & " onclick=" & Chr(34) & "Mpckb" & drv("UID") & ".click()" & Chr(34) & ">" & HtmlText(TrimNullEmpty(drv("CName"), drv("Name"))) & "</a></div>" & _
                                 "<div>" & _
                                 "<a href=" & Chr(34) & "#" & Chr(34) & " onclick=" & Chr(34) & "Mpckb" & drv("UID") & ".click()" & Chr(34) & ">" & HtmlText(TrimNullEmpty(drv("YDDH"))) & "</a></div></td>" & _
                                 "<td width=" & Chr(34) & "40%" & Chr(34) & "><div>" & HtmlText(TrimNullEmpty(drv("SZBM"), "")) & "</font></div>" & _
                                 "<div>" & HtmlText(TrimNullEmpty(drv("DRZW"), "")) & "</div></td></tr></table>"
                    End If
                    ndt.Rows.Add(nr)
                Next
            End If
            If Not (ndt Is Nothing) Then
                Dim dv As New DataView(ndt)
                '使用分页
                Dim pds As PagedDataSource = New PagedDataSource
                pds.DataSource = dv
                pds.AllowPaging = True
                ' Only the first page of 12 rows is bound, since CurrentPageIndex is fixed at 0.
                pds.PageSize = 12
                pds.CurrentPageIndex = 0
                Me.DataList1.DataSource = pds
                Me.DataList1.DataBind()
            End If
        End If
        DB_cn.Close()
    End Sub

    ''' <summary>
    ''' Resolves a group to the phone numbers of all its members, descending into member groups.
    ''' Returns yddh unchanged when isgm is false, and an empty string when a group has no members.
    ''' </summary>
    Public Function gGrpMemsYDDH(ByVal uid As Object, ByVal uname As Object, ByVal yddh As Object, _
                                 ByVal isgm As Object, _
                                 ByRef gur As Cls_GetUsers, _
                                 ByRef tempdbcon As SqlConnection) As String
        Dim returnms As String
        If Convert.ToBoolean(isgm) Then
            '不断获取子组，直到获得tel
            Dim tmpdt As DataTable
            Dim tmpudt As DataTable
            Dim tmpGMS As String
            tmpGMS = ""
            ' A fresh members query is created per call, so nested calls do not overwrite the
            ' GroupUid the outer loop is reading.
            Dim tmpgGrpM As New Cls_GetGroupMembers
            tmpgGrpM.GroupUid = uid
            tmpdt = tmpgGrpM.GetGroupMembers(tempdbcon)
            If Not (tmpdt Is Nothing) Then
                If tmpdt.Rows.Count > 0 Then
                    Dim MdIsgoupM As Boolean
                    Dim recuruid As Integer
                    Dim recurname As String
                    Dim recuryddh As String
                    For Each tmpdr As DataRow In tmpdt.Rows
                        recuryddh = TrimNullEmpty(tmpdr("Tel"), "")
                        recuruid = tmpdr("UID")
                        recurname = tmpdr("Name")
                        ' Each member is looked up by name through gur (Mode 0) to learn whether
                        ' it is itself a group. The code expects that lookup to return at least
                        ' one row, since it reads Rows(0).
                        gur.Name = recurname
                        gur.Mode = 0
                        tmpudt = gur.GetUsers(tempdbcon)
                        MdIsgoupM = Convert.ToBoolean(tmpudt.Rows(0)("IsMember"))
                        If MdIsgoupM Then
                            ' A nested group's result is appended as one already-joined piece;
                            ' empty results are skipped, so no blank entries or doubled commas
                            ' appear.
                            Dim subGMS As String = gGrpMemsYDDH(recuruid, recurname, tmpGMS, MdIsgoupM, gur, tempdbcon)
                            If subGMS <> String.Empty Then
                                tmpGMS += subGMS + ","
                            End If
                        Else
                            ' The duplicate check searches the accumulated string. A number
                            ' already present is not added twice, and an empty tel is never added,
                            ' because IndexOf of an empty string returns 0. For example, members
                            ' with tels "1380" and "1380" give "1380,".
                            If tmpGMS.IndexOf(recuryddh) = -1 Then
                                tmpGMS += recuryddh + ","
                            End If
                        End If
                    Next
                End If
            End If
            ' Trimming the trailing comma turns "1380,1390," into "1380,1390"; a group with no
            ' numbers yields an empty string.
            returnms = tmpGMS.TrimEnd(",")
        Else
            returnms = yddh
        End If
        Return returnms
    End Function

    ''' <summary>
    ''' Returns ob2 when ob1's text is empty or ob1 is DBNull, and otherwise returns ob1 itself.
    ''' Because DBNull.ToString is empty, the first test already catches nulls. For example, CName
    ''' "" with Name "li" returns "li".
    ''' </summary>
    Public Function TrimNullEmpty(ByVal ob1, ByVal ob2) As Object
        If ob1.ToString = String.Empty Then
            Return ob2
        End If
        If IsDBNull(ob1) Then
            Return ob2
        Else
            Return ob1
        End If
    End Function

    ''' <summary>
    ''' Wraps a non-empty value in parentheses, so "13800" becomes "(13800)"; an empty or null value
    ''' gives an empty string, so no empty brackets are shown under a name.
    ''' </summary>
    Public Function TrimNullEmpty(ByVal ob1) As String
        If ob1.ToString = String.Empty Then
            Return String.Empty
        End If
        If IsDBNull(ob1) Then
            Return String.Empty
        Else
            Return "(" & ob1 & ")"
        End If
    End Function

    ''' <summary>
    ''' Convert.ToString turns DBNull and Nothing into an empty string before HTML encoding, so
    ''' database values can be passed straight in when building the markup.
    ''' </summary>
    Private Function HtmlText(ByVal v As Object) As String
        Return Server.HtmlEncode(Convert.ToString(v))
    End Function
End Class
