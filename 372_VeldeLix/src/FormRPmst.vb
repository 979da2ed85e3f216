' Dialog that edits report print settings held on the owning FormPTool: Load copies its current
' values into the controls, Submit writes them back and Cancel closes without writing. frmPtool
' must be assigned before the form loads, since Load reads it at once. The second radio choice
' (RPTypeInt 1) adds a second table name and a rows-per-page count.
Imports BraneRa.AToMod
Public Class FormRPmst

    Friend frmPtool As FormPTool

    Private Sub FormRPmst_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdDuiXian.SelectedIndex = 0
        cmdDuiXian.Text = meGetObjectN(frmPtool.gPrintObjectType)
        ' Setting a radio's Checked raises radio2_CheckedChanged, which shows or hides the
        ' second-table controls to match the loaded mode.
        If frmPtool.RPTypeInt = 0 Then
            radio1.Checked = True
        Else
            radio2.Checked = True
            ' A stored count of 0 is shown as 10.
            txtRowCount.Text = IIf(frmPtool.gPrintPageLineCount = 0, 10, frmPtool.gPrintPageLineCount)
        End If
        cmdDadN.SelectedIndex = 0
        If frmPtool.RPRSMainstr <> "" Then cmdDadN.Text = meGetCN(frmPtool.RPRSMainstr)
        cmdTabN.SelectedIndex = 0
        If frmPtool.RPRSSubstr <> "" Then cmdTabN.Text = meGetCN(frmPtool.RPRSSubstr)
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        If radio1.Checked Then
            frmPtool.RPTypeInt = 0
            ' The first mode clears the second table and the row count, so old values from the
            ' second mode are not kept.
            frmPtool.RPRSSubstr = ""
            frmPtool.gPrintPageLineCount = 0
        Else
            frmPtool.RPTypeInt = 1
            frmPtool.RPRSSubstr = meGetCN(cmdTabN.Text)
            ' An empty box stores 0, the same value the first mode uses.
            If txtRowCount.Text = "" Then
                frmPtool.gPrintPageLineCount = 0
            Else
                frmPtool.gPrintPageLineCount = CType(txtRowCount.Text, Int16)
            End If
        End If
        frmPtool.RPRSMainstr = meGetCN(cmdDadN.Text)
        ' Stores the list position of the chosen entry, not its text.
        frmPtool.gPrintObjectType = cmdDuiXian.SelectedIndex
        Me.Close()
    End Sub

    Private Sub radio2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radio2.CheckedChanged
        Label2.Visible = radio2.Checked
        cmdTabN.Visible = radio2.Checked
        Label4.Visible = radio2.Checked
        txtRowCount.Visible = radio2.Checked
        If radio2.Checked Then
            Label1.Text = "表头数据表名"
            Label1.Left = 4
        Else
            Label1.Text = "数据表名"
            Label1.Left = 16
        End If
    End Sub

    Private Sub txtRowCount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRowCount.KeyPress
        Dim c As Int16
        c = Asc(e.KeyChar)
        ' Since And binds tighter than Or, this rejects any key outside codes 48–57 other than
        ' backspace (8), and also rejects 0 while the box is empty. Typing "0" first is refused,
        ' but "10" is accepted.
        If (c < 48 Or c > 57 Or txtRowCount.Text = "" And c = 48) And Not c = 8 Then e.Handled = True
    End Sub
End Class
