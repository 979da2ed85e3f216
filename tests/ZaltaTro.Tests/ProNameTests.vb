Imports ZaltaTro.ClToMod

''' <summary>The property-label map that every property card and list reads its column titles from.</summary>
<TestFixture>
Public Class ProNameTests
    <Test>
    Public Sub GetTName_UnknownField_ReturnsNameAsGiven()
        Dim names As New Cls_ProName
        Assert.AreEqual("NoSuchField", names.GetTName("NoSuchField"))
        Assert.IsNull(names.GetTName(Nothing))
    End Sub

    <Test>
    Public Sub GetTName_DefaultLabelsAndOverrides_InEachMode()
        Dim names As New Cls_ProName
        names.Fcn = {"Tag"}
        names.Dcn = {"My Tag"}
        ' A ParaVal of 2 skips the database: the default labels of the kind, then the overrides.
        Assert.IsFalse(names.reshName(2, 0, Nothing, 2))
        Assert.AreEqual("单位名称", names.GetTName("SUBJECT"))
        Assert.AreEqual("分类路径", names.GetTName("spath"))
        Assert.AreEqual("My&nbsp;Tag", names.GetTName("tag"))
        Assert.AreEqual("My Tag", names.GetTName("tag", 1))
        Assert.AreEqual("MyTag", names.GetTName("tag", 2))
        Assert.AreEqual("", names.GetTName("tag", 3))
        names.GetTName(Nothing)
        Assert.AreEqual("Subject", names.GetTName("Subject"))
    End Sub
End Class
