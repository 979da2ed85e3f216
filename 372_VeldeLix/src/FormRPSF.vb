''' <summary>
''' The field list of the print-template designer (written from its caller FormPTool): the fields of
''' the data table bound (the main record, CATALOG: mRs's columns with their values); a double click
''' on one hands it to the designer (ItemDClick), which puts it in the active cell.
''' </summary>
Public Class FormRPSF : Inherits Form
    Friend frmPtool As FormPTool
    Friend mRs As DataTable
    Friend bindFlag As Boolean
    Public Event ItemDClick(ByVal bindFlag As Boolean, ByVal FieldName As String, ByVal FieldCName As String, ByVal FieldValue As Object)
    Friend WithEvents ListField As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Me.ClientSize = New Size(320, 360)
        ListField.Columns.Add("字段", 120)
        ListField.Columns.Add("值", 180)
        Me.Controls.Add(ListField)
    End Sub

    Public Sub RefreshSFListview(ByVal TableName As String)
        ListField.Items.Clear()
        If TableName <> "CATALOG" OrElse mRs Is Nothing OrElse mRs.Rows.Count = 0 Then Exit Sub
        For Each col As DataColumn In mRs.Columns
            ListField.Items.Add(New ListViewItem(New String() {col.ColumnName, mRs.Rows(0)(col).ToString}))
        Next
    End Sub

    Private Sub ListField_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListField.DoubleClick
        If ListField.SelectedItems.Count = 0 Then Exit Sub
        Dim name As String = ListField.SelectedItems(0).Text
        RaiseEvent ItemDClick(bindFlag, name, "", mRs.Rows(0)(name))
    End Sub
End Class
