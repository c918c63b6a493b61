Imports vmsDataHandling

Public Class RDataTests
    <Fact>
    Public Sub RDataInputIsToldFromOtherFiles()
        Dim d As String = TestDb.NewFolder()
        Dim rdata As String = Path.Combine(d, "r.vdt")
        File.WriteAllText(rdata, "vrpparameter,vrpvalue" & vbLf & "REnvID,12" & vbLf & "RID,3" & vbLf)
        Dim env As Long, rid As Integer
        ' The REnvID and RID values are returned through env and rid, parsed as 12 and 3.
        Assert.True(RModCommon.isRData(Nothing, rdata, env, rid))
        Assert.Equal(12L, env)
        Assert.Equal(3, rid)

        Dim plain As String = Path.Combine(d, "p.vdt")
        File.WriteAllText(plain, "a,b" & vbLf & "1,2" & vbLf)
        ' This call has no output arguments. Without the vrpparameter header the file is not R
        ' data.
        Assert.False(RModCommon.isRData(Nothing, plain))

        Dim noRid As String = Path.Combine(d, "n.vdt")
        File.WriteAllText(noRid, "vrpparameter,vrpvalue" & vbLf & "REnvID,12" & vbLf)
        ' An REnvID row alone is not enough; without an RID row the result is False.
        Assert.False(RModCommon.isRData(Nothing, noRid))
    End Sub

    <Fact>
    Public Sub FailingRScriptIsReportedAsFailed()
        ' runScript works through the shared m_RUtils, so it is set first.
        RModCommon.m_RUtils = New VRPCore.RUtils(New Host.VmsHost(TestDb.NewFolder(), 1, "r"))
        ' A script that raises an R error gives False, while one that runs gives True.
        Assert.False(RModCommon.runScript("stop('no such data')", "vrp1", False, True))
        Assert.True(RModCommon.runScript("x <- 1", "vrp1", False, True))
    End Sub
End Class
