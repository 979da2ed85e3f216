Imports BraneRa
Imports System.Data.SqlClient
Public Class AllSearch
    ''' <summary>
    ''' Category id passed to the path lookup in SetPath. It must be set before the form loads,
    ''' because Load reads it.
    ''' </summary>
    Public CatID As Integer = 0
    ''' <summary>
    ''' Holds the search result. It is set only when OK is pressed and keeps its previous value if
    ''' neither tab branch runs.
    ''' </summary>
    Public DataTag As DataTable
    Public MyOwner As GetData
    ''' <summary>
    ''' Picks the search mode from the selected tab. Index 0 runs the simple keyword search and
    ''' index 1 runs the composite-condition search. The dialog closes with OK only when the result
    ''' is non-null and has at least one row; otherwise a message is shown and the form stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Select Case TypeTC.SelectedIndex()
            Case 0
                DataTag = AllFind()
            Case 1
                DataTag = AllFind_Portfolio()
        End Select
        If DataTag Is Nothing Then
            MessageBox.Show("检索出错,程序无法处理你的输入条件", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If DataTag.Rows.Count = 0 Then
            MessageBox.Show("检索不到任何条目,请确认检索条件是否正确", "结果为空", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Function AllFind() As DataTable
        Dim t_search As New Search
        ' The checkbox states go straight through as flags. The date range is converted to
        ' short-date strings in the current culture before being handed to SuperSearch.
        Return t_search.SuperSearch(Me.AllFindText.Text, Me.AllFindonlyArchive.Checked, Me.AllFindonlyNOArchive.Checked, _
                                     Me.ALLFindAnxAtr.Checked, Me.AllFindcategory.Checked, Me.AllFindentry.Checked, Me.AllFindFullText.Checked, _
                                     Me.AllFindFrom.Value.ToShortDateString, Me.AllFindTo.Value.ToShortDateString, "")
    End Function


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' SetCol must run before any ComboBox3 or ComboBox2 change handler or AddSy, because those
    ''' look up labels in the arrays it fills.
    ''' </summary>
    Private Sub AllSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPath()
        SetCheckBox()
        SetDateBox()
        SetCol()
        SetCom()
    End Sub

    Private Sub SetPath()
        Dim tstrPath As String
        Dim tobjGetPath As New ClassTo_G.Cls_GetPath
        tobjGetPath.CID = Me.CatID
        ' A category path longer than 25 characters is cut to its first 25 characters plus "...".
        ' A 30-character path therefore shows 28 characters.
        tstrPath = tobjGetPath.GetPath(Value.Conn_SvName, Value.Conn_DbName, Nothing)
        Me.Path.Text = tstrPath
        If Me.Path.Text.Length > 25 Then
            Me.Path.Text = tstrPath.Substring(0, 25) + "..."
        End If
    End Sub

    Private Sub SetCheckBox()
        Me.ALLFindAnxAtr.Checked = True
        Me.AllFindentry.Checked = True
        Me.CatFindAnxAtr.Checked = True
        Me.CatFindentry.Checked = True
    End Sub

    Private Sub SetDateBox()
        ' Both tabs start with a two-year window ending now.
        AllFindFrom.Value = Now().AddYears(-2)
        Me.AllFindTo.Value = Now()
        Me.CatFindFrom.Value = Now().AddYears(-2)
        Me.CatFindTo.Value = Now()
    End Sub
    ''' <summary>
    ''' Jagged lookup tables. Row 0 holds the labels shown in the combo boxes and row 1 holds the
    ''' matching column names or SQL tokens at the same position. Code finds a label with
    ''' Array.IndexOf on row 0 and reads row 1 at that index. Only rows 0 and 1 are filled.
    ''' </summary>
    Public ColInt(2)() As String
    Public ColString(2)() As String
    Public ColDate(2)() As String
    Public ColStrInt(2)() As String
    Public Conditions(2)() As String
    Public Symbol(2)() As String
    Public Sub SetCol()
        ColInt(0) = New String() {"顺序号", "密级Id", "保管期限Id", "全宗号Id", "存放地点Id", "标识号"}
        ColInt(1) = New String() {"FileNo", "MjID", "BGQX", "QZH", "GeogID", "Category_NO"}
        ColString(0) = New String() {"主题", "责任者", "主题词", "分类号", "缓急程度", "备注"}
        ColString(1) = New String() {"Subject", "Author", "ZTC", "FLH", "Emergency", "Description"}
        ColDate(0) = New String() {"文件日期"}
        ColDate(1) = New String() {"FileDate"}
        ColStrInt(0) = New String() {"编号", "档号", "归档编号"}
        ColStrInt(1) = New String() {"Tag", "ArchiveNo", "GDBH"}
        Conditions(0) = New String() {"与", "或", "与非"}
        Conditions(1) = New String() {"and", "or", "and not"}
        Symbol(0) = New String() {"大于", "小于", "间于", "包含", "等于"}
        ' The label 间于 maps to an empty operator because ranges are written out explicitly as a >=
        ' and <= pair in AddSy.
        Symbol(1) = New String() {">=", "<=", "", "like", "="}
    End Sub
    ''' <summary>
    ''' These input controls are created once and reused. ChCol and ChSy move them in and out of
    ''' FlowLayoutPanel1, so their text survives switching columns.
    ''' </summary>
    Dim DateTimePicker1, DateTimePicker2 As New DateTimePicker
    Dim TextBoxmin, TextBoxmax As New TextBox
    Dim MaskedTextBoxMix, MaskedTextBoxMax As New System.Windows.Forms.MaskedTextBox
    Public Sub SetCom()
        TextBoxmin.ImeMode = Windows.Forms.ImeMode.On
        TextBoxmax.ImeMode = Windows.Forms.ImeMode.On
        TextBoxmin.Height = 20
        TextBoxmax.Height = 20
        TextBoxmin.Width = 255
        MaskedTextBoxMax.Height = 20
        MaskedTextBoxMix.Height = 20
        MaskedTextBoxMix.Width = 255
        MaskedTextBoxMix.Width = 110
        MaskedTextBoxMix.PromptChar = " "c
        MaskedTextBoxMax.PromptChar = " "c
        ' Mask 9999999 accepts up to seven optional digits. The integer-column value can therefore
        ' be placed into the condition without quoting.
        MaskedTextBoxMix.Mask = "9999999"
        MaskedTextBoxMax.Mask = "9999999"
    End Sub
    Public Sub ChCol()
        ' Chooses the value editor and the allowed operators by the group the chosen column label
        ' belongs to. Integer columns get a masked box, date columns get two pickers, code-like
        ' string columns get a text box with range and contains, and any other label gets a text
        ' box with contains only. Setting SelectedIndex to 0 after clearing the items raises
        ' ComboBox2's change event, so ChSy runs and adjusts the layout.
        If Array.IndexOf(ColInt(0), ComboBox3.Text) <> -1 Then
            FlowLayoutPanel1.Controls.Clear()
            FlowLayoutPanel1.Controls.Add(MaskedTextBoxMix)
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("等于")
            ComboBox2.Items.Add("大于")
            ComboBox2.Items.Add("小于")
            ComboBox2.Items.Add("间于")
            ComboBox2.SelectedIndex = 0
        ElseIf Array.IndexOf(ColDate(0), ComboBox3.Text) <> -1 Then
            DateTimePicker1.Value = Now.AddYears(-2)
            DateTimePicker2.Value = Now
            DateTimePicker1.Width = 110
            DateTimePicker2.Width = 110
            Dim label8 As New Label
            label8.Text = "至"
            label8.Width = 22
            label8.TextAlign = ContentAlignment.BottomCenter
            FlowLayoutPanel1.Controls.Clear()
            FlowLayoutPanel1.Controls.Add(DateTimePicker1)
            FlowLayoutPanel1.Controls.Add(label8)
            FlowLayoutPanel1.Controls.Add(DateTimePicker2)
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("间于")
            ComboBox2.SelectedIndex = 0
        ElseIf Array.IndexOf(ColStrInt(0), ComboBox3.Text) <> -1 Then
            FlowLayoutPanel1.Controls.Clear()
            FlowLayoutPanel1.Controls.Add(TextBoxmin)
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("等于")
            ComboBox2.Items.Add("大于")
            ComboBox2.Items.Add("小于")
            ComboBox2.Items.Add("间于")
            ComboBox2.Items.Add("包含")
            ComboBox2.SelectedIndex = 0
        Else
            FlowLayoutPanel1.Controls.Clear()
            FlowLayoutPanel1.Controls.Add(TextBoxmin)
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("包含")
            ComboBox2.SelectedIndex = 0
        End If
    End Sub
    Public Sub ChSy()
        ' Rebuilds the editor when the operator changes. A range operator shows a narrow min box,
        ' a 至 label and a max box; any other operator shows one wide box. Date columns keep the
        ' two-picker layout ChCol already set.
        If Array.IndexOf(ColInt(0), ComboBox3.Text) <> -1 Then
            If ComboBox2.Text = "间于" Then
                FlowLayoutPanel1.Controls.Clear()
                Dim label8 As New Label
                label8.Text = "至"
                label8.Width = 22
                label8.TextAlign = ContentAlignment.BottomCenter
                MaskedTextBoxMix.Width = 110
                FlowLayoutPanel1.Controls.Add(MaskedTextBoxMix)
                FlowLayoutPanel1.Controls.Add(label8)
                FlowLayoutPanel1.Controls.Add(MaskedTextBoxMax)
            Else
                FlowLayoutPanel1.Controls.Clear()
                MaskedTextBoxMix.Width = 255
                FlowLayoutPanel1.Controls.Add(MaskedTextBoxMix)
            End If
        ElseIf Array.IndexOf(ColDate(0), ComboBox3.Text) <> -1 Then
        ElseIf Array.IndexOf(ColStrInt(0), ComboBox3.Text) <> -1 Then
            If ComboBox2.Text = "间于" Then
                FlowLayoutPanel1.Controls.Clear()
                Dim label8 As New Label
                label8.Text = "至"
                label8.Width = 22
                label8.TextAlign = ContentAlignment.BottomCenter
                TextBoxmin.Width = 110
                FlowLayoutPanel1.Controls.Add(TextBoxmin)
                FlowLayoutPanel1.Controls.Add(label8)
                FlowLayoutPanel1.Controls.Add(TextBoxmax)
            Else
                FlowLayoutPanel1.Controls.Clear()
                TextBoxmin.Width = 255
                FlowLayoutPanel1.Controls.Add(TextBoxmin)
            End If
        End If
    End Sub
    ''' <summary>
    ''' SQL fragments kept index-for-index parallel with the readable entries in ListBox1. DelSy
    ''' relies on this alignment to remove the matching pair.
    ''' </summary>
    Dim SqlConditions As New System.Collections.ArrayList
    Public Sub AddSy()
        ' From the second condition on, a connector (与, 或 or 与非) must be chosen to join it to the
        ' previous ones.
        If ListBox1.Items.Count() <> 0 AndAlso ComboBox1.Text = "" Then
            MessageBox.Show("你必须选择运算规则", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If ComboBox3.Text = "" Or ComboBox2.Text = "" Then
            Exit Sub
        End If
        Dim tstr As String
        ' Readable text for ListBox1, built alongside the SQL fragment.
        tstr = ComboBox1.Text + "  (" + ComboBox3.Text + ")  " + ComboBox2.Text + "  ("
        ' Each fragment starts with its connector and an opening parenthesis. A blank connector,
        ' allowed only for the first entry, gives just " (".
        If Array.IndexOf(Conditions(0), ComboBox1.Text) <> -1 Then
            SqlConditions.Add(Conditions(1)(Array.IndexOf(Conditions(0), ComboBox1.Text)) + " (")
        Else
            SqlConditions.Add(" (")
        End If
        If Array.IndexOf(ColInt(0), ComboBox3.Text) <> -1 Then
            If ComboBox2.Text = "间于" Then
                If MaskedTextBoxMix.Text.Trim = "" Or MaskedTextBoxMax.Text.Trim = "" Then
                    ' On missing input the fragment just added is removed, so SqlConditions stays
                    ' aligned with ListBox1.
                    SqlConditions.RemoveAt(SqlConditions.Count() - 1)
                    Exit Sub
                End If
                tstr = tstr + MaskedTextBoxMix.Text.Trim + "至" + MaskedTextBoxMax.Text.Trim
                SqlConditions(SqlConditions.Count() - 1) += ColInt(1)(Array.IndexOf(ColInt(0), ComboBox3.Text)) + " >="
                SqlConditions(SqlConditions.Count() - 1) += MaskedTextBoxMix.Text.Trim + " and "
                SqlConditions(SqlConditions.Count() - 1) += ColInt(1)(Array.IndexOf(ColInt(0), ComboBox3.Text)) + " <="
                SqlConditions(SqlConditions.Count() - 1) += MaskedTextBoxMax.Text.Trim + ")"
            Else
                If MaskedTextBoxMix.Text.Trim = "" Then
                    SqlConditions.RemoveAt(SqlConditions.Count() - 1)
                    Exit Sub
                End If
                tstr = tstr + MaskedTextBoxMix.Text.Trim
                ' Example: label 顺序号 with operator 大于 and input 5 maps to FileNo and >=, giving
                ' "and (FileNo >=5)" when the connector is 与.
                SqlConditions(SqlConditions.Count() - 1) += ColInt(1)(Array.IndexOf(ColInt(0), ComboBox3.Text)) + " " + Symbol(1)(Array.IndexOf(Symbol(0), ComboBox2.Text)) + MaskedTextBoxMix.Text.Trim + ")"
            End If
        ElseIf Array.IndexOf(ColDate(0), ComboBox3.Text) <> -1 Then
            ' The list entry shows long dates, while the SQL compares against short-date strings
            ' wrapped in Convert(DateTime, ...).
            tstr = tstr + DateTimePicker1.Value.ToLongDateString + "至" + DateTimePicker2.Value.ToLongDateString
            SqlConditions(SqlConditions.Count() - 1) += ColDate(1)(Array.IndexOf(ColDate(0), ComboBox3.Text)) + " >=Convert(DateTime,"
            SqlConditions(SqlConditions.Count() - 1) += "'" + DateTimePicker1.Value.ToShortDateString + "') and "
            SqlConditions(SqlConditions.Count() - 1) += ColDate(1)(Array.IndexOf(ColDate(0), ComboBox3.Text)) + " <=Convert(DateTime,"
            SqlConditions(SqlConditions.Count() - 1) += "'" + DateTimePicker2.Value.ToShortDateString + "'))"
        ElseIf Array.IndexOf(ColStrInt(0), ComboBox3.Text) <> -1 Then
            If ComboBox2.Text = "间于" Then
                If TextBoxmin.Text.Trim = "" Or TextBoxmax.Text.Trim = "" Then
                    SqlConditions.RemoveAt(SqlConditions.Count() - 1)
                    Exit Sub
                End If
                tstr = tstr + TextBoxmin.Text.Trim + "至" + TextBoxmax.Text.Trim
                SqlConditions(SqlConditions.Count() - 1) += ColStrInt(1)(Array.IndexOf(ColStrInt(0), ComboBox3.Text)) + " >="
                ' Single quotes in the typed text are doubled before it is placed inside a quoted
                ' SQL literal.
                SqlConditions(SqlConditions.Count() - 1) += "'" + TextBoxmin.Text.Trim.Replace("'", "''") + "' and "
                SqlConditions(SqlConditions.Count() - 1) += ColStrInt(1)(Array.IndexOf(ColStrInt(0), ComboBox3.Text)) + " <="
                SqlConditions(SqlConditions.Count() - 1) += "'" + TextBoxmax.Text.Trim.Replace("'", "''") + "')"
            Else
                If TextBoxmin.Text.Trim = "" Then
                    SqlConditions.RemoveAt(SqlConditions.Count() - 1)
                    Exit Sub
                End If
                tstr = tstr + TextBoxmin.Text.Trim
                If ComboBox2.Text = "包含" Then
                    ' For 包含 the Symbol table yields like, and the value is wrapped in %
                    ' wildcards.
                    SqlConditions(SqlConditions.Count() - 1) += ColStrInt(1)(Array.IndexOf(ColStrInt(0), ComboBox3.Text)) + " " + Symbol(1)(Array.IndexOf(Symbol(0), ComboBox2.Text)) + " '%" + TextBoxmin.Text.Trim.Replace("'", "''") + "%')"
                Else
                    SqlConditions(SqlConditions.Count() - 1) += ColStrInt(1)(Array.IndexOf(ColStrInt(0), ComboBox3.Text)) + " " + Symbol(1)(Array.IndexOf(Symbol(0), ComboBox2.Text)) + " '" + TextBoxmin.Text.Trim.Replace("'", "''") + "')"
                End If
            End If
        Else
            If TextBoxmin.Text.Trim = "" Then
                SqlConditions.RemoveAt(SqlConditions.Count() - 1)
                Exit Sub
            End If
            tstr = tstr + TextBoxmin.Text.Trim
            ' Free-text columns only offer 包含, so this always builds a like '%value%' test on the
            ' mapped column.
            SqlConditions(SqlConditions.Count() - 1) += ColString(1)(Array.IndexOf(ColString(0), ComboBox3.Text)) + " " + Symbol(1)(Array.IndexOf(Symbol(0), ComboBox2.Text)) + " '%" + TextBoxmin.Text.Trim.Replace("'", "''") + "%')"
        End If
        tstr = tstr + ")"
        ListBox1.Items.Add(tstr)
    End Sub
    Public Sub DelSy()
        If ListBox1.SelectedIndex <> -1 Then
            ' The SQL fragment is removed first, while SelectedIndex still points at the selected
            ' entry. Removing the list item afterwards changes the selection.
            SqlConditions.RemoveAt(ListBox1.SelectedIndex)
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub

    Private Function AllFind_Portfolio() As DataTable
        Dim t_search As New Search
        Dim tstr As String = String.Empty
        Dim SearchKey As String = String.Empty
        ' Joins all fragments in order. With no fragments the text has no parenthesis, so Nothing
        ' is returned and the caller shows the error message.
        For Each xstr As String In SqlConditions
            tstr = tstr + xstr
        Next
        If tstr.IndexOf("(") = -1 Then
            Return Nothing
        End If
        ' Cuts everything before the first parenthesis so the combined expression does not begin
        ' with a connector. For example, " (Subject like '%a%')or (FileNo =5)" loses only its
        ' leading space.
        tstr = tstr.Substring(tstr.IndexOf("("))
        If AnxAtr.Checked Then
            ' The keyword and the condition expression are packed into one string. When AnxAtr is
            ' checked the condition comes first after ### and the keyword follows as a Value like
            ' test after ,#$#; otherwise the wildcard keyword comes first and the condition
            ' follows ###.
            SearchKey = "###" + tstr + ",#$# Value like '%" + SearchKeyText.Text.Replace("'", "''") + "%'"
        Else
            SearchKey = "%" + SearchKeyText.Text + "%" + "###" + tstr
        End If
        ' A fixed very wide date range is passed so that the composite conditions alone narrow the
        ' result.
        Return t_search.SuperSearch(SearchKey, False, False, Me.AnxAtr.Checked, True, True, Me.FullText.Checked, "1753-1-1", "9998-12-31", "")
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AddSy()
    End Sub


    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ChCol()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ChSy()
    End Sub

    ''' <summary>
    ''' Double-clicking a condition removes it together with its SQL fragment.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        DelSy()
    End Sub
End Class
