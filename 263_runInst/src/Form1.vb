' Runs a five-step install wizard. nowInst holds the current step: 1 to 5, then 6 when finished.
' Each Next click runs that step's installer, logs the result and calls LabShow to advance. Skip
' only logs the step and advances. LabShow adds a prompt line for each step, and AddList later
' overwrites that line with the step's status. Form1_Load must call LabShow once so that nowInst
' is 1 before any button is used.
Imports VB = Microsoft.VisualBasic
Friend Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Current step number. GetStringV uses it directly, while the installer Select Case uses it
    ''' minus one, so step 1 runs case 0.
    ''' </summary>
    Dim nowInst As Short
    Dim isExecOk As Boolean
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim Index As Short = Command1.GetIndex(eventSender)
        Dim i As Short
        Dim sPath As String ' 待安装的程序
        Dim hWndSetup As Integer
        Dim isok As Integer

        ' Disables the buttons so that clicks processed by the DoEvents calls in the wait loops
        ' cannot start another step.
        Command1(0).Enabled = False
        Command1(1).Enabled = False
        Command1(2).Enabled = False
        ' The .NET step sets isExecOk only from whether its installer started.
        isExecOk = True
        Form_HH(Me.Handle.ToInt32)

        Select Case Index
            Case 0 ' 下一步
                '将安装的东东装入列表框
                AddList(CShort(nowInst) & "、正在安装" & GetStringV(nowInst) & "，请等候...")
                Refresh()

                ' Example: when nowInst is 1, case 0 runs. Case 5 is reached only when nowInst is
                ' 6, after LabShow has relabelled Next as 完成, so that click closes the form.
                Select Case nowInst - 1
                    Case 0
                        '安载 .net  开发环境
                        sPath = My.Application.Info.DirectoryPath & "\DotNetFx\dotnetfx20.exe"
                        ' 开始安装
                        isok = ShellExecute(0, Nothing, sPath, Nothing, "", SW_SHOWNORMAL)
                        ' ShellExecute returns a value above 32 on success. On failure, the search
                        ' loop stops after one pass and the wait loop is skipped, because
                        ' IsWindow(0) is zero.
                        isExecOk = isok > 32
                        '自动将 .net 安装向导显示在前端
                        Do
                            Sleep(100)
                            ' Polls, once the installer started, until a window with exactly this
                            ' title exists, so the title must match the installer's caption.
                            hWndSetup = FindWindow(vbNullString, "Microsoft .NET Framework 2.0 安装程序")
                            System.Windows.Forms.Application.DoEvents()
                        Loop While hWndSetup = 0 And isExecOk
                        ' 等待 .net 安装完成
                        Do
                            Sleep(100)
                            System.Windows.Forms.Application.DoEvents()
                        Loop While IsWindow(hWndSetup) <> 0
                    Case 1
                        sPath = My.Application.Info.DirectoryPath & "\SQL2005Express\SQLEXPR_ADV_CHS.EXE"
                        '等候安装程序加压完成
                        isExecOk = ExecCmd(sPath)
                    Case 2
                        sPath = My.Application.Info.DirectoryPath & "\mireMexData\mireMexDataInst.msi"
                        isExecOk = ExecCmd("msiexec.exe /i """ & sPath & """")
                    Case 3
                        sPath = My.Application.Info.DirectoryPath & "\mireMexWeb\3Hmisweb460.msi"
                        isExecOk = ExecCmd("msiexec.exe /i """ & sPath & """")
                    Case 4
                        sPath = My.Application.Info.DirectoryPath & "\3Hmis桌面工具\RalveVexNet.msi"
                        isExecOk = ExecCmd("msiexec.exe /i """ & sPath & """")

                    Case 5
                        ' 卸载向导
                        Me.Close()
                        Exit Sub
                End Select

                ' For step 2, a false result from ExecCmd is reported as waiting for completion
                ' instead of as a failure.
                If nowInst = 2 Then
                    AddList(CStr(nowInst) & "、" & GetStringV(nowInst) & IIf(isExecOk, "安装完成。", "等候完成！~"))
                Else
                    AddList(CStr(nowInst) & "、" & GetStringV(nowInst) & IIf(isExecOk, "安装完成。", "安装失败！~"))
                End If

                LabShow()

            Case 1 ' 跳过
                AddList(CShort(nowInst) & "、跳过 安装" & GetStringV(nowInst) & "！")
                LabShow()

            Case 2
                Me.Close()
                Exit Sub
        End Select

        Form_SH(Me.Handle.ToInt32)
        '最后全部执行完了，显示 OK 按纽
        Command1(0).Enabled = True
        Command1(2).Enabled = True
        ' Once step 6 is reached, Skip stays disabled, leaving only Finish and Close.
        If nowInst < 6 Then Command1(1).Enabled = True

    End Sub

    Private Sub AddList(ByRef txtItem As String)
        ' Replaces the last line instead of appending, so the list must contain at least one item.
        ' LabShow's prompt line provides it.
        List1.Items.RemoveAt((List1.Items.Count - 1))
        List1.Items.Add(txtItem)
        List1.SelectedIndex = List1.Items.Count - 1
    End Sub


    ''' <summary>
    ''' Maps step numbers 1 to 5 to display names. Any other value, including 6, returns an empty
    ''' string.
    ''' </summary>
    Private Function GetStringV(ByRef i As Object) As String
        Select Case i
            Case 1
                GetStringV = "微软DotNet20框架运行库"
            Case 2
                GetStringV = "SQL2005Express"
            Case 3
                GetStringV = "3Hmis数据库管理工具"
            Case 4
                GetStringV = "mireMexWeb服务器站点"
            Case 5
                GetStringV = "3Hmis桌面工具系列"
            Case Else
                GetStringV = ""
        End Select
    End Function
    Private Sub LabShow()
        nowInst = nowInst + 1
        ' At 6, no prompt line is added, so the last logged result stays selected.
        If nowInst = 6 Then
            Label1.Text = CStr(nowInst) & "、完成"
            Command1(0).Text = "完成"
        Else
            Label1.Text = CStr(nowInst) & "、" & GetStringV(nowInst)
            List1.Items.Add(CStr(nowInst) & "、按下一步安装" & GetStringV(nowInst))
            List1.SelectedIndex = List1.Items.Count - 1
        End If

    End Sub

    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Form_SH(Me.Handle.ToInt32)
        nowInst = 0
        LabShow()
    End Sub

End Class
