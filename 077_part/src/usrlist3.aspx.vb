' Fills a multi-select list with rows from a category table fetched for the current user, and
' offers a phone-number lookup that browser script can call. On load, the page registers itself
' with the Ajax library and lists at most the first 30 rows. The button runs the same fetch again
' and lists every row whose Subject contains the typed text. Both paths read a stored parameter
' keyed by the user's id, pass it to the category query and close the connection. They then build
' each item's text from Subject plus an Author/ZTC suffix, and its value from a column named in
' the query string or from FLh.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class UserManager_usrList3
    Inherits System.Web.UI.Page

    Dim users As New ZaltaTro.ClTo_I.Cls_IsUserName
    ''' <summary>
    ''' gUsr and gGrpM are page fields that getUsrPhoneNum reuses, setting their properties before
    ''' each query.
    ''' </summary>
    Dim gUsr As New ZaltaTro.ClTo_G.Cls_GetUsers
    Dim gGrpM As New ZaltaTro.ClTo_G.Cls_GetGroupMembers
    Dim uid As Integer
    Dim psw As String

    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Mul_SelSrc As System.Web.UI.HtmlControls.HtmlSelect

    ''' <summary>
    ''' Registration lets client script call getUsrPhoneNum. LoadUsr runs on every request,
    ''' postbacks included, so on a search the list is filled here first and then cleared and
    ''' refilled by Button1_Click.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Ajax.Utility.RegisterTypeForAjax(GetType(UserManager_usrList3))

        Call LoadUsr()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles Button1.Click
        Dim cPub As New ClsPub
        Dim garravex_u As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim cSmsMemGrp As String
        Dim csu_DT As DataTable
        Dim sqlcn As SqlConnection
        Dim gName As String
        sqlcn = garravex_u.U_GetSqlDBconn
        cSmsMemGrp = ClsPub.getSysP(sqlcn, "gMyTXL" & CStr(garravex_u.UserUID))
        ' A missing or empty parameter falls back to 0. Otherwise CInt checks the text as a
        ' number, throwing on non-numeric text, and the result is stored back into the string
        ' variable.
        If cSmsMemGrp = "" Or cSmsMemGrp Is Nothing Then
            cSmsMemGrp = 0
        Else
            cSmsMemGrp = CInt(cSmsMemGrp)
        End If
        csu_DT = cPub.getCategory(sqlcn, garravex_u.UserUID, garravex_u.UserPsw, cSmsMemGrp, 0)
        ' The connection is closed straight after the query because the DataTable already holds
        ' the rows, and the filtering below needs no database.
        sqlcn.Close()
        If csu_DT Is Nothing Then
        Else
            Dim rCnt As Integer
            Dim SACtrlName As String
            Dim csu_DV As DataView
            Dim SAFilter As String
            ' Doubling single quotes keeps a quote typed in the box from ending the filter's
            ' string literal, and a bracket or wildcard is bracketed, so the DataView expression
            ' still parses and the text is matched as typed.
            Dim SAText As String = System.Text.RegularExpressions.Regex.Replace(Text1.Value.Replace("'", "''"), "[\[\]*%]", "[$0]")
            ' The filter matches any Subject that contains the typed text. For example, typing a*b
            ' becomes a[*]b, giving Subject like '*a[*]b*', which matches only a literal asterisk.
            SAFilter = "Subject like '*" & SAText & "*' or Subject like '*" & SAText & "*'"
            csu_DV = New DataView(csu_DT, SAFilter, "", DataViewRowState.CurrentRows)
            Mul_SelSrc.Items.Clear()
            Dim ListItem As System.Web.UI.WebControls.ListItem
            For rCnt = 0 To (csu_DV.Count - 1)
                ListItem = New System.Web.UI.WebControls.ListItem()
                gName = csu_DV.Item(rCnt)("Subject")
                Dim cgt As String = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("Author")), "", csu_DV.Item(rCnt)("Author")))
                Dim cZw As String = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("ZTC")), "", csu_DV.Item(rCnt)("ZTC")))
                ' Suffix examples: Author "A" with ZTC "B" gives "(A-B)", and Author "A" with ZTC
                ' empty gives "(A-)". Author empty with ZTC "B" gives "(-B)", which the ElseIf
                ' turns into "(B)". Both empty gives "(-)", which is dropped.
                Dim temp As String = "(" & cgt.Trim & "-" & cZw.Trim & ")"
                If temp = "(-)" Then
                    temp = ""
                ElseIf CStr(temp.Chars(1)) = "-" Then
                    temp = temp.Replace("-", "")
                End If
                Dim cCgt As String
                cCgt = gName & temp
                ListItem.Text = cCgt
                ' A ColName query value chooses which column fills the item value, and that column
                ' must exist in the table or the row indexer throws. Without ColName, FLh is used.
                If Request.QueryString("ColName") <> "" Then
                    SACtrlName = Request.QueryString("ColName")
                    ListItem.Value = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)(SACtrlName)), "", csu_DV.Item(rCnt)(SACtrlName)))
                Else
                    ListItem.Value = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("FLh")), "", csu_DV.Item(rCnt)("FLh")))
                End If
                Mul_SelSrc.Items.Add(ListItem)
            Next rCnt
        End If
    End Sub
    Private Sub LoadUsr()
        Dim cPub As New ClsPub
        Dim garravex_u As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim cSmsMemGrp As String
        Dim csu_DT As DataTable
        Dim sqlcn As SqlConnection
        sqlcn = garravex_u.U_GetSqlDBconn
        cSmsMemGrp = ClsPub.getSysP(sqlcn, "gMyTXL" & CStr(garravex_u.UserUID))
        If cSmsMemGrp = "" Or cSmsMemGrp Is Nothing Then
            cSmsMemGrp = 0
        Else
            cSmsMemGrp = CInt(cSmsMemGrp)
        End If
        csu_DT = cPub.getCategory(sqlcn, garravex_u.UserUID, garravex_u.UserPsw, cSmsMemGrp, 0)
        sqlcn.Close()
        If csu_DT Is Nothing Then
        Else
            Dim rCnt As Integer
            Dim rCount As Integer
            Dim SACtrlName As String
            Dim csu_DV As DataView
            Dim gName As String
            csu_DV = New DataView(csu_DT, "", "", DataViewRowState.CurrentRows)
            Mul_SelSrc.Items.Clear()
            ' Upper loop bound that caps the list at 30 items. A count of 50 gives 29 (30 items),
            ' a count of 5 gives 4, and a count of 0 gives -1, so the loop body never runs.
            rCount = IIf(csu_DV.Count > 30, 29, csu_DV.Count - 1)
            Dim ListItem As System.Web.UI.WebControls.ListItem
            For rCnt = 0 To rCount
                ListItem = New System.Web.UI.WebControls.ListItem()
                gName = csu_DV.Item(rCnt)("Subject")
                Dim cgt As String = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("Author")), "", csu_DV.Item(rCnt)("Author")))
                Dim cZw As String = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("ZTC")), "", csu_DV.Item(rCnt)("ZTC")))
                Dim temp As String = "(" & cgt.Trim & "-" & cZw.Trim & ")"
                If temp = "(-)" Then
                    temp = ""
                ElseIf CStr(temp.Chars(1)) = "-" Then
                    temp = temp.Replace("-", "")
                End If
                Dim cCgt As String
                cCgt = gName & temp
                ListItem.Text = cCgt
                If Request.QueryString("ColName") <> "" Then
                    SACtrlName = Request.QueryString("ColName")
                    ListItem.Value = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)(SACtrlName)), "", csu_DV.Item(rCnt)(SACtrlName)))
                Else
                    ListItem.Value = CStr(IIf(IsDBNull(csu_DV.Item(rCnt)("FLh")), "", csu_DV.Item(rCnt)("FLh")))
                End If
                Mul_SelSrc.Items.Add(ListItem)
            Next rCnt
        End If
    End Sub

    ''' <summary>
    ''' Session read access lets this run from client script. It returns the tel of the first user
    ''' matching the name, or for a member-flagged row, every member's tel joined by commas. If
    ''' nothing matches, it returns an empty string.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function getUsrPhoneNum(ByVal UsrCName As String) As String
        Dim tel As String = ""
        Dim cPub As New ClsPub
        Dim ds As DataTable
        Dim cn As SqlConnection = cPub.cnQuatatix
        gUsr.Name = UsrCName
        ds = gUsr.GetUsers(cn)
        Dim gUph As String = ""
        If Not ds Is Nothing Then
            Dim dvw As New DataView(ds)

            If dvw.Count > 0 Then
                ' When the first row has IsMember 1, its UID is passed as the group uid, with the
                ' operator credentials taken from cPub.Gca.
                If dvw.Item(0)("IsMember") = 1 Then
                    gGrpM.OperationUid = cPub.Gca.OperationUid
                    gGrpM.Password = cPub.Gca.Password
                    gGrpM.GroupUid = CInt(dvw.Item(0)("UID"))
                    ds = gGrpM.GetGroupMembers(cn)
                    If Not ds Is Nothing Then
                        If ds.Rows.Count > 0 Then
                            For Each dr As DataRow In ds.Rows
                                ' Each tel is added with a trailing comma, and the TrimEnd below
                                ' removes the last one. For example, "1,2," becomes "1,2".
                                gUph += dr("tel") + ","
                            Next
                        End If
                    End If

                    tel = gUph.TrimEnd(",")
                Else
                    tel = dvw.Item(0)("tel")
                End If
            End If
        End If
        cn.Close()
        Return tel
    End Function
End Class
