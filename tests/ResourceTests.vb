Imports vmsDataHandling

Public Class ResourceTests
    ''' <summary>The time-format dialog (no other test opens it) and the data tree's art find their resources.</summary>
    <Fact>
    Public Sub TimeFormatIconAndTreeArtAreFound()
        modCommon.ActiveDataInfo = New DataInfo("in", True, "", DataType.IsRData)
        Using f As New frmTimeFormat
            Assert.NotNull(f.Icon)
        End Using
        Assert.NotNull(vmsDataHandling.My.Resources.plus)
    End Sub
End Class
