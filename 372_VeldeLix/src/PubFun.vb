' Shared helpers for the forms: building a category tree that loads on expand, scrolling it,
' finding windows by title and ending processes, reading query-string values, and uploading a
' stream in blocks. The tree code adds a root node bound to the server, database and user in
' PublicVar and lets RefreshTreeNode fill its children, again whenever a node expands. Uploads
' start in rsToBin, which cuts the stream into blocks and passes each to upDataFile, either over a
' WorkerItem's SqlConnection or through the ClsTo_Zot service. The Short each call returns decides
' whether the next block is sent.
Imports System.Data.SqlClient
Imports BraneRa.AToMod
Imports BraneRa
Imports Microsoft.Win32
Imports System.IO
Public Module PubFun
    Function TreeStar(ByVal TreView As Windows.Forms.TreeView, Optional ByVal pRow As DataRow = Nothing) As Boolean
        TreView.Nodes.Clear()
        ' The handler is attached on every call, so each later expand refreshes through
        ' TreView_BeforeExpand.
        AddHandler TreView.BeforeExpand, AddressOf PubFun.TreView_BeforeExpand
        PublicVar.frmWait.PText = "读取树列表信息..请等候!"
        PublicVar.frmWait.Value = 6
        Application.DoEvents()
        TreView.ImageList = PublicVar.ImgL16
        TreView.HideSelection = False
        TreView.ShowRootLines = False
        Dim sRows() As DataRow
        Dim Nstr As String
        Dim cNode As Cls_TaNode
        Dim clsGs As ClassTo_G.Cls_GetQuatatix_sys
        Dim Lt As System.Data.DataTable
        ' With no row, the root label comes from the system info table: the InfoValue of the row
        ' whose InfoName is gAllNet, or the fixed default when that is empty or missing.
        If pRow Is Nothing Then
            clsGs = New ClassTo_G.Cls_GetQuatatix_sys
            Lt = clsGs.GetQuatatix_sys(PublicVar.curSV, PublicVar.curDB)
            If Lt IsNot Nothing Then
                sRows = Lt.Select("InfoName='gAllNet'")
                If sRows.Length > 0 Then Nstr = sRows(0)("InfoValue")
            End If
            Nstr = IIf(Nstr = "", "整个网络", Nstr)
            cNode = New Cls_TaNode(Nstr, 0, "#AllNet")
            cNode.SV = PublicVar.curSV
            cNode.DB = PublicVar.curDB
            cNode.UID = UInf.UsrID()
            TreView.Nodes.Add(cNode)
            PublicVar.frmWait.Value = 8
            Application.DoEvents()
            ' The root path runs RefreshTreeNode three times in all (twice here and once below);
            ' the row path runs it once.
            cNode = RefreshTreeNode(cNode)
            PublicVar.frmWait.Value = 10
            Application.DoEvents()
            cNode = RefreshTreeNode(cNode)
            PublicVar.frmWait.Value = 12
            Application.DoEvents()
            If Not cNode Is Nothing Then cNode.Mode = 1
        Else
            ' A supplied row gives the root its label (Subject), its key (Suffix) and its CID
            ' (ID).
            cNode = New Cls_TaNode(pRow!Subject, 0, pRow!Suffix)
            cNode.CID = pRow!ID
            cNode.SV = PublicVar.curSV
            cNode.DB = PublicVar.curDB
            cNode.UID = UInf.UsrID()
            TreView.Nodes.Add(cNode)
        End If
        cNode = RefreshTreeNode(cNode)
        PublicVar.frmWait.Value = 14
        Application.DoEvents()
        TreView.SelectedNode = cNode
        TreView.Focus()
        PublicVar.frmWait.Value = 16
        Application.DoEvents()
    End Function
    Private Sub TreView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' Children are loaded only when the node has none yet or its first child carries the
        ' marker text.
        If e.Node.FirstNode Is Nothing Then
            RefreshTreeNode(e.Node)
        ElseIf e.Node.FirstNode.Text = "superwuyongxian" Then
            RefreshTreeNode(e.Node)
        End If
    End Sub
    ''' <summary>
    ''' Redraw is suspended while one message with arguments 6,1 is sent, followed by Level*2+1
    ''' messages with 1,1; a level-2 node gets five of those.
    ''' </summary>
    Sub reshTreScrll(ByRef TreView As Windows.Forms.TreeView)
        Dim jx As Short
        If TreView.SelectedNode IsNot Nothing Then
            TreView.BeginUpdate()
            SendMessage(TreView.Handle.ToInt32, &H114, 6, 1)
            For jx = 0 To TreView.SelectedNode.Level * 2
                SendMessage(TreView.Handle.ToInt32, &H114, 1, 1)
            Next
            TreView.EndUpdate()
        End If
    End Sub
    Public Sub DelFile(ByVal iFileInfo As IO.FileInfo)
        '删除文件  
        If iFileInfo.Exists = True Then
            ' Attributes are reset to Normal first, because FileInfo.Delete throws on a read-only
            ' file.
            iFileInfo.Attributes = IO.FileAttributes.Normal
            iFileInfo.Delete()
        End If

    End Sub
    ''' <summary>
    ''' Walks the sibling windows under mhwnd and recurses into each one's children, comparing
    ''' lowercased titles with the Like pattern in Fname. A match whose handle is already in
    ''' itemProcS only sets Fal and the search goes on; any other match stops the walk, returns its
    ''' handle and writes the trimmed title back into Fname.
    ''' </summary>
    Private Function WindowFindx(ByVal mhwnd As Integer, ByRef Fname As String, ByRef Fal As Boolean) As Integer
        Dim moveWin As Integer, minNo As Integer, wText As String
        WindowFindx = 0
        minNo = 0
        Do
            moveWin = FindWindowEx(mhwnd, minNo, Nothing, Nothing)
            If moveWin > 0 Then
                wText = Space(128)
                minNo = GetWindowText(moveWin, wText, 128)
                If minNo > 0 Then
                    wText = Left(wText, minNo).ToLower
                    If wText Like Fname Then
                        If UserClass.itemProcS.ContainsKey(moveWin) Then
                            Fal = True
                        Else
                            WindowFindx = moveWin
                            Fname = Trim(wText)
                        End If
                    End If
                End If
                If WindowFindx = 0 Then WindowFindx = WindowFindx(moveWin, Fname, Fal)
                minNo = moveWin
            End If
        Loop Until moveWin <= 0 Or WindowFindx > 0
    End Function
    ''' <summary>
    ''' Returns False and replaces mHwnd with the found handle on success. Otherwise FText reverts
    ''' to FName and the result is True only when every match was already registered in itemProcS.
    ''' </summary>
    Function FindHwnd(ByRef mHwnd As Integer, ByVal FName As String, Optional ByRef FText As String = "") As Boolean
        Dim Fhwnd As Integer
        FText = "*" & FName.ToLower & "*"
        Fhwnd = WindowFindx(mHwnd, FText, FindHwnd)
        If Fhwnd > 0 Then
            FindHwnd = False
            mHwnd = Fhwnd
        Else
            FText = FName
        End If
    End Function
    Public Sub ReshToPo()
        Dim nRegkey As RegistryKey
        If PublicVar.frmToPo Is Nothing Then
            PublicVar.frmToPo = New FormToPo()
            PublicVar.frmToPo.Show()
            PublicVar.frmToPo.Hide()
            PublicVar.frmToPo.Top = 0
            nRegkey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
            If Not nRegkey Is Nothing Then
                PublicVar.AppPath = nRegkey.GetValue("", "").ToString.Trim
                nRegkey.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both arguments are lowercased, so the value comes back lowercase. Example: name "id", url
    ''' "a.aspx?uid=3&amp;id=7". The first hit at 8 follows "u" and is skipped; the next at 13
    ''' follows "&amp;", c1 = 2+13+1 = 16, and the result is "7".
    ''' </summary>
    Function GetUrlVal(ByVal name As String, ByVal url As String) As String
        Dim c1 As Short, i As Short, p As Integer
        name = name.ToLower
        url = url.ToLower
        p = url.IndexOf(name & "=")
        ' A hit at position 0 is accepted, which covers a string that starts with name=.
        While p > 0 AndAlso url.Chars(p - 1) <> "&"c AndAlso url.Chars(p - 1) <> "?"c
            p = url.IndexOf(name & "=", p + 1)
        End While
        If p < 0 Then Return ""
        c1 = name.Length + p + 1
        i = c1
        While i < url.Length AndAlso url.Chars(i) <> "&"c
            i += 1
        End While
        GetUrlVal = url.Substring(c1, i - c1).Trim
    End Function
    ''' <summary>
    ''' For each process, its main window's children are searched for a title containing
    ''' "tempprint". The process is killed when such a window is found (the handle changed) or when
    ''' it has no main window. Any exception silently ends the loop.
    ''' </summary>
    Public Sub KillExcel()
        Dim excelArr() As Process
        Dim Cc As Short, exHwnd As Integer, exText As String, hwnd As Integer
        Try
            excelArr = Process.GetProcessesByName("Excel")
            For Cc = 0 To excelArr.Length - 1
                excelArr(Cc).WaitForInputIdle()
                exHwnd = excelArr(Cc).MainWindowHandle.ToInt32
                hwnd = exHwnd
                FindHwnd(exHwnd, "tempprint", exText)
                If hwnd > 0 Then
                    If hwnd <> exHwnd Then
                        If Not excelArr(Cc).HasExited Then excelArr(Cc).Kill()
                    End If
                Else
                    If Not excelArr(Cc).HasExited Then excelArr(Cc).Kill()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Suffix arrives as "extension|sequence|total length". A sequence of 0 or 32766 marks the last
    ''' block. The result is the sequence on success, 32767 once writefile succeeds, and 0 on any
    ''' failure.
    ''' </summary>
    Public Function upDataFile(ByVal cnn As SqlConnection, ByVal Uid As Integer, ByVal Psw As String, ByVal ID As Integer, ByVal Sequence As Short, ByVal TableName As String, ByVal Batch As Short, ByVal Temp As String, ByVal Suffix As String, ByVal buf() As Byte) As Short
        Dim lSeq As Short = 0, Lbuf As Long, lsuff As String, isb As Short
        Dim clsUpFC As ClassTo_U.Cls_UpdateFileTempContent, clsAddFT As ClassTo_A.Cls_AddFileTemp
        lsuff = (Suffix.Split("|"))(0)
        lSeq = (Suffix.Split("|"))(1)
        Lbuf = (Suffix.Split("|"))(2)
        Try
            '上传第一块，插入filetemp表
            If lSeq = 1 Or Lbuf = buf.Length Then
                clsAddFT = New ClassTo_A.Cls_AddFileTemp
                With clsAddFT
                    .Batch = Batch
                    .ID = ID
                    .OperationUid = Uid
                    .Password = Psw
                    .Size = Lbuf
                    .Suffix = IIf(lsuff = "", ".", lsuff)
                    .Temp = Temp
                    .AddFileTemp(cnn)
                End With
            End If
            If cnn.State <> ConnectionState.Open Then cnn.Open()
            clsUpFC = New ClassTo_U.Cls_UpdateFileTempContent
            With clsUpFC
                .Batch = Batch
                .ID = ID
                .OperationUid = Uid
                .Password = Psw
                .Suffix = IIf(lsuff = "", ".", lsuff)
                .Temp = Temp
                .block = buf
                If .UpdateFileTempContent(cnn) <> 0 Then isb = lSeq
            End With
            If lSeq = 0 Or isb = 32766 Then
                Dim SqlCm As New SqlClient.SqlCommand("writefile", cnn), Param As SqlParameterCollection
                SqlCm.CommandType = CommandType.StoredProcedure
                Param = SqlCm.Parameters
                Param.Add("@OperationUid", SqlDbType.Int).Value = Uid
                Param.Add("@Pslwd", SqlDbType.VarChar).Value = Psw
                Param.Add("@ID", SqlDbType.Int).Value = ID
                ' A nonzero Sequence is appended to the table name as ",Sequence".
                Param.Add("@TableName", SqlDbType.VarChar).Value = TableName + IIf(Sequence = 0, "", "," & Sequence)
                Param.Add("@Batch", SqlDbType.SmallInt).Value = Batch
                If SqlCm.ExecuteNonQuery <> 0 Then isb = 32767 Else isb = 0
            End If
        Catch ex As Exception
            ' The error goes to a per-day file under ErrLog; isb is reset to 0.
            WritePrivateProfileStringw(Now, "sql服务分块上传错误", Err.Description & vbNewLine, Application.StartupPath & "\ErrLog\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
            isb = 0
        End Try
        Return isb
    End Function

    ''' <summary>
    ''' Returns 32767 when the upload completes or the stream is empty, and 0 on failure or
    ''' exception. The stream is closed in every case.
    ''' </summary>
    Public Function rsToBin(ByRef SV As String, ByRef DB As String, ByRef Uid As Integer, ByRef Psw As String, ByRef ID As Integer, ByRef Suffix As String, ByRef TableName As String,
                            ByVal fStream As System.IO.Stream, ByRef Sequence As Short, ByRef Batch As Short, ByRef Temp As String, Optional WItem As WorkerItem = Nothing) As Short
        Dim isb As Short
        Try
            ' Batch is ByRef, so for files_ext the caller sees Batch set to Sequence.
            If TableName.ToLower = "files_ext" Then Batch = Sequence
            If fStream.Length > 0 Then
                Dim UploadBuf() As Byte = {}, BufferSize As Integer = &H2000, nowT As DateTime, seconds As Short
                Dim usedtime As Date = Now
                Dim clnt As New ClsTo_Zot
                ' The loop never ends on its own condition: the last block always gets 32766, and
                ' upDataFile answers it with 32767 or 0.
                While fStream.Position <= fStream.Length
                    ' Remaining bytes equal to BufferSize also count as the last block.
                    If fStream.Length - fStream.Position <= BufferSize Then
                        isb = 32766
                        ReDim UploadBuf(fStream.Length - fStream.Position - 1)
                    Else
                        isb += 1
                        If UploadBuf.Length <> BufferSize Then ReDim UploadBuf(BufferSize - 1)
                    End If
                    fStream.Read(UploadBuf, 0, UploadBuf.Length)
                    nowT = Now
                    If WItem Is Nothing OrElse WItem.cnn Is Nothing Then
                        isb = clnt.SerConnect.upDataFile(SV, DB, Uid, Psw, ID, Sequence, TableName, Batch, Temp, Suffix & "|" & isb & "|" & fStream.Length, UploadBuf)
                    Else
                        isb = upDataFile(WItem.cnn, Uid, Psw, ID, Sequence, TableName, Batch, Temp, Suffix & "|" & isb & "|" & fStream.Length, UploadBuf)
                    End If
                    If isb = 0 Or isb = 32767 Then Exit While
                    If WItem IsNot Nothing AndAlso WItem.Owner IsNot Nothing Then
                        Dim elapsed As Double = Now.Subtract(usedtime).TotalSeconds
                        seconds = elapsed
                        '秒速
                        WItem._sText = "已上传:" & (fStream.Position / fStream.Length * 100).ToString("0.00") & "% 用时:" & seconds & "秒 (" & IIf(elapsed > 0, (fStream.Position / 1024 / elapsed).ToString("0.00"), "--") & " KB/秒)"
                        WItem.Owner.SetToolTip(WItem, 2)
                        seconds = Now.Subtract(nowT).TotalSeconds
                        If seconds < 2 Then
                            ' Buffer sizing runs only when the item has an Owner. Blocks sent in
                            ' under 2 s double the size from 8192 up to at most 262144; blocks
                            ' taking over 4 s halve it while it is above 1024.
                            If BufferSize < 1024 * 1024 / 4 Then BufferSize *= 2
                        ElseIf seconds > 4 Then
                            If BufferSize > 1024 Then BufferSize /= 2
                        End If
                    End If
                End While
                rsToBin = isb
            Else
                rsToBin = 32767
            End If
        Catch ex As Exception
            MessageBox.Show("分块上传时执行错误:" & Err.Description)
        End Try
        fStream.Close()
    End Function
    Function readFormXML(ByVal SV As String, ByVal DB As String, ByVal UID As String, ByVal PSW As String, ByVal TableName As String, Optional ByVal CIDS As String = "no") As DataTable
        Dim newDS As DataSet = New ClsTo_Zot().SerConnect.readFormXML(SV, DB, CInt(UID), PSW, TableName, CIDS)
        ' With no DataSet or no tables, the function returns Nothing.
        If newDS IsNot Nothing AndAlso newDS.Tables.Count > 0 Then Return newDS.Tables(0)
    End Function
End Module
