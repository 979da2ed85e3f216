''' <summary>
''' Written for 201's map frame (MapId) and the cards' 地图 (007, 118, 211, 314: GeogId, a storage place), no part holds
''' it: map MapId, or the map of the marker that place GeogId lies in (the longest GeogStr it holds, as 201's
''' GetPointMeg matches places), with its markers (GARRAVEX.Map.MapBase: Cls_GeogMapInfo, Cls_GeogMapPointInfo) at
''' their places on its picture (229's ReadFile.aspx, MapId); GeogId's marker stands out.
''' </summary>
Public Class GeogMap_ShowMap
    Inherits System.Web.UI.Page
    Protected WithEvents MapName As System.Web.UI.WebControls.Label
    Protected WithEvents MapImg As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents Points As System.Web.UI.WebControls.Repeater
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected PointId As Integer = 0

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Map As New GARRAVEX.Map.MapBase
        Dim AllPoints As DataTable = Map.SearchPoint("")
        Dim MapId As Integer = 0
        If Request.QueryString("MapId") <> "" Then MapId = CInt(Request.QueryString("MapId"))
        Dim GeogId As String = Request.QueryString("GeogId") & ""
        If GeogId <> "" Then
            Dim Found As String = ""
            For Each dr As DataRow In AllPoints.Rows
                If dr("GeogStr").ToString <> "" AndAlso GeogId.ToLower.Contains(dr("GeogStr").ToString.ToLower) AndAlso dr("GeogStr").ToString.Length > Found.Length Then
                    Found = dr("GeogStr").ToString
                    MapId = CInt(dr("MapId"))
                    PointId = CInt(dr("PointId"))
                End If
            Next
        End If
        Dim Dt As DataTable = Map.GetMap(MapId)
        If MapId = 0 Or Dt.Rows.Count = 0 Then
            MapName.Text = IIf(GeogId = "", "没有这张地图", "没有标记" & Server.HtmlEncode(GeogId) & "的地图")
            MapImg.Visible = False
            Exit Sub
        End If
        MapName.Text = Server.HtmlEncode(Dt.Rows(0)("MapName").ToString)
        MapImg.Src = "../File/ReadFile.aspx?CID=0&MapId=" & MapId
        Points.DataSource = New DataView(AllPoints, "MapId=" & MapId, "PointId", DataViewRowState.CurrentRows)
        Points.DataBind()
    End Sub
End Class
