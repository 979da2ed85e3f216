Imports System.Data.SqlClient
' Written from its caller, Forum_SubMain's FlieList(CID): a topic's attachments (Files_Ext but the
' body, Sequence 0), each linked to its reading page when Link is True.
Public Class PublicFunction
    Public Function FlieList(ByVal CID As Long, ByVal Link As Boolean) As String
        Dim myconn As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlConnection = myconn.U_GetSqlDBconn()
        Dim cls As New ZaltaTro.ClTo_G.Cls_GetFileList
        cls.CID = CID
        Dim dt As DataTable = cls.GetFileList(conn)
        conn.Close()
        Dim s As String = ""
        For Each r As DataRow In dt.Rows
            If CInt(r("Sequence")) = 0 Then Continue For
            If Link Then
                s &= " <a href='../File/ReadFile.aspx?CID=" & CID & "&Sequence=" & r("Sequence").ToString() & "' target='_blank'>" & r("subject").ToString() & "</a>"
            Else
                s &= " " & r("subject").ToString()
            End If
        Next
        Return s
    End Function
End Class
