Imports System.Web
Imports Ajax
Namespace myAjax
''' <summary>
''' dataProperty 的摘要说明
''' </summary>
Public Class AjaxProperty
    Dim AnyOneUserId As Long = 0
    <Ajax.AjaxMethod(60)> _
    Public Function SizeToString(ByVal Size As Double) As String

        If Size < 1024 Then
            Return Size.ToString & " Byte"
        ElseIf Size < 1024 * 1024 Then
            Size = Size / 1024
            Return Size.ToString("0.00") & " KB"
        ElseIf Size < 1024 * 1024 * 1024 Then
            Size = Size / (1024 * 1024)
            Return Size.ToString("0.00") & " MB"
        Else
            Size = Size / (1024 * 1024 * 1024)
            Return Size.ToString("0.00") & " GB"
        End If
    End Function
    <Ajax.AjaxMethod(60)> _
    Public Function AllApplicationPath() As String
        Return HttpContext.Current.Request.ApplicationPath
    End Function
    <Ajax.AjaxMethod(60)> _
    Public Function GetICO32(ByVal Suffix As String) As String
        Dim ge As New GARRAVEX.ICO.GetCreat
        Return ge.GetSufImgPath(Suffix, Nothing, Nothing, Nothing, "", 21, False)
    End Function
    <Ajax.AjaxMethod()> _
    Public Function GetRight(ByVal CatId As Long) As Boolean
        If AnyOneUserId = 0 Then
            AnyOneUserId = GetUid("anyone")
        End If
        Dim conn As SqlClient.SqlConnection
        Dim orUn As New GARRAVEX.UserConn.UserConn
        conn = orUn.GetSqlDBconn
        Dim clsGc As New ZaltaTro.ClTo_G.Cls_GetCategoryRight
        clsGc.ID = CatId
        clsGc.OperationUid = orUn.UserUID
        clsGc.Password = orUn.UserPsw
        Dim dtr As DataTable = clsGc.GetCategoryRight(conn)
        conn.Close()
        Dim drs() As DataRow = dtr.Select("UID=" & AnyOneUserId)
        If drs.Length = 0 Then
            Return False
        Else
            For Each dr As DataRow In drs
                If CLng(dr("RID")) >= 15 Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function
    Function GetUid(ByVal UserName As String) As Long
        Dim objIsUser As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim objconn As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = objconn.GetSqlDBconn()

        objIsUser.UserName = UserName
        objIsUser.Password = ""
        objIsUser.RPW = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("RPW_SECRET_PLACEHOLDER", "MD5")


        Dim UID As Integer = objIsUser.IsUserName(conn)
        conn.Close()
        Dim strPWD As String = objIsUser.UPW
        Return UID
    End Function
    <Ajax.AjaxMethod()> _
    Public Function GetEditRight(ByVal CatId As Long) As Boolean
        Dim conn As SqlClient.SqlConnection
        Dim orUn As New GARRAVEX.UserConn.UserConn
        conn = orUn.GetSqlDBconn
        Dim clsGc As New ZaltaTro.ClTo_G.Cls_GetCategoryRight
        clsGc.ID = CatId
        clsGc.OperationUid = orUn.UserUID
        clsGc.Password = orUn.UserPsw
        Dim dtr As DataTable = clsGc.GetCategoryRight(conn)
        conn.Close()
        Dim drs() As DataRow = dtr.Select("UID=" & orUn.UserUID)
        If drs.Length = 0 Then
            Return False
        Else
            For Each dr As DataRow In drs
                If CLng(dr("RID")) >= 256 Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function

End Class
End Namespace
