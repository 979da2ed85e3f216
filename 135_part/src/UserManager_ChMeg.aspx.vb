Imports System.Data.SqlClient

Partial Class UserManager_ChMeg
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared helper that supplies the operator's credentials (Gca) and the cnQuatatix connection
    ''' used by both handlers.
    ''' </summary>
    Dim clpub As New ClsPub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Expires of -1 and the no-cache headers keep the browser from showing a stale copy of the
        ' profile after an edit.
        Response.Expires = -1
        Response.AddHeader("Pragma", "no-cache")
        Response.AddHeader("Cache-Control", "no-cache")
        ' Fields are filled only on the first request. On postback they keep the user's edits,
        ' which Button1_Click then reads.
        If Not Page.IsPostBack Then
            Dim Tb As DataTable
            Dim ClT As New ZaltaTro.ClTo_G.Cls_GetRegUser

            ClT.OperationUid = clpub.Gca.OperationUid
            ClT.Password = clpub.Gca.Password
            ' A UID in the query string selects another user's record. A non-numeric value makes
            ' CType throw.
            If Request.QueryString("UID") <> "" Then
                ClT.UID = CType(Request.QueryString("UID"), Integer)
            End If

            With ClT
                Dim tmpcn As SqlConnection = Me.clpub.cnQuatatix
                Try
                    Tb = .GetRegUser(tmpcn)
                Finally
                    ' The connection is closed in Finally, so it is released even when GetRegUser
                    ' throws.
                    tmpcn.Close()
                End Try
            End With
            ' Row 0 is read without a count check, so GetRegUser must return at least one row.
            ' Each column is copied only when it is not DBNull; otherwise the control keeps its
            ' markup default.
            If Not IsDBNull(Tb.Rows(0).Item("UserCName")) Then UCName.Value = CType(Tb.Rows(0).Item("UserCName"), String)
            If Not IsDBNull(Tb.Rows(0).Item("YDDH")) Then YDDH.Value = CType(Tb.Rows(0).Item("YDDH"), String)
            If Not IsDBNull(Tb.Rows(0).Item("JTDH")) Then JTDH.Value = CType(Tb.Rows(0).Item("JTDH"), String)
            If Not IsDBNull(Tb.Rows(0).Item("BGDH")) Then BGDH.Value = CType(Tb.Rows(0).Item("BGDH"), String)
            If Not IsDBNull(Tb.Rows(0).Item("GZDW")) Then GZDW.Value = CType(Tb.Rows(0).Item("GZDW"), String)
            If Not IsDBNull(Tb.Rows(0).Item("DWDZ")) Then DWDZ.Value = CType(Tb.Rows(0).Item("DWDZ"), String)
            If Not IsDBNull(Tb.Rows(0).Item("DWYB")) Then DWYB.Value = CType(Tb.Rows(0).Item("DWYB"), String)
            If Not IsDBNull(Tb.Rows(0).Item("SZBM")) Then SZBM.Value = CType(Tb.Rows(0).Item("SZBM"), String)
            If Not IsDBNull(Tb.Rows(0).Item("DRZW")) Then DRZW.Value = CType(Tb.Rows(0).Item("DRZW"), String)
            If Not IsDBNull(Tb.Rows(0).Item("JTDZ")) Then JTDZ.Value = CType(Tb.Rows(0).Item("JTDZ"), String)
            If Not IsDBNull(Tb.Rows(0).Item("JTYB")) Then JTYB.Value = CType(Tb.Rows(0).Item("JTYB"), String)
            If Not IsDBNull(Tb.Rows(0).Item("EMail")) Then Email.Value = CType(Tb.Rows(0).Item("EMail"), String)
            ' The stored value is trimmed so that surrounding spaces do not change the value given
            ' to the select.
            If Not IsDBNull(Tb.Rows(0).Item("xingbie")) Then Select2.Value = Tb.Rows(0).Item("xingbie").ToString.Trim
            If Not IsDBNull(Tb.Rows(0).Item("BirthDay")) Then BDay.Value = CType(Tb.Rows(0).Item("BirthDay"), String)
            If Not IsDBNull(Tb.Rows(0).Item("Description")) Then Discription.Value = CType(Tb.Rows(0).Item("Description"), String)

            '考勤卡号取得
            Dim kqUid As Integer = clpub.Gca.OperationUid
            ' This follows the same rule as the lookup above: the query-string UID wins, otherwise
            ' the operator's own id is used. That way the work id belongs to the same user as the
            ' profile.
            If Request.QueryString("UID") <> "" Then kqUid = CType(Request.QueryString("UID"), Integer)
            Dim kqUserinfo As New GARRAVEX.KQSystem.UserInfo(kqUid)
            If Not IsDBNull(kqUserinfo.DbUserInfo.WorkerID) Then
                WorkId.Value = kqUserinfo.DbUserInfo.WorkerID
            End If
            ' CID is kept in a page field so Button1_Click can send it back on save.
            CID.Value = CType(Tb.Rows(0).Item("CID"), String)
        End If
    End Sub
    ''' <summary>
    ''' The save handler copies every field into an update object, writes it, and then stores the
    ''' work id separately.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim CUp As New ZaltaTro.ClTo_U.Cls_UpdateRegUserInfo

        CUp.OperationUid = clpub.Gca.OperationUid
        CUp.Password = clpub.Gca.Password
        CUp.UserCName = Me.UCName.Value
        CUp.YDDH = Me.YDDH.Value
        CUp.JTDH = Me.JTDH.Value
        CUp.BGDH = Me.BGDH.Value
        CUp.GZDW = Me.GZDW.Value
        CUp.DWDZ = Me.DWDZ.Value
        CUp.DWYB = Me.DWYB.Value
        CUp.SZBM = Me.SZBM.Value
        CUp.DRZW = Me.DRZW.Value
        CUp.JTDZ = Me.JTDZ.Value
        CUp.JTYB = Me.JTYB.Value
        CUp.Email = Me.Email.Value
        CUp.CID = IIf(Me.CID.Value <> "", CInt(Me.CID.Value), 0)
        ' The target is the query-string UID when present, else the operator. The work-id save
        ' below reuses UpdateUID, so both stores update the same user.
        If Request.QueryString("UID") <> "" Then
            CUp.UpdateUID = CType(Request.QueryString("UID"), Integer)
        Else
            CUp.UpdateUID = clpub.Gca.OperationUid
        End If
        CUp.XingBie = Me.Select2.Value
        ' BirthDay is set only when text was entered. Text that can't convert to Date throws here,
        ' outside the Try.
        If Me.BDay.Value <> "" Then
            CUp.BirthDay = CType(Me.BDay.Value, Date)
        End If
        CUp.Description = Me.Discription.Value
        ' A failure in either the database update or the work-id save is caught and reported with
        ' an alert instead of an error page.
        Try
            With CUp
                Dim tmpcn As SqlConnection = Me.clpub.cnQuatatix
                Try
                    .UpdateRegUserInfo(tmpcn)
                Finally
                    tmpcn.Close()
                End Try
            End With
            '保存考勤工号
            Dim kqUserinfo As New GARRAVEX.KQSystem.UserInfo(CUp.UpdateUID)
            ' The work id is saved through the separate KQSystem UserInfo object, only after the
            ' main update returned without error.
            kqUserinfo.DbUserInfo.WorkerID = Me.WorkId.Value
            kqUserinfo.UserInfoAddUpdate()
            Response.Write("<script>alert('资料更新成功!');window.returnValue='ok';</script>")
            ' This second script overwrites returnValue with the query-string UID and closes the
            ' dialog, so the caller receives the UID rather than 'ok'.
            Response.Write("<Script>window.returnValue=" & Request.QueryString("UID") & ";window.close()</Script>")
        Catch ex As Exception
            Response.Write("<script>alert('资料更新失败!');</script>")
        End Try
    End Sub

End Class
