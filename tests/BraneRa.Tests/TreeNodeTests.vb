Imports BraneRa.AToMod

''' <summary>The catalogue tree's node kinds: the image a node shows follows its suffix.</summary>
<TestFixture>
Public Class TreeNodeTests
    <Test>
    Public Sub Image_FollowsSuffix_AndFoldersShowAnOpenImageWhenSelected()
        Dim db As New Cls_TaNode("Db1", 0, "#Db")
        Assert.AreEqual(2, db.ImageIndex)
        Assert.AreEqual(2, db.SelectedImageIndex)
        Dim folder As New Cls_TaNode("F", 1, "#Folder")
        Assert.AreEqual(18, folder.ImageIndex)
        Assert.AreEqual(19, folder.SelectedImageIndex)
    End Sub

    <Test>
    Public Sub OrgCategory_Mode50_AndUserGdbh_ChangeTheImage()
        Assert.AreEqual(12, New Cls_TaNode("O", 1, "#OrgCategory").ImageIndex)
        Assert.AreEqual(14, New Cls_TaNode("O", 50, "#OrgCategory").ImageIndex)
        Assert.AreEqual(4, New Cls_TaNode("U", 1, "#Category", "mireMexUser").ImageIndex)
    End Sub

    <Test>
    Public Sub ArchiveAndRecycleBin_TakeTheirText()
        Assert.AreEqual("A-001", New Cls_TaNode("Subject", 1, "#Archive", "A-001").Text)
        Assert.AreEqual("回收站", New Cls_TaNode("Bin", 1, "#RecycleBin").Text)
    End Sub
End Class
