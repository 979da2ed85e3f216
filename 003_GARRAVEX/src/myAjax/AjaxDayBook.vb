Imports GARRAVEX.UserConn
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web

Namespace myAjax
Public Class AjaxDayBook
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDayBook_CatId(ByVal CatId As Long) As DataTable
        Dim s As New GARRAVEX.UserConn.UserConn
        Dim con As SqlConnection = s.GetSqlDBconn
        Dim DB As New ZaltaTro.ClTo_G.Cls_GetDaybook

        DB.CID = CatId

        DB.OperationUid = s.UserUID
        DB.Password = s.UserPsw

        Dim DT As DataTable = DB.GetDayBook(con)
        con.Close()

        Return DT

    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDayBook_Uid(ByVal Uid As Integer) As DataTable
        Dim s As New GARRAVEX.UserConn.UserConn
        Dim dbcat As New ZaltaTro.ClTo_G.Cls_GetInfoBoxCID
        Dim con As SqlConnection = s.GetSqlDBconn

        dbcat.OperationUid = s.UserUID
        dbcat.Password = s.UserPsw

        dbcat.UID = Uid
        Dim dtcat As DataTable
        dtcat = dbcat.GetInfoBoxCID(con)
        con.Close()

        If dtcat.Rows.Count > 0 Then
            Return Me.GetDayBook_CatId(dtcat.Rows(0)("ID"))
        End If

        Return Nothing
    End Function
    <Ajax.AjaxMethod( _
   60, Ajax.HttpSessionStateRequirement.ReadWrite _
   )> _
    Public Function GetDayBookString(ByVal reID As Long, ByVal HasHTML As Boolean) As String
        Dim currentUser As New GARRAVEX.UserConn.UserConn

        Dim con As SqlConnection = currentUser.GetSqlDBconn()
        Dim db As New ZaltaTro.ClTo_G.Cls_GetDayBookFile
        db.DayBookID = reID
        Dim dt As DataTable = db.GetDayBookFile(con)
        con.Close()

        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0).Item(2)) Then
                Return ""
            Else
                Dim bl As Byte() = CType(dt.Rows(0).Item(2), Byte())
                Dim objEncoding As Encoding = Encoding.GetEncoding("gb2312")
                '得到文字字符串
                Dim str As String = objEncoding.GetString(bl)

                If HasHTML Then
                    Dim n As New AjaxUser
                    Return n.checkStr(str)
                Else
                    Dim n As New AjaxPreview
                    Return n.checkStr(str)
                End If
            End If
        Else
            Return ""
        End If


    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub AddDayBook(ByVal CatId As Long, ByVal text As String)
        Dim n As New AddDayBook
        Dim u As New GARRAVEX.UserConn.UserConn
        n.CID = CatId
        n.Author = u.UserCName
        n.WriteFile_DB(text, HttpContext.Current.Request.Files)

    End Sub
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub AddDayBook_Uid(ByVal Uid As Integer, ByVal text As String)
        Dim s As New GARRAVEX.UserConn.UserConn
        Dim dbcat As New ZaltaTro.ClTo_G.Cls_GetInfoBoxCID
        Dim con As SqlConnection = s.GetSqlDBconn

        dbcat.OperationUid = s.UserUID
        dbcat.Password = s.UserPsw

        dbcat.UID = Uid
        Dim dtcat As DataTable
        dtcat = dbcat.GetInfoBoxCID(con)
        con.Close()

        If dtcat.Rows.Count > 0 Then
            Me.AddDayBook(dtcat.Rows(0)("ID"), text)
        End If

    End Sub
End Class
End Namespace
