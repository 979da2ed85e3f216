' Lets the user pick a column list by combo index, reorder, add and remove its entries, and save
' it as XML in the user's Templates folder. Choosing an index runs loadcol_old, which fills Ds_all
' and the working table TableCon (shown in ListBox1). It then runs loadcol_all, which builds
' TableCon_all from a catalog table's columns (shown in ListBox2). Move, add and remove handlers
' edit TableCon and rebind ListBox1, and Savecol writes it back. Index 5 uses the catalog chosen
' by CatID and its own file, while other indexes share one multi-table file.
Imports System.IO
Public Class SetCol
    Public CatID As Int32
    Public Ds_all As DataSet
    ''' <summary>
    ''' Working copy of the selected column list; its row order is ListBox1's item order, and each
    ''' row holds ColumnsCName, ColumnsName and SortName.
    ''' </summary>
    Private TableCon As DataTable
    ''' <summary>
    ''' Candidate columns for ListBox2, rebuilt on each selection, so ListBox2 indexes map directly
    ''' to its rows.
    ''' </summary>
    Private TableCon_all As DataTable

    ''' <summary>
    ''' The trailing separator lets file names be appended directly.
    ''' </summary>
    Private path As String = Environment.GetFolderPath(Environment.SpecialFolder.Templates) & IO.Path.DirectorySeparatorChar

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' Save errors are reported and the dialog stays open.
            Savecol(Me.ComboBox1.SelectedIndex)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetCol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Order matters: loadcol_old replaces Ds_all and TableCon before loadcol_all refills the
        ' candidate list.
        loadcol_old(Me.ComboBox1.SelectedIndex)
        loadcol_all(Me.ComboBox1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Index 5 writes only TableCon to Catalog_&lt;CatID&gt;.xml. Other indexes replace table i and
    ''' rewrite the whole set to Catalog_all.xml. An empty TableCon, or none before a choice, saves nothing.
    ''' </summary>
    Public Sub Savecol(ByVal i As Int32)
        Dim j As Int32
        If TableCon IsNot Nothing AndAlso TableCon.Rows.Count > 0 Then
            Select Case i
                Case 5
                    TableCon.WriteXml(path & "Catalog_" & Me.CatID.ToString() & ".xml")
                Case Else

                    ' A same-order swap still rebuilds TableCon as a separate copy, so clearing
                    ' table i on the next line cannot empty the rows about to be imported when
                    ' TableCon is still Ds_all.Tables(i).
                    MoveList(0, 0)
                    Ds_all.Tables(i).Rows.Clear()
                    For j = 0 To TableCon.Rows.Count - 1
                        Ds_all.Tables(i).ImportRow(TableCon.Rows(j))
                    Next
                    Ds_all.Tables(i).AcceptChanges()
                    Ds_all.WriteXml(path & "Catalog_all.xml")


            End Select
        End If

    End Sub

    Public Sub loadcol_old(ByVal i As Int32)
        Ds_all = New DataSet()
        Dim KindIndex As Int32

        ' For index 5 the lookup order is the per-catalog file, then the shared Catalog_all.xml,
        ' then the embedded default resource.
        If i = 5 Then
            If File.Exists(path & "Catalog_" & Me.CatID.ToString() & ".xml") Then
                Ds_all.ReadXml(path & "Catalog_" & Me.CatID.ToString() & ".xml")
                TableCon = Ds_all.Tables(0)
            ElseIf File.Exists(path & "Catalog_all.xml") Then
                Ds_all.ReadXml(path & "Catalog_all.xml")
                If Me.CatID <> 0 Then
                    ' KindIndex stays 0 when CatID is 0, so table 0 is used.
                    KindIndex = CInt(ZaltaTro.GetCatalogCol(Me.CatID, "Kind"))
                End If
                TableCon = Ds_all.Tables(KindIndex)
            Else
                ' GetData only serves to locate the assembly that carries the embedded Columns.xml
                ' resource.
                Dim streamList As System.Type = GetType(GetData)
                Ds_all.ReadXml(streamList.Assembly.GetManifestResourceStream("FileListData.Columns.xml"))
                If Me.CatID <> 0 Then
                    KindIndex = CInt(ZaltaTro.GetCatalogCol(Me.CatID, "Kind"))
                End If
                TableCon = Ds_all.Tables(KindIndex)
            End If
        Else
            If File.Exists(path & "Catalog_all.xml") Then
                Ds_all.ReadXml(path & "Catalog_all.xml")
                TableCon = Ds_all.Tables(i)
            Else
                Dim streamList As System.Type = GetType(GetData)
                Ds_all.ReadXml(streamList.Assembly.GetManifestResourceStream("FileListData.Columns.xml"))
                TableCon = Ds_all.Tables(i)
            End If
        End If
        BindList1()

    End Sub

    Public Sub loadcol_all(ByVal i As Int32)
        Dim dt As DataTable
        If i = 5 Then
            ' Index 5 takes its columns from the CatID catalog; every other index uses catalog 1.
            dt = CType(ZaltaTro.GetCatalog(Me.CatID), DataTable)
        Else
            dt = CType(ZaltaTro.GetCatalog(1), DataTable)
        End If

        ListBox2.Items.Clear()
        TableCon_all = New DataTable
        TableCon_all.Columns.Add("ColumnsCName", GetType(String))
        TableCon_all.Columns.Add("ColumnsName", GetType(String))
        TableCon_all.Columns.Add("SortName", GetType(String))

        Dim col As DataColumn
        ' Only the column names of dt are read, not its rows.
        For Each col In dt.Columns
            AddRow(TableCon_all, col.ColumnName)
        Next

        Dim dr As DataRow
        For Each dr In TableCon_all.Rows
            Me.ListBox2.Items.Add(dr("ColumnsCName"))
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListBox1.SelectedIndex > 1 Then
            ' Swaps the selection with the row above; selecting 3 swaps rows 2 and 3 and moves the
            ' selection to 2. Rows 0 and 1 cannot move up.
            Dim upIndex As Int32 = CType(IIf(ListBox1.SelectedIndex = 0, 0, ListBox1.SelectedIndex - 1), Int32)
            Dim doIndex As Int32 = ListBox1.SelectedIndex
            MoveList(upIndex, doIndex)
            BindList1()
            ListBox1.SelectedIndex = upIndex
        End If
    End Sub

    Public Sub AddRow(ByVal Dt As DataTable, ByVal ColumnName As String)
        ' Subject columns are never offered.
        If ColumnName.ToLower = "subject" Then Exit Sub

        ' A filedate column is stored with ColumnsName HtmlDate, while SortName keeps the original
        ' name for duplicate checks.
        Dt.Rows.Add(GetCName(ColumnName), IIf(ColumnName.ToLower = "filedate", "HtmlDate", ColumnName), ColumnName)
    End Sub

    Public Function GetCName(ByVal ColumnName As String) As Object
        If Me.ComboBox1.SelectedIndex <> 5 Then
        End If
        ' Returns the column name plus a fixed bracketed label, whatever the combo selection.
        Return ColumnName & "[中文名称]"
    End Function

    Public Sub BindList1()
        ListBox1.Items.Clear()
        Dim dr As DataRow
        For Each dr In TableCon.Rows
            ListBox1.Items.Add(dr("ColumnsCName"))
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds TableCon row by row, putting row doIndex at upIndex and row upIndex at doIndex.
    ''' With 2 and 3 the order 0,1,2,3,4 becomes 0,1,3,2,4, and equal indexes leave the order
    ''' unchanged.
    ''' </summary>
    Public Sub MoveList(ByVal upIndex As Int32, ByVal doIndex As Int32)
        Dim j As Int32
        Dim NewdtCon As DataTable
        NewdtCon = TableCon.Clone()
        For j = 0 To TableCon.Rows.Count - 1
            If j = upIndex Then
                NewdtCon.ImportRow(TableCon.Rows(doIndex))
            ElseIf j = doIndex Then
                NewdtCon.ImportRow(TableCon.Rows(upIndex))
            Else
                NewdtCon.ImportRow(TableCon.Rows(j))
            End If
        Next
        TableCon = NewdtCon

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ListBox1.SelectedIndex <> -1 Then
            ' At the last row upIndex equals the selection, so the order stays the same.
            Dim upIndex As Int32 = CType(IIf(ListBox1.SelectedIndex = ListBox1.Items.Count - 1, ListBox1.Items.Count - 1, ListBox1.SelectedIndex + 1), Int32)
            Dim doIndex As Int32 = ListBox1.SelectedIndex
            MoveList(upIndex, doIndex)
            BindList1()
            ListBox1.SelectedIndex = upIndex
        End If
    End Sub

    ''' <summary>
    ''' Saves without closing the dialog; errors are only shown.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Savecol(Me.ComboBox1.SelectedIndex)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        ' Row 0 cannot be removed by double-clicking.
        If ListBox1.SelectedIndex > 0 Then
            TableCon.Rows.RemoveAt(ListBox1.SelectedIndex)
            BindList1()
        End If
    End Sub

    Private Sub ListBox2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.DoubleClick
        Dim tmp() As DataRow
        If ListBox2.SelectedIndex <> -1 Then
            ' A column is added only if no row in TableCon already has the same SortName, so the
            ' list never gets duplicates.
            tmp = TableCon.Select("SortName='" & TableCon_all.Rows(ListBox2.SelectedIndex).Item("SortName") & "'")
            If tmp.Length = 0 Then
                TableCon.ImportRow(TableCon_all.Rows(ListBox2.SelectedIndex))
            End If
            BindList1()
        End If
    End Sub

End Class
