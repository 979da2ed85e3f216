Imports System.Data.SqlClient

Namespace GARRAVEX.System

    ''' <summary>
    ''' The licence as the dongle gives it (ZaltaTro Cls_GetSS, procedure GetSS): its row's second column the serial
    ''' (its first ten characters the version number, its seventh the edition letter), QUATATIX01 the system version,
    ''' QUATATIX05 a message, QUATATIX09 the licensed user count. No dongle: no row. Written from its callers (345 help,
    ''' 212 varControl, 157 NoControl).
    ''' </summary>
    Public Class GetSS
        Inherits GARRAVEX.UserConn.UserConn

        Public Function GetSSdt() As Global.System.Data.DataTable
            Dim conn As SqlConnection = Me.GetSqlDBconn
            Dim SS As New ZaltaTro.ClTo_G.Cls_GetSS
            SS.OperationUid = Me.UserUID()
            SS.Password = Me.UserPsw()
            Dim dt As Global.System.Data.DataTable = SS.GetSS(conn)
            conn.Close()
            If dt Is Nothing Then Return New Global.System.Data.DataTable
            Return dt
        End Function

        ''' <summary>The edition letter (E, S, P, G, T), "" without a licence.</summary>
        Public Function GetVsNumType() As String
            Dim Serial As String = GetSerial()
            If Serial.Length < 7 Then Return ""
            Return Serial.Chars(6).ToString
        End Function

        ''' <summary>The version number: the serial's first ten characters, "" without a licence.</summary>
        Public Function GetVsNum() As String
            Dim Serial As String = GetSerial()
            If Serial.Length < 10 Then Return Serial
            Return Serial.Substring(0, 10)
        End Function

        Private Function GetSerial() As String
            Dim dt As Global.System.Data.DataTable = GetSSdt()
            If dt.Rows.Count = 0 Then Return ""
            Return CStr(dt.Rows(0).Item(1))
        End Function
    End Class
End Namespace
