Namespace GARRAVEX.ProcessMail
Public Class NewMail
    Inherits GARRAVEX.ProcessMail.MailBase
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Starts a mail process for category CID and returns its Batch, Sequence and MailID as strings
    ''' in that order. When OldMailID is nonzero, the old mail's Tel value seeds the new mail's data
    ''' and its attachments are appended to the new batch.
    ''' </summary>
    Public Function AddNewMail(ByVal CID As Long, ByVal MailType As Short, ByVal Days As Short, ByVal OldMailID As Long, ByVal Mj As String) As String()
        Dim dt1 As DataTable = Nothing
        Dim ReBatch As Short
        Dim me2 As GARRAVEX.ProcessMail.MailBase_More
        Dim MailID As Long
        Dim OldBatch As Short = 0
        Dim s As String()
        Dim Seqence As Short

        Dim Tel As String = String.Empty

        ' With OldMailID 0, Tel stays empty and OldBatch 0 is passed to Mail_Attach_Append.
        If OldMailID <> 0 Then
            dt1 = GetMailTo(OldMailID)
            Tel = dt1.Rows(0)("Tel").ToString
            OldBatch = dt1.Rows(0)("Batch")
        End If

        ' d1 starts from the old Tel value and gets an Mj entry added, and its WiteTo result is
        ' passed into AddMailTo.
        Dim d1 As New DbFun.ArrayValue(Tel)
        d1.Add("Mj", Mj)
        dt1 = AddMailTo(CID, 0, 0, "", 0, MailType, "提交", Me.UserCName, Days, 0, "", 0, "", "", d1.WiteTo, "启动流程")

        ' The first row of the table returned by AddMailTo holds the Batch, Sequence and MailID of
        ' the new mail. These values drive the state update and the attachment copy.
        ReBatch = dt1.Rows(0).Item("Batch")
        Seqence = dt1.Rows(0).Item("Sequence")
        MailID = Convert.ToInt64(dt1.Rows(0)("MailID").ToString)

        UpdateProcessState(CID, ReBatch, Seqence, MailID, 1)

        me2 = New MailBase_More
        me2.Mail_Attach_Append(CID, ReBatch, OldBatch)

        s = New String() {ReBatch.ToString(), Seqence.ToString, MailID.ToString}

        Return s
    End Function
    ''' <summary>
    ''' Follows the same steps as AddNewMail, except that Des is passed to AddMailTo where
    ''' AddNewMail passes an empty string.
    ''' </summary>
    Public Function ReturnMail(ByVal CID As Long, ByVal MailType As Short, ByVal Days As Short, ByVal OldMailID As Long, ByVal Mj As String, ByVal Des As String) As String()
        Dim dt1 As DataTable = Nothing
        Dim me2 As GARRAVEX.ProcessMail.MailBase_More
        Dim MailID As Long
        Dim OldBatch As Short = 0
        Dim ReBatch As Short
        Dim s As String()
        Dim Seqence As Short

        Dim Tel As String = String.Empty

        If OldMailID <> 0 Then
            dt1 = GetMailTo(OldMailID)
            Tel = dt1.Rows(0)("Tel").ToString
            OldBatch = dt1.Rows(0)("Batch")
        End If

        Dim d1 As New DbFun.ArrayValue(Tel)
        d1.Add("Mj", Mj)
        dt1 = AddMailTo(CID, 0, 0, "", 0, MailType, "提交", Me.UserCName, Days, 0, "", 0, "", Des, d1.WiteTo, "启动流程")
        ReBatch = dt1.Rows(0).Item("Batch")
        Seqence = dt1.Rows(0).Item("Sequence")
        MailID = Convert.ToInt64(dt1.Rows(0)("MailID").ToString)

        UpdateProcessState(CID, ReBatch, Seqence, MailID, 1)

        me2 = New MailBase_More
        me2.Mail_Attach_Append(CID, ReBatch, OldBatch)

        s = New String() {ReBatch.ToString(), Seqence.ToString, MailID.ToString}

        Return s

    End Function
    ''' <summary>
    ''' Creates a type 12 start mail, then one type 11 approval mail for each distinct user holding
    ''' the 业务管理 right on the category, and finally a reading mail to the current user, all in the
    ''' same batch.
    ''' </summary>
    Public Function BorrowMail(ByVal CID As Long, ByVal Mj As String) As String()
        Dim dt1 As DataTable = Nothing

        Dim MailID As Long
        Dim OldBatch As Short = 0
        Dim ReBatch As Short
        Dim s As String()
        Dim Seqence As Short
        Dim Tel As String = String.Empty

        Dim d1 As New DbFun.ArrayValue(Tel)
        d1.Add("type", "BorrowStart")
        d1.Add("Mj", Mj)
        'Mail To
        dt1 = AddMailTo(CID, 0, 0, "", 0, 12, "提交", Me.UserCName, 24, 0, "", 0, "", "", d1.WiteTo, "启动流程")

        ReBatch = dt1.Rows(0).Item("Batch")
        Seqence = dt1.Rows(0).Item("Sequence")
        MailID = Convert.ToInt64(dt1.Rows(0)("MailID").ToString)

        UpdateProcessState(CID, ReBatch, Seqence, MailID, 1)

        ' The result is built before the follow-up mails, so it names only the start mail.
        s = New String() {ReBatch.ToString(), Seqence.ToString, MailID.ToString}

        Dim conn As SqlClient.SqlConnection = Me.GetSqlDBconn()
        Dim db As New ZaltaTro.ClTo_G.Cls_GetCategoryRight
        db.OperationUid = Me.UserUID
        db.Password = Me.UserPsw
        db.ID = CID
        Dim dt As DataTable = db.GetCategoryRight(conn)
        conn.Close()

        Dim s2 As String = String.Empty
        'Mail To
        For Each dr As DataRow In dt.Rows
            ' s2 lists the names already mailed, each followed by ";". Putting ";" in front makes
            ' the test match whole names: s2 "AB;C;" becomes ";AB;C;", which contains ";C;" but
            ' not ";B;". Users whose user name is "anyone", in any letter case, are skipped.
            If Not (";" & s2).Contains(";" & dr("UserCName").ToString & ";") And dr("RightBZ").ToString.Contains("业务管理") And dr("UserName").ToString.ToLower <> "anyone" Then
                ' d1 is shared by every mail here, so each AddMailTo call serialises all the
                ' entries d1 holds at that moment, including Mj and earlier additions.
                d1.Add("type", "BorrowConsent")
                d1.Add("Readed", False)
                ' Approval mails use sequence 2 and the reading mail uses sequence 3, both under
                ' the start mail's ReBatch.
                AddMailTo(CID, ReBatch, 2, "null", 1, 11, "批准", dr("UserCName"), 24, 0, "", 0, "", "", d1.WiteTo, "批示同意")
                s2 += dr("UserCName") & ";"

            End If
        Next
        'Mail To
        d1.Add("type", "Borrow")
        AddMailTo(CID, ReBatch, 3, "null", 1, 11, "阅读", Me.UserCName, 24, 0, "", 0, "", "", d1.WiteTo, "浏览、了解与评判")

        Return s

    End Function
End Class
End Namespace
