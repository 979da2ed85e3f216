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
End Class
