Imports BribeNo.General

Public Class GeneralTests
    <Fact>
    Public Sub RoleIDsAreReadFromTheirStorageForm()
        ' A comma-separated string becomes its integers in order.
        Assert.Equal(New Integer() {1, 3}, MultiSelectHelper.MultiSelectToInteger("1,3").ToArray())
        ' Nothing gives an empty sequence, not an error.
        Assert.Empty(MultiSelectHelper.MultiSelectToInteger(Nothing))
    End Sub

    <Fact>
    Public Sub IllegalFileNameCharactersAreReplaced()
        ' "/", ":" and "?" each become "_", while the space after the colon stays.
        Assert.Equal("EasyScript - Export (a_b_ c_).xml", Settings.ReplaceIllegalFileNameChars("EasyScript - Export (a/b: c?).xml"))
    End Sub
End Class
