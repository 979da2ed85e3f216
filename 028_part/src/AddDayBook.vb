Imports System.Data.SqlClient
' Written from its callers: a reply (a daybook entry) to a forum topic or zone topic CID (028's
' subject, 146's attend, 159's ZoneMain; 003's AjaxDayBook) and its text (DAYBOOKFILES, gb2312),
' through ZaltaTro's Cls_AddDayBook and rsToBin. SendToName, the user replied to, goes in Subject.
Public Class AddDayBook
    Public CID As Long
    Public Address As String = ""
    Public Author As String = ""
    Public SendToName As String = ""

    ' Adds the entry; gives its ID (0 when none was made).
    Public Function addb() As Long
        Dim u As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlConnection = u.U_GetSqlDBconn()
        Dim cls As New ZaltaTro.ClTo_A.Cls_AddDayBook
        CType(cls, ZaltaTro.ClToMod.ClsAcNec).CID = CID
        cls.Address = Address
        cls.Author = Author
        cls.Description = ""
        cls.Process = "回复"
        cls.Subject = SendToName
        cls.Time = Now.ToString
        Dim dt As DataTable = cls.AddDayBook(conn)
        conn.Close()
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0
        Return CLng(dt.Rows(0)("ID"))
    End Function

    ' Writes entry DayBookID's text.
    Public Sub WriteFile(ByVal DayBookID As Long, ByVal Html As String)
        Dim u As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlConnection = u.U_GetSqlDBconn()
        Dim buf() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(Html)
        ZaltaTro.ClToMod.rsToBin(buf, DayBookID, u.UserUID, ".htm", "daybookfiles", conn, 0)
        conn.Close()
    End Sub

    ' Adds the entry and writes Text, its pictures taken from Files.
    Public Sub WriteFile_DB(ByVal Text As String, ByVal Files As HttpFileCollection)
        Dim id As Long = addb()
        If id = 0 Then Exit Sub
        Dim pub As New GARRAVEXLibrary.GARRAVEX_Public
        WriteFile(id, pub.P_ReplaceImg(Text, id, Files))
    End Sub
End Class
