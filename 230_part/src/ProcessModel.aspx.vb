Imports ZaltaTro

Partial Class ProcessMail_ProcessModel
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Runs on every request, postbacks included, so the template list control always has list mode
    ''' 1, a 200px height and the script text chmodel(PMID); as its subject-click handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MailTpl1.ListMode = 1
        MailTpl1.JavaScript_ClickSubject = "chmodel(PMID);"
        MailTpl1.Style_Height = "200px"
    End Sub

#Region "流程"
    ''--------------------- 增加 -----------------------------
    ''' <summary>
    ''' 添加自定义系统流程
    ''' </summary>
    Public Function AddProcess(ByVal Cid As Long, ByVal Bid As Integer, ByVal seq As Integer, ByVal IsAnswer As Integer, _
                      ByVal MailType As Integer, ByVal Process As String, ByVal Cname As String, ByVal Days As String, ByVal SMS As Integer, ByVal Mphone As String, _
                               ByVal Pdesc As String, ByVal Tel As String) As Integer

        Dim MailLogic As New GARRAVEX.ProcessMail.MailBase
        ' The literal string "null", the 0 and the two empty strings fill AddMailTo parameters
        ' that this page never supplies. The call returns the mail's process table.
        Dim AddtoMailTb As DataTable = MailLogic.AddMailTo(Cid, Bid, seq, "null", IsAnswer, MailType, Process, Cname, Days, SMS, Mphone, 0, "", "", Tel, Pdesc)
        ' The view sorts by Sequence ascending, so the last row holds the highest Sequence. For
        ' sequences 1, 2 and 3 the function returns 3. An empty table makes the index -1 and the
        ' lookup throws.
        Dim AddReturnDv As New DataView(AddtoMailTb, "", "Sequence ASC", DataViewRowState.CurrentRows)
        AddProcess = AddReturnDv.Item(AddReturnDv.Count - 1)("Sequence")
    End Function


    Public Sub AddMode(ByVal PMid As Long)
        Try
            Dim CID As Long
            Dim BatChID As Integer
            Dim MailId As Long
            ' CId and MailID come from the query string, while the model ID comes from the caller.
            ' BatChID is parsed here, but nothing below uses it.
            CID = CLng(Request.QueryString("CId"))
            BatChID = CInt(Request.QueryString("BatChID"))
            MailId = CLng(Request.QueryString("MailID"))
            ' Uses the three-argument overload, so a single UpdatePModelForm call does the copy.
            AddProcessForm(PMid, CID, MailId)
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Gives an empty string for DBNull. For any other value it gives ToString. A Nothing value
    ''' fails the DBNull test and then throws when ToString is called on it.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            GetStr = ""
        Else
            GetStr = Value.ToString
        End If
    End Function

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        ' The copy runs only when the hidden PMid field has text. Non-numeric text makes
        ' Convert.ToInt64 throw.
        If Me.PMid.Value <> "" Then
            Me.AddMode(Convert.ToInt64(Me.PMid.Value))
        End If
        ' This script is written whether or not a model was added. It makes the opener refresh its
        ' process list through GetProcess and then closes the dialog.
        Response.Write("<script>parent.GetdialogArguments().GetProcess();" & _
                        "parent.closeWin()" & _
                        "</script>")
        ' Ends the response so that no page markup follows the script.
        Response.End()
    End Sub
    Public Sub AddProcessForm(ByVal PMID As Long, ByVal CID As Long, ByVal BachId As Integer, ByVal MailID As Long)
        Dim Content() As Byte
        Dim dt, FCTDT As DataTable
        Dim MailFID As Long
        Dim mfLogic As ClTo_M.Cls_MailFormControlInfo
        Dim msLogic As ClTo_M.Cls_MailFormInfo
        Dim psLogic As ClTo_P.Cls_ProcessModelFormInfo
        Dim PMFID As Long
        Dim pscLogic As ClTo_P.Cls_ProcessModelFormControlInfo
        Dim SQLConn As SqlClient.SqlConnection
        Dim Conn As New GARRAVEX.UserConn.UserConn
        SQLConn = Conn.GetSqlDBconn
        psLogic = New ClTo_P.Cls_ProcessModelFormInfo
        psLogic.Operation = "Get"
        psLogic.OperationUid = Conn.UserUID
        psLogic.Password = Conn.UserPsw
        psLogic.PMID = PMID
        dt = psLogic.ProcessModelFormInfo(SQLConn)
        ' When the model has no form row, the connection is closed and no mail form is touched.
        If dt.Rows.Count = 0 Then
            SQLConn.Close()
            Exit Sub
        End If
        Content = dt.Rows(0)("Content")                         '表单内容3
        PMFID = dt.Rows(0)("PMFID")
        msLogic = New ClTo_M.Cls_MailFormInfo
        msLogic.CID = CID                                       '处理人ID=客户ID
        msLogic.MailID = MailID
        msLogic.Operation = "Update"
        msLogic.Content = Content
        ' Size is the byte length of the copied form content.
        msLogic.Size = Content.Length
        msLogic.Description = ""
        dt = msLogic.MailFormInfo(SQLConn)
        ' The update returns the mail form row, and its MailFID links each control copied below.
        MailFID = dt.Rows(0)("MailFID")
        pscLogic = New ClTo_P.Cls_ProcessModelFormControlInfo

        pscLogic.Operation = "Get"
        pscLogic.OperationUid = Conn.UserUID
        pscLogic.Password = Conn.UserPsw
        pscLogic.PMFID = PMFID
        FCTDT = pscLogic.ProcessModelFormControlInfo(SQLConn)
        mfLogic = New ClTo_M.Cls_MailFormControlInfo
        mfLogic.OperationUid = Conn.UserUID
        mfLogic.Password = Conn.UserPsw
        ' The same mfLogic object is reused for every control, so each field is reassigned on each
        ' pass. Value starts blank, and Sequence is the 1-based row position, so the third control
        ' gets Sequence 3.
        For Each row As DataRow In FCTDT.Rows
            mfLogic.Operation = "Update"
            mfLogic.MailFID = MailFID
            mfLogic.CID = CID
            mfLogic.Value = ""
            mfLogic.OfType = row("ofType")
            mfLogic.Sequence = FCTDT.Rows.IndexOf(row) + 1
            mfLogic.Description = row("Description")
            mfLogic.CanWrite = row("CanWrite")
            mfLogic.Name = row("Name")
            mfLogic.SubItems = row("SubItems")
            mfLogic.MailFormControlInfo(SQLConn)
        Next
        SQLConn.Close()
    End Sub

    Public Sub AddProcessForm(ByVal PMID As Long, ByVal CID As Long, ByVal MailID As Long)
        Dim psLogic As New ClTo_U.Cls_UpdatePModelForm
        Dim SQLConn As SqlClient.SqlConnection

        Dim Conn As New GARRAVEX.UserConn.UserConn
        psLogic.OperationUid = Conn.UserUID
        psLogic.Password = Conn.UserPsw
        psLogic.PMID = PMID                               '模型ID
        psLogic.MailID = MailID
        psLogic.CID = CID
        SQLConn = Conn.GetSqlDBconn
        ' The Finally block closes the connection even when UpdatePModelForm throws.
        Try
            psLogic.UpdatePModelForm(SQLConn)
        Finally
            SQLConn.Close()
        End Try
    End Sub

#End Region
End Class
