Imports vmsDataHandling

Public Class ResourceTests
    <Fact>
    Public Sub RReservedWordsComeFromTheResources()
        Dim words As New clsRRsvWord
        Assert.True(words.IsRRsvWord("function"))
        Assert.True(words.IsRRsvWord("NA_integer_"))
        Assert.False(words.IsRRsvWord("result1"))
    End Sub

    <Fact>
    Public Sub FormsFindTheirIcons()
        Using f As New frmConfirmResult
            Assert.NotNull(f.Icon)
        End Using
        Assert.NotNull(vmsDataHandling.My.Resources.plus)
    End Sub
End Class
