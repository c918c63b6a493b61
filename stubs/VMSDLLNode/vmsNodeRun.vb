' Stand-in for the host's native import runner (VMSDLLNode.vmsNodeRun), which runs a function of a
' native DLL in a server process. Nothing native runs here: each call is recorded in the host log
' (the host's printMsgToVMS) and the run reports that nothing was
' imported (result 0 with no data set: the result values come back 0).
Namespace VMSDLLNode

    Public Class vmsNodeRun
        Private m_host As Object
        Private m_finished As String

        Public Sub New(ByVal host As Object)
            m_host = host
        End Sub

        Private Sub log(ByVal msg As String)
            m_host.printMsgToVMS("[vmsNodeRun] " & msg)
        End Sub

        ''' <summary>There is no server window: IntPtr.Zero.</summary>
        Public Function getServerHwnd() As IntPtr
            log("getServerHwnd")
            Return IntPtr.Zero
        End Function

        ''' <summary>Records the call and marks the run finished (statusF & ".finished"), as the caller waits for.</summary>
        Public Sub startRuning(ByVal funName As String, ByVal dllPath As Object, ByVal nInt As Short,
                               ByVal nDbl As Short, ByVal nLng As Short, ByVal strArg1 As String,
                               ByVal strArg2 As String, ByVal intArgs() As Short, ByVal dblArgs() As Double,
                               ByVal lngArgs() As Integer, ByVal nowCnt As Integer, ByVal statusF As String,
                               ByVal ansF As String, ByVal stopF As String)
            log("startRuning " & funName & " " & CStr(dllPath) & " info=" & strArg1 & " (nothing runs here)")
            m_finished = statusF & ".finished"
            IO.File.WriteAllText(m_finished, "")
        End Sub

        Public Function getResult() As Integer
            log("getResult 0")
            Return 0
        End Function

        ''' <summary>Nothing was imported, so no data set is written.</summary>
        Public Sub ds_write_to_binary_file(ByVal id As Integer, ByVal path As String)
            log("ds_write_to_binary_file " & id & " " & path & " (no data set)")
        End Sub

        ''' <summary>No data set was made: every result value is 0.</summary>
        Public Sub setResultValues(ByVal ints() As Short, ByVal dbls() As Double, ByVal lngs() As Integer)
            log("setResultValues (nothing imported)")
            If ints IsNot Nothing Then Array.Clear(ints, 0, ints.Length)
            If dbls IsNot Nothing Then Array.Clear(dbls, 0, dbls.Length)
            If lngs IsNot Nothing Then Array.Clear(lngs, 0, lngs.Length)
        End Sub

        Public Sub Disconnect()
            log("Disconnect")
            If m_finished IsNot Nothing AndAlso IO.File.Exists(m_finished) Then IO.File.Delete(m_finished)
        End Sub
    End Class

End Namespace
