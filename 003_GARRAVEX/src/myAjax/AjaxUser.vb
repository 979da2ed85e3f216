Imports System.Data.SqlTypes
Imports System.Text

Namespace myAjax
Public Class AjaxUser
    ''' <summary>
    ''' Fetches the user table through Cls_GetUsers with Mode 1 under the current user's
    ''' credentials; SearchUserList filters this result.
    ''' </summary>
    Function GetUserList() As DataTable
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim ObjSL As New ZaltaTro.ClTo_G.Cls_GetUsers
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.Mode = 1
        Dim ObjSqlconn As SqlClient.SqlConnection
        Dim dt As DataTable
        ObjSqlconn = ServerConn.GetSqlDBconn
        dt = ObjSL.GetUsers(ObjSqlconn)
        ObjSqlconn.Close()
        GetUserList = dt
    End Function

    <Ajax.AjaxMethod(60, Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetUserCatId(ByVal UsId As Integer) As Long
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim ObjSqlconn As SqlClient.SqlConnection
        Dim ObjSL As New ZaltaTro.ClTo_G.Cls_GetInfoBoxCID
        Dim ct As Data.DataTable

        ObjSqlconn = ServerConn.GetSqlDBconn()
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        ObjSL.UID = UsId
        ct = ObjSL.GetInfoBoxCID(ObjSqlconn)
        ObjSqlconn.Close()

        If ct.Rows.Count > 0 Then
            GetUserCatId = ct.Rows(0).Item("ID")
        Else
            GetUserCatId = 0
        End If

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function SearchUserList(ByVal Key As String) As DataTable
        Dim MyDv As DataView
        Dim AllResultTb As DataTable
        Dim SearRS As String
        Dim StTr As DataTable

        AllResultTb = GetUserList()
        ' Doubling single quotes keeps the key inside the quoted LIKE literal of the RowFilter
        ' expression.
        Key = Replace(Key, "'", "''")
        ' Brackets around [, ], * and % make the DataView LIKE treat them as literal characters,
        ' so "a*b" becomes "a[*]b".
        Key = System.Text.RegularExpressions.Regex.Replace(Key & "", "[\[\]*%]", "[$0]")
        ' Wrapping the key in * on both sides matches it anywhere within any of the five columns.
        SearRS = "CName like '*" & Key & "*' or Name like '*" & Key & "*' or Address like '*" & Key & "*' or SZBM like '*" & Key & "*' or DRZW like '*" & Key & "*'"
        MyDv = New DataView(AllResultTb, SearRS, "", DataViewRowState.CurrentRows)

        ' Clone copies only the schema, so StTr starts empty with the same columns as the full
        ' list.
        StTr = AllResultTb.Clone()
        For i As Integer = 0 To MyDv.Count - 1
            ' Only matching rows whose Uid is above 11113 are copied into the result.
            If MyDv(i).Item("Uid") > 11113 Then
                StTr.Rows.Add(MyDv(i).Row.ItemArray)
            End If
        Next
        SearchUserList = StTr

    End Function


    <Ajax.AjaxMethod(60, Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetUserMeg(ByVal CataId As Long) As String
        Dim Ob As New AjaxPreview
        GetUserMeg = Ob.GetFileContent(CataId)
    End Function

    <Ajax.AjaxMethod(60, Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function GetUserMeg_Uid(ByVal Uid As Integer, ByVal Len As Integer) As String
        Dim CataId As Long = GetUserCatId(Uid)
        Dim Ob As New AjaxPreview
        Dim MatText As String = Ob.GetFileContent(CataId)
        If Len > 0 Then
            Len = IIf(MatText.Length < Len, MatText.Length, Len)
            MatText = MatText.Substring(0, Len)
        End If
        GetUserMeg_Uid = MatText
    End Function

    <Ajax.AjaxMethod(60, Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUserMeg_hasHTML(ByVal CatId As Integer) As String
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        Dim oDT As DataTable
        Dim ObjSqlconn As SqlClient.SqlConnection
        Dim ObjSL As ZaltaTro.ClTo_G.Cls_GetFileContent
        ObjSqlconn = ServerConn.GetSqlDBconn()
        ObjSL = New ZaltaTro.ClTo_G.Cls_GetFileContent
        Dim conn As New GARRAVEX.UserConn.UserConn
        ObjSL.OperationUid = conn.UserUID
        ObjSL.Password = conn.UserPsw

        ObjSL.CID = CatId
        ObjSL.TableName = "FIles"
        oDT = ObjSL.GetFileContent(ObjSqlconn)
        ObjSqlconn.Close()
        Dim StrSz As String = String.Empty
        If oDT.Rows.Count > 0 AndAlso Not IsDBNull(oDT.Rows(0).Item("Content")) Then
            Dim Bs() As Byte
            Dim gb As Text.Encoding
            Bs = oDT.Rows(0).Item("Content")
            gb = Text.Encoding.GetEncoding("gb2312")
            StrSz = gb.GetString(Bs)
        End If
        StrSz = checkStr(StrSz)
        GetUserMeg_hasHTML = StrSz
    End Function

    ''' <summary>
    ''' Rewrites the HTML in five case-insensitive regex passes, applied in the order below.
    ''' </summary>
    Function checkStr(ByVal html As String) As String
        ' [\s\S]+ is greedy, so one match runs from the first <script to the last </script> and
        ' removes everything between them. The iframe and frameset patterns behave the same way.
        Dim regex1 As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("<script[\s\S]+</script *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Matches an href, src, action or formaction attribute through a scheme ending in script
        ' and a colon. The whole match is removed, leaving the rest of the attribute value.
        Dim regex2 As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\b(href|src|action|formaction)\s*=\s*[""']?\s*\w*script\s*:", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Matches on-prefixed attribute names preceded by whitespace, a slash or a quote. The
        ' lookbehind keeps that character, and the name and equals sign become _disibledevent=.
        Dim regex3 As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(?<=[\s/""'])on\w+\s*=", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex4 As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("<iframe[\s\S]+</iframe *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex5 As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("<frameset[\s\S]+</frameset *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        html = regex1.Replace(html, "")
        html = regex2.Replace(html, "")
        html = regex3.Replace(html, "_disibledevent=")
        html = regex4.Replace(html, "")
        html = regex5.Replace(html, "")
        checkStr = html
    End Function

    <Ajax.AjaxMethod(60, Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUserCName(ByVal Uid As Integer) As String
        Dim Ob As New GARRAVEX.UserConn.UserFunction
        GetUserCName = Ob.CTo_CName(Uid)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUser(ByVal UserId As Integer) As DataTable
        Dim ObjSL As New ZaltaTro.ClTo_G.Cls_GetRegUser
        Dim ObjSqlconn As SqlClient.SqlConnection
        Dim ServerConn As New GARRAVEX.UserConn.UserConn
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw


        ObjSL.UID = UserId
        ObjSqlconn = ServerConn.GetSqlDBconn()
        Dim ctlog As DataTable = ObjSL.GetRegUser(ObjSqlconn)
        ObjSqlconn.Close()
        GetUser = ctlog
    End Function

End Class


End Namespace
