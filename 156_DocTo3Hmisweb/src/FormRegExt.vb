' Lets the user manage per-user registry settings: extensions stored as value names under an
' Extension key, each paired with a command string, plus a "Rember" bit flag and a "ProCount"
' number. The list view is never edited in place. After the add, edit or delete dialogs succeed,
' ReshLstExt rebuilds it from the registry. The radio buttons and combo box write straight to the
' registry when clicked or changed.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports BraneRa

Public Class FormRegExt
    Private isExtChange As Boolean
    Private Sub FormRegExt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ImgLst.ColorDepth = ColorDepth.Depth32Bit
        ReshLstExt()
        Dim iv As Integer
        iv = GetRegVal("Rember")
        ' Bit 4 of "Rember" selects the SQL option, e.g. 5 And 4 = 4 checks RadServerSql; when the
        ' bit is clear, the radio buttons stay as the designer set them.
        If (iv And &H4) Then
            RadServerSql.Checked = True
        End If
        ' A zero count is replaced by the default 3 before it is shown, so the combo box never
        ' shows 0.
        If GetRegVal("ProCount") = 0 Then
            SetRegVal("ProCount", 3)
        End If
        cmdProCount.Text = GetRegVal("ProCount")
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the registry and selects the item named Ext, or the first listed item
    ''' when Ext is empty; returns the selected name, or Ext unchanged when nothing matched or the
    ''' key is absent.
    ''' </summary>
    Private Function ReshLstExt(Optional ByVal Ext As String = "") As String
        Dim subkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", False)
        Dim Mlist() As String, commd As String
        Dim i As Int16, lt As ListViewItem
        If Not subkey Is Nothing Then
            Mlist = subkey.GetValueNames()
            ListVExt.Items.Clear()

            For i = 0 To Mlist.Length - 1
                ' Only value names starting with a dot are listed; an empty default-value name
                ' gives -1 and is skipped.
                If Mlist(i).IndexOf("."c) = 0 Then
                    ' Icons are cached by extension key, so repeated refreshes do not add
                    ' duplicates; the item added below refers to the icon by that same key.
                    If ImgLst.Images.IndexOfKey(Mlist(i)) < 0 Then
                        ImgLst.Images.Add(Mlist(i), GetIcon(Mlist(i), 1))
                    End If
                    lt = ListVExt.Items.Add(Mlist(i), Mlist(i))
                    commd = subkey.GetValue(Mlist(i), "")
                    lt.SubItems.Add(commd)
                    ' And binds tighter than Or, so this reads Mlist(i) = Ext Or (Ext = "" And
                    ' Count = 1). Setting Ext afterwards stops later items from matching.
                    If Mlist(i) = Ext Or Ext = "" And ListVExt.Items.Count = 1 Then
                        ListVExt.FocusedItem = lt
                        lt.Selected = True
                        Ext = Mlist(i)
                    End If
                End If
            Next
            subkey.Close()
        End If
        Return Ext
    End Function

    ''' <summary>
    ''' Double-clicking does the same as Button1: it edits the focused extension in FormSet and
    ''' refreshes only on OK.
    ''' </summary>
    Private Sub ListVExt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVExt.DoubleClick
        If ListVExt.FocusedItem Is Nothing Then
            MessageBox.Show("请选择条目!", "你没有选中条目!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim f As New FormSet
        f.Suffix = ListVExt.FocusedItem.Text
        If f.ShowDialog(Me) = DialogResult.OK Then
            ReshLstExt()
        End If
    End Sub

    Private Sub ListVExt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVExt.SelectedIndexChanged
    End Sub

    Private Sub txtExtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub


    Private Sub txtExtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub butDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Despite its name, this button adds a new extension through FormAdd.
    ''' </summary>
    Private Sub butOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOk.Click
        Dim f As New FormAdd
        If f.ShowDialog(Me) = DialogResult.OK Then
            ReshLstExt()
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Close()
    End Sub

    Private Sub butDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDel.Click
        If ListVExt.FocusedItem Is Nothing Then
            MessageBox.Show("请选择条目!", "你没有选中条目!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If MessageBox.Show("确认要删除" & ListVExt.FocusedItem.Text & "类型文件的编辑程序设定?!", "删除确定", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            Dim subkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", True)
            If Not subkey Is Nothing Then
                ' RegistryKey.DeleteValue without a second argument throws if the value no longer
                ' exists.
                subkey.DeleteValue(ListVExt.FocusedItem.Text)
                subkey.Close()
            End If
            isExtChange = False
            ReshLstExt()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListVExt.FocusedItem Is Nothing Then
            MessageBox.Show("请选择条目!", "你没有选中条目!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim f As New FormSet
        f.Suffix = ListVExt.FocusedItem.Text
        If f.ShowDialog(Me) = DialogResult.OK Then
            ReshLstExt()
        End If
    End Sub

    Private Sub RadServerWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadServerWeb.Click
        ' Clears only bit 4 and keeps the other bits, e.g. 5 becomes 1; the SQL handler below sets
        ' it, so 1 becomes 5.
        SetRegVal("Rember", GetRegVal("Rember") And (Not 4))
    End Sub

    Private Sub RadServerSql_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadServerSql.Click
        SetRegVal("Rember", GetRegVal("Rember") Or (4))
    End Sub

    Private Sub cmdProCount_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProCount.SelectedIndexChanged
        ' CInt converts the chosen text, so the combo entries must be numeric.
        SetRegVal("ProCount", CInt(cmdProCount.Text))
    End Sub

End Class
