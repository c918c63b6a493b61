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
        modCommon.ActiveDataInfo = New DataInfo("in", True, "", DataType.IsRData)
        For Each f As Form In {New frmDataHandling, New frmBigDataProperty, New frmConfirmResult, New frmModalMsgBox, New frmTableSelection, New frmTimeFormat}
            Assert.NotNull(f.Icon)
            f.Dispose()
        Next
        Assert.NotNull(vmsDataHandling.My.Resources.plus)
    End Sub
End Class
