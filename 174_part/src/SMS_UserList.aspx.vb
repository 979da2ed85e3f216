' Sets up a user tree picker and serves its member lookups over Ajax. On load it reads a top node
' id from a system parameter, either the public address book or a per-user key, and passes it to
' the tree control. GetMber walks catalog nodes recursively and collects distinct FLH values.
Imports System.Collections
Imports GARRAVEX.Catalog
Imports System.Data
Imports System.Web.UI
Imports GARRAVEXLibrary

Public Class SMS_UserList
    Inherits System.Web.UI.Page

    Protected WithEvents CatUserTree1 As Control_UserTree_CatUserTree
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(SMS_UserList))

        Dim AuthCon As New GARRAVEX_UserConn
        Dim sqlcon As SqlClient.SqlConnection = AuthCon.U_GetSqlDBconn() '打开连接
        Dim TopUid As String
        If Request.QueryString("Type") = "Public" Then
            TopUid = ClsPub.getSysP(sqlcon, "PublicAddressbook")
            ' A missing or empty parameter falls back to 0.
            If TopUid = "" Or TopUid Is Nothing Then
                TopUid = 0
            Else
                TopUid = CInt(TopUid)
            End If
        Else
            ' The key is "gMyTXL" plus the current user's UID, e.g. UID 5 reads "gMyTXL5".
            TopUid = ClsPub.getSysP(sqlcon, "gMyTXL" & AuthCon.UserUID)
            If TopUid = "" Or TopUid Is Nothing Then
                TopUid = 0
            Else
                TopUid = CInt(TopUid)
            End If
        End If
        sqlcon.Close()
        CatUserTree1._TopUid = TopUid
        CatUserTree1._OneSelect = False
        CatUserTree1._Onclick = ""
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetMber(ByVal Gid As Integer) As ArrayList
        Dim sl As New ArrayList
        Dim CL As New GARRAVEX.Catalog.CatalogBase
        Dim TebD As DataTable
        TebD = CL.OpenCategory(Gid, 0, "")
        Dim dr As DataRow
        For Each dr In TebD.Rows
            ' Suffixes #CATEGORY or #FOLDER, in any case, mark containers that are searched
            ' recursively by uid; among other rows only kind 1 adds its FLH.
            If dr("Suffix").ToString.ToUpper = "#CATEGORY" Or dr("Suffix").ToString.ToUpper = "#FOLDER" Then
                sl = AddArr(sl, GetMber(CInt(dr("uid"))))
            ElseIf dr("kind") = 1 Then
                If sl.IndexOf(dr("FLH").ToString) = -1 Then
                    sl.Add(dr("FLH").ToString)
                End If
            End If
        Next
        Return sl
    End Function

    ''' <summary>
    ''' Arr1 itself is changed and returned, e.g. [a,b] with [b,c] gives [a,b,c].
    ''' </summary>
    Public Function AddArr(ByVal Arr1 As ArrayList, ByVal Arr2 As ArrayList) As ArrayList
        Dim sl As ArrayList = Arr1
        Dim S As Object
        For Each S In Arr2
            If sl.IndexOf(S) = -1 Then sl.Add(S)
        Next
        Return sl
    End Function
End Class
