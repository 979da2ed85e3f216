Partial Public Class TWInfoManagement_UserTree
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Runs on every load, postbacks included, so both trees are re-rooted and their settings are
    ''' reset on each request.
    ''' </summary>
    Protected Sub Page_Load( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) _
            Handles Me.Load
        Dim Eid, Cid As Long
        Dim Sys As New GARRAVEX.System.GetQuatatix_Sys
        ' Eid roots the first tree, Cid the second.
        Eid = Sys.GetSysPara("mireMexTWInfoEid")
        Cid = Sys.GetSysPara("mireMexTWInfoCid")
        CatUserTree1._TopUid = Eid
        ' Apart from their roots, both trees get the same settings: an empty column name,
        ' _OneSelect off and an empty _Onclick.
        CatUserTree1._ColName = ""
        CatUserTree2._ColName = ""
        CatUserTree2._TopUid = Cid
        CatUserTree1._OneSelect = False
        CatUserTree2._OneSelect = False
        CatUserTree1._Onclick = ""
        CatUserTree2._Onclick = ""
    End Sub
End Class
