Imports GARRAVEX.Catalog

Partial Class Control_UserTree_CatUserTree
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' 點入事件(Js)
    ''' </summary>    
    Public _Onclick As String = "alert(obj.Uid);" 'Client 端	
    Public _ColName As String = "ZTC" 'Server端欄位名稱
    Public _OneSelect As Boolean = True '可否複選
    Public _RowFilter As String = "" '過濾條件
    Public _FindUser As Boolean = True '可否查詢
    Public _CanGroup As Boolean = True '可選群組
    Public _Oncontextmenu As String = ""
    Public _mouseColor As Boolean = True
    Public _TopUid As Long = 0

    Public _AdminGroup As Boolean = True '管理者可進入符合條件的所有群組, False為直屬直轄
    Public _NoGroup As Boolean = True  '無群組者可否顯示

    ''' <summary>
    ''' Client script can call this through the Ajax proxy. It opens category GroupId with fixed
    ''' extra arguments and wraps the table in a DataView filtered by RowFilter, unsorted and
    ''' limited to current rows, so an empty RowFilter returns every row.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetGroup(ByVal GroupId As Long, ByVal RowFilter As String) As DataView
        Dim C As New CatalogBase
        Dim DT As DataTable = C.OpenCategory(GroupId, 0, "")
        Return New DataView(DT, RowFilter, "", DataViewRowState.CurrentRows)
    End Function

    ''' <summary>
    ''' Runs SuperSearch under TopId with fixed flags and limits, then applies RowFilter the same
    ''' way as GetGroup before returning the view to the client.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function SearchUser(ByVal TopId As Long, ByVal SearchText As String, ByVal RowFilter As String) As DataView
        Dim DT As DataTable
        Dim searchS As New GARRAVEX.Catalog.Search_Super
        DT = searchS.SuperSearch(TopId, SearchText, False, False, False, False, True, False, 99, "", 0S)
        Return New DataView(DT, RowFilter, "", DataViewRowState.CurrentRows)
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering the type on each load emits the client proxies that script needs to call
        ' GetGroup and SearchUser.
        Ajax.Utility.RegisterTypeForAjax(GetType(Control_UserTree_CatUserTree))

        ' The search area is only hidden with CSS, so it is still rendered in the page.
        If Not _FindUser Then
            Me.FindDiv.Style.Add("display", "none")
        End If
    End Sub

End Class
