Imports SldDataAccess.DBOperation
Imports ZaltaTro.ClTo_Q
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType

Partial Class Property_Card_Of_SetRight
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' CID and Seq are read from the query string on every request and copied into Qt, so each
    ''' stored-procedure call through Qt works on the same card and sequence.
    ''' </summary>
    Dim CID As Long
    Dim Seq As Short
    Dim clpub As New ClsPub
    ''' <summary>
    ''' tSel holds the users that already have a right, and Dv holds the candidate users; both are
    ''' rebuilt on each refresh and disposed in Page_Unload.
    ''' </summary>
    Dim tSel, Dv As DataTable
    Dim rows() As DataRow
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Qt carries shared state between calls: Para chooses the operation (OtGet, OtAdd, OtDel,
    ''' OtUpd), and the ID, Uid and RID fields must be set before each QtRightInfo call.
    ''' </summary>
    Dim Qt As New ZaltaTro.ClTo_Q.Cls_QtRightInfo
    Dim i As Short

    '清除缓存
    Private Sub SetPageNoCache()
        ' An expiry in the past plus the no-cache headers make the browser fetch the page again,
        ' so the lists never show stale rights.
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        ' The numbers passed to fCheckBox are 0, 1, 2 and 4, the same RID values that tResh uses
        ' to tick the boxes.
        CBox1.Attributes.Add("onclick", "fCheckBox(this,0)")
        CBox2.Attributes.Add("onclick", "fCheckBox(this,1)")
        CBox3.Attributes.Add("onclick", "fCheckBox(this,2)")
        CBox4.Attributes.Add("onclick", "fCheckBox(this,4)")
        SelChoseUser.Attributes.Add("onclick", "javascript:SelHasRight.selectedIndex=-1;td_Check.disabled=true")
        SelHasRight.Attributes.Add("onchange", "javascript:Hrchange(this.value)")
        CID = Request.QueryString("CID")
        Seq = Request.QueryString("Sequence")
        cnn = clpub.cnQuatatix
        Me.Qt.CID = CID
        Me.Qt.Sequence = Seq
        ' A non-empty hidden UpVal means the client has queued right-type changes, and these are
        ' saved before anything else on the page runs.
        If UpVal.Value <> "" Then
            Call upsubmit()
        End If
        ' The lists are only filled on the first load here; on later postbacks the button handlers
        ' refill them.
        If Not Page.IsPostBack Then
            Call butFind_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub tResh()
        SelChoseUser.Items.Clear()
        SelHasRight.Items.Clear()
        ' With ID and Uid set to 0, OtGet returns the rights rows for the current CID and
        ' Sequence.
        Qt.Para = "OtGet"
        Qt.ID = 0
        Qt.Uid = 0
        tSel = Qt.QtRightInfo(cnn)
        tSel.Columns.Add("Text")
        tSel.Columns.Add("Val")
        Dv = clpub.getUser(cnn, Qt.OperationUid, Qt.Password, 2, "")
        '删除已有权限的用户  
        For i As Integer = Dv.Rows.Count - 1 To 0 Step -1
            Dv.Rows(i)("CName") = Dv.Rows(i)("Name") & "-" & Dv.Rows(i)("CName")
            rows = tSel.Select("UID=" & Dv.Rows(i)("UID"))
            If rows.Length > 0 Then
                ' Val packs the fields as UID*RID*ID, for example "12*2*305", and the delete
                ' handler reads the third part back as the record ID.
                rows(0)("Val") = rows(0)("UID") & "*" & rows(0)("RID") & "*" & rows(0)("ID")
                rows(0)("Text") = Dv.Rows(i)("CName")
                Dv.Rows.Remove(Dv.Rows(i))
            End If
        Next
        ' AcceptChanges commits the removals and the edited CName values, so Dv ends up as the
        ' users who still have no right.
        Dv.AcceptChanges()
        '将该岗位有权限的添加到列表中
        If tSel.Rows.Count > 0 Then
            td_Check.Disabled = False
            With SelHasRight
                .DataSource = tSel.DefaultView
                .DataTextField = "Text"
                .DataValueField = "Val"
                .DataBind()
                .SelectedIndex = 0
                SelChoseUser.SelectedIndex = -1
                '根据权限类型来选中复选框
                Select Case tSel.Rows(0)("RID").ToString
                    Case 0
                        CBox1.Checked = True
                        CBox2.Checked = False
                        CBox3.Checked = False
                        CBox4.Checked = False
                    Case 1
                        CBox1.Checked = False
                        CBox2.Checked = True
                        CBox3.Checked = False
                        CBox4.Checked = False
                    Case 2
                        CBox1.Checked = False
                        CBox2.Checked = False
                        CBox3.Checked = True
                        CBox4.Checked = False
                    Case 4
                        CBox1.Checked = False
                        CBox2.Checked = False
                        CBox3.Checked = False
                        CBox4.Checked = True
                End Select
            End With
            butDelItem.Enabled = True
        Else
            butDelItem.Enabled = False
        End If
    End Sub
    Private Sub butFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butFind.Click
        ' tResh runs first so that Dv and SelHasRight are current before the candidate list is
        ' built.
        Call tResh()
        Dim k As Short
        If txtFind.Text = "" Then
            If Dv.Rows.Count > 0 Then
                With SelChoseUser
                    .DataSource = Dv
                    .DataTextField = "CName"
                    .DataValueField = "Uid"
                    .DataBind()
                    .SelectedIndex = 0
                    SelHasRight.SelectedIndex = -1
                End With
            End If
        Else
            SelChoseUser.Items.Clear()
            ' Single quotes are doubled so the search text stays a valid literal inside the
            ' DataTable LIKE filter.
            rows = Dv.Select("CName like '%" + txtFind.Text.Replace("'", "''") + "%'")
            If rows.Length > 0 Then
                With SelChoseUser
                    ' The list is capped at 50 entries, so k runs from 0 to 49 when there are more
                    ' matches.
                    For k = 0 To IIf(rows.Length > 50, 49, rows.Length - 1)
                        .Items.Add(rows(k)("CName"))
                        .Items(.Items.Count - 1).Value = rows(k)("Uid")
                        If rows(k)("IsMember") = 1 Then
                            .Items(.Items.Count - 1).Attributes.Add("style", "COLOR: blue")
                        End If
                    Next
                    .SelectedIndex = 0
                    SelHasRight.SelectedIndex = -1
                End With
            End If
        End If
        If SelChoseUser.Items.Count > 0 Then
            td_Check.Disabled = True
            butAddItem.Enabled = True
        Else
            butAddItem.Enabled = False
        End If
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not Dv Is Nothing Then
            Dv.Dispose()
        End If
        If Not tSel Is Nothing Then
            tSel.Dispose()
        End If
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    '添加新的权限
    Private Sub butAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddItem.Click
        ' A new right is always stored with RID 0, the type shown by CBox1.
        If SelChoseUser.SelectedIndex > -1 Then
            Qt.Para = "OtAdd"
            Qt.CID = CID
            Qt.ID = 0
            Qt.Sequence = Seq
            Qt.Uid = SelChoseUser.Value
            Qt.RID = 0
            Qt.QtRightInfo(cnn)
        End If
        Call butFind_Click(Nothing, Nothing)
    End Sub

    '删除权限
    Private Sub butDelItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelItem.Click
        If SelHasRight.SelectedIndex > -1 Then
            Qt.Para = "OtDel"
            ' The third part of the packed value is the record ID; for "12*2*305" the ID is 305.
            Qt.ID = SelHasRight.Value.Split("*")(2)
            Qt.QtRightInfo(cnn)
        End If
        Call butFind_Click(Nothing, Nothing)
    End Sub

    Private Sub upsubmit()
        Dim rt() As String
        Dim tmpstr() As String, i As Integer
        ' UpVal holds entries like "5*1*40|7*0*41|". The trailing bar leaves an empty last piece,
        ' so the loop stops at Length-2, which here covers indexes 0 and 1.
        tmpstr = UpVal.Value.Split("|")
        Qt.Para = "OtUpd"
        For i = 0 To tmpstr.Length - 2
            rt = tmpstr(i).Split("*")
            Qt.Uid = rt(0)
            Qt.RID = rt(1)
            Qt.ID = rt(2)
            Dv = Qt.QtRightInfo(cnn)
        Next
        ' After the updates are saved, the script closes the popup window.
        Response.Write("<Script>window.close()</Script>")
    End Sub
End Class
