' Manages report layout settings stored as comma-separated text in the comment of the first cell
' of the worksheet range named "范围". Load reads that comment into the form's fields, and ReshPTool
' writes the fields back and refreshes the labels and binding buttons. The "define" button opens a
' FormRPmst dialog, and the binding buttons open a FormRPSF field picker. Both dialogs hold a
' reference back to this form. Double-clicking a field in the picker raises ItemDClick, which
' marks worksheet cells with "RD" or "CD" plus the field name and writes the field's value into
' them.
Option Strict Off
Option Explicit On
Imports System.Data
Imports BraneRa.AToMod
Imports System.Windows.Forms

Public Class FormPTool '从 System.Windows.Forms.Form 继承
    '共用局部变量
    Friend mRs As DataTable  '由窗口调用者传来
    ''' <summary>
    ''' The caller must set this before the form loads, because Load and ReshPTool read the named
    ''' range from it.
    ''' </summary>
    Friend ExcelWS As Excel.Worksheet '由窗口调用者传来 工作表
    Friend ExRange As Excel.Range
    Private TempCmt As Excel.Comment
    Private tempSS() As String
    '定义当前对象信息
    Friend RPTypeInt, RPRSSMInt As Integer   'RPType格式0单一记录，1一对多  RPRSsm主表结构 0为本表，1为用视图
    Friend RPRSMainstr, RPRSSubstr, RPRSDerive, RPMIstr, RPSIstr As String
    Friend HeadCount As Short ' 表格头行数
    Friend gRPFirstCRE As String '格式模板说明串    
    Friend gPrintObjectType As Short '指定打印方式
    Friend gPrintPageLineCount As Short '打印格式 每页行数

    Private RPSmsFlag As Short  'RPSmsFlag 1为本表 0为视图
    Private frmRpMst As FormRPmst
    Delegate Sub WorkerCallback()

    Public Sub RptClose()
        ' When called from another thread, this re-enters itself through Invoke so that Close runs
        ' on the form's own thread.
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf RptClose)
            Me.Invoke(d)
        Else
            Me.UseWaitCursor = True
            Me.Close()
        End If
    End Sub

    Private Sub FormPTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ExRange = ExcelWS.Range("范围")
            If Not (ExRange Is Nothing) Then
                TempCmt = ExRange.Cells(1, 1).comment
                If Not (TempCmt Is Nothing) Then
                    tempSS = TempCmt.Text.Split(","c)
                    ' At least nine parts are required, and parts 9 and 10 are optional. For
                    ' "1,0,A,B,C,D,E,2,F" the split gives nine parts, so RPTypeInt=1 and
                    ' HeadCount=2, while gPrintObjectType and gPrintPageLineCount keep their
                    ' current values.
                    If tempSS.Length > 8 Then
                        RPTypeInt = CInt(tempSS(0).Trim)
                        RPRSSMInt = CInt(tempSS(1).Trim)
                        RPRSMainstr = tempSS(2).Trim
                        RPRSSubstr = tempSS(3).Trim
                        RPRSDerive = tempSS(4).Trim
                        RPMIstr = tempSS(5).Trim
                        RPSIstr = tempSS(6).Trim
                        HeadCount = CShort(CInt(tempSS(7).Trim()))
                        gRPFirstCRE = tempSS(8).Trim
                        If tempSS.Length > 9 Then gPrintObjectType = CShort(tempSS(9).Trim)
                        If tempSS.Length > 10 Then gPrintPageLineCount = CShort(CInt(tempSS(10).Trim()))
                    End If
                End If
            End If
        Catch ex As Exception
            ' A missing range or a non-numeric part ends up here, and ReshPTool still runs and
            ' fetches the range again.
            ExRange = Nothing
        End Try
        ReshPTool()
    End Sub

    Private Sub ReshPTool()
        Try
            ExRange = ExcelWS.Range("范围")
            ' A comment is created when absent so that the Text call has a target. The fields are
            ' joined in the same order that Load splits them.
            If ExRange.Cells(1, 1).Comment Is Nothing Then ExRange.Cells(1, 1).AddComment()
            ExRange.Cells(1, 1).Comment.Text(RPTypeInt & "," & RPRSSMInt & "," & RPRSMainstr & "," & _
                                             RPRSSubstr & "," & RPRSDerive & "," & RPMIstr & "," & RPSIstr & _
                                             "," & HeadCount & "," & gRPFirstCRE & "," & gPrintObjectType & _
                                             "," & gPrintPageLineCount)
        Catch ex As Exception
            ' A Nothing range disables both binding buttons below.
            ExRange = Nothing
        End Try

        ' RPRSSMInt=0 gives 1, and any other value gives 2.
        RPSmsFlag = IIf(RPRSSMInt = 0, 1, 2)
        Me.butGeDbd.Enabled = (RPRSMainstr <> "") And ExRange IsNot Nothing
        Me.butLeDbd.Enabled = IIf(RPTypeInt = 0, False, True) And (RPRSSubstr <> "")
        Me.Lab_2.Text = meGetCN(RPRSMainstr)
        Me.Lab_9.Text = meGetObjectN(CStr(gPrintObjectType))
        If RPTypeInt = 0 Then '单一记录
            Me.butLeDbd.Enabled = False
            Me.Lab_0.Text = "卡片"
            Me.Lab_3.Text = "-"
            Me.Lab_10.Text = "-"
            Me.Lab_7.Text = "-"
        Else
            Me.Lab_0.Text = "表格"
            Me.butLeDbd.Enabled = (RPRSSubstr <> "") And ExRange IsNot Nothing
            Me.Lab_3.Text = meGetCN(RPRSSubstr)
            Me.Lab_10.Text = CStr(gPrintPageLineCount)
            Me.Lab_7.Text = CStr(HeadCount)
        End If
    End Sub

    Private Sub butDinYi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDinYi.Click
        If frmRpMst Is Nothing Then
            frmRpMst = New FormRPmst
            '指定来调用方
            frmRpMst.frmPtool = Me
        End If
        ' The dialog is modal, so the refresh afterwards shows any settings it changed through
        ' frmPtool.
        frmRpMst.ShowDialog()
        ReshPTool()
    End Sub

    '帮助窗体
    Private WithEvents frmRPSF As FormRPSF

    ''' <summary>
    ''' Both binding buttons share this helper. The picker is created once and reused, and mRs is
    ''' handed over only at creation. Nothing is shown when PublicVar.AppPath is empty.
    ''' </summary>
    Private Sub butDbd(ByVal bindFlag As Boolean, ByVal capText As String, ByVal RPRstr As String)
        If PublicVar.AppPath <> "" Then
            If frmRPSF Is Nothing Then
                frmRPSF = New FormRPSF
                '指定来调用方
                frmRPSF.frmPtool = Me
                frmRPSF.mRs = Me.mRs
            End If
            frmRPSF.Text = capText
            frmRPSF.bindFlag = bindFlag
            frmRPSF.RefreshSFListview(RPRstr)
            frmRPSF.ShowDialog()
        End If
    End Sub

    Private Sub butGeDbd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butGeDbd.Click
        butDbd(False, "单元格数据绑定", RPRSMainstr)
    End Sub

    Private Sub butLeDbd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLeDbd.Click
        Me.butDbd(True, "表格列数据绑定(" & Me.Lab_3.Text & ")", RPRSSubstr)
    End Sub

    ''' <summary>
    ''' bindFlag is True for a table-column binding and False for a single-cell binding.
    ''' </summary>
    Private Sub frmRPSF_ItemDClick(ByVal bindFlag As Boolean, ByVal FieldName As String, ByVal FieldCName As String, ByVal FieldValue As Object) Handles frmRPSF.ItemDClick
        If bindFlag = True Then
            If HeadCount = 0 Then
                ' The first column binding fixes the header height from the active cell. For
                ' example, active row 5 in a range starting at row 3 gives HeadCount 3.
                HeadCount = ExcelWS.Application.ActiveCell.Row - ExRange.Row + 1
                ReshPTool()
            End If
            ' The "RD" marker and the sample value go in the first row below the header, in the
            ' active cell's column relative to the range.
            With ExRange.Cells(HeadCount + 1, ExRange.Application.ActiveCell.Column - ExRange.Column + 1)
                If .Comment Is Nothing Then .AddComment()
                .Comment.Text("RD" & FieldName)
                .value = FieldValue
            End With
            ' The last header row receives the column title, which is the caption or, when it is
            ' empty, the field name.
            With ExRange.Cells(HeadCount, ExRange.Application.ActiveCell.Column - ExRange.Column + 1)
                If FieldCName <> "" Then
                    .Value = FieldCName
                Else
                    .Value = FieldName
                End If
            End With
        Else
            ' In table format, once the header height is known, single-cell bindings are limited
            ' to header rows.
            If RPTypeInt = 1 Then
                If HeadCount <> 0 Then
                    If ExcelWS.Application.ActiveCell.Row - ExRange.Row + 1 > HeadCount Then
                        MsgBox("超出表格头的行数位置！", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                End If
            End If
            With ExcelWS.Application.ActiveCell
                ' Cell A1 can never receive a binding.
                If .Row = 1 And .Column = 1 Then
                    MessageBox.Show("包含A1在内的单元格不允许套用字段", "警告")
                    Exit Sub
                End If
                If .Comment Is Nothing Then .AddComment()
                .Comment.Text("CD" & FieldName)
                '在单元格中显示内容
                .Value = FieldValue
            End With
        End If
    End Sub

End Class
