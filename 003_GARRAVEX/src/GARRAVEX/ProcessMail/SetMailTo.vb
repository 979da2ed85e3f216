Namespace GARRAVEX.ProcessMail
Public Class SetMailTo
    Inherits GARRAVEX.ProcessMail.MailBase
    Public UpdateMailTo As New ZaltaTro.ClTo_U.Cls_UpdateMailTo
    ''' <summary>
    ''' Loads row 0 of the mail and copies each column into UpdateMailTo. Text columns go through
    ''' GetStr, while the others are assigned directly and are converted from whatever value the row
    ''' holds.
    ''' </summary>
    Sub New(ByVal MailId As Long)
        MyBase.New()

        Dim dt As DataTable = GetMailTo(MailId)
        UpdateMailTo.Address = GetStr(dt.Rows(0)("Address"))
        UpdateMailTo.Days = dt.Rows(0)("Days")
        UpdateMailTo.Description = GetStr(dt.Rows(0)("Description"))
        UpdateMailTo.IsAnswer = dt.Rows(0)("IsAnswer")
        UpdateMailTo.MailID = dt.Rows(0)("MailId")
        UpdateMailTo.MailType = dt.Rows(0)("MailType")
        UpdateMailTo.Mode = GetStr(dt.Rows(0)("Mode"))
        UpdateMailTo.Mphone = GetStr(dt.Rows(0)("Mphone"))
        UpdateMailTo.Officer = GetStr(dt.Rows(0)("Officer"))
        UpdateMailTo.Process = GetStr(dt.Rows(0)("Process"))
        UpdateMailTo.ProcessDesc = GetStr(dt.Rows(0)("ProcessDesc"))
        UpdateMailTo.Receiver = dt.Rows(0)("Receiver")
        UpdateMailTo.SMS = dt.Rows(0)("SMS")
        UpdateMailTo.Tel = GetStr(dt.Rows(0)("Tel"))
        UpdateMailTo.UID = dt.Rows(0)("UId")
        UpdateMailTo.Zip = GetStr(dt.Rows(0)("Zip"))

    End Sub
    ''' <summary>
    ''' Maps a database null to an empty string, so nullable text columns never reach UpdateMailTo
    ''' as DBNull.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function
    ''' <summary>
    ''' Writes UpdateMailTo as it stands: the caller changes its fields between construction and
    ''' this call, and the current user's credentials are attached here.
    ''' </summary>
    Public Sub Update()
        Dim con As SqlClient.SqlConnection = Me.GetSqlDBconn()
        UpdateMailTo.OperationUid = Me.UserUID
        UpdateMailTo.Password = Me.UserPsw
        UpdateMailTo.UpdateMailTo(con)
        con.Close()
    End Sub
End Class
End Namespace
