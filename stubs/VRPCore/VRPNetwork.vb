' Stands in for VRPCore.VRPLog (the R platform's error log) and VRPCore.VRPNetwork (the platform's
' project-flow export, here the R source of one data-handling icon).
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions

Namespace VRPCore

    ''' <summary>Error lines go to standard error and, once a session folder exists, to its vrp.log.</summary>
    Public Class VRPLog
        Public Shared ReadOnly file As New VRPLog()
        Public Shared logPath As String

        Public Sub errLn(ByVal msg As String)
            Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [ERROR] " & msg
            Console.Error.WriteLine(line)
            If logPath IsNot Nothing Then IO.File.AppendAllText(logPath, line & Environment.NewLine, New UTF8Encoding(False))
        End Sub
    End Class

    Public Class VRPNetwork

        ''' <summary>
        ''' Writes main.R and vrp.R into &lt;systemUserRoot&gt;/RSource/vdmNode&lt;key&gt;: main.R loads the
        ''' inputs' R environment, binds the inputs as the dialog gives them (input, VRPOriginalInput;
        ''' one per data frame, numbered from 1 when there are several) and runs the icon's definition (定義).
        ''' </summary>
        Public Function ExportPrjFlowToRScript(ByVal vmsObj As Object, ByRef dirPath As String) As Boolean
            Try
                Dim key As Short = vmsObj.getMyIconKey()
                Dim definition As String = ""
                vmsObj.readInfoMsg("定義", definition)
                If definition Is Nothing OrElse definition.Trim() = "" Then Return False

                Dim addonCode As Short = 0
                Dim inputs() As String = New String(0) {}
                Dim caption As String = ""
                vmsObj.getAddonCurrentInfo(key, addonCode, inputs, caption)

                Dim userRoot As String = vmsObj.systemUserRoot.ToString()
                Dim dir As String = RUtils.toRPath(Path.Combine(userRoot, "RSource", "vdmNode" & key))
                Directory.CreateDirectory(dir)

                Dim sb As New StringBuilder()
                sb.AppendLine("# R source of data-handling icon " & key & ", exported " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                sb.AppendLine("source(" & RUtils.rString(dir & "/vrp.R") & ")")
                ' The inputs as the dialog lists them: one per data frame (realizeRObjByVdt), numbered
                ' from 1 when there are several in all.
                Dim env As Long, rids() As Integer = Nothing, frames() As String = Nothing, valid() As Boolean = Nothing
                If Not New RUtils(vmsObj).realizeRObjByVdt(inputs.Take(addonCode).ToArray(), env, rids, frames, valid) Then Return False
                sb.AppendLine("load(" & RUtils.rString(RUtils.stateFile(userRoot, env)) & ")")
                For i As Integer = 0 To frames.Length - 1
                    Dim suffix As String = If(frames.Length > 1, (i + 1).ToString(), "")
                    sb.AppendLine("input" & suffix & " <- vrp" & rids(i) & "[[" & RUtils.rString(frames(i)) & "]]")
                    sb.AppendLine("VRPOriginalInput" & suffix & " <- input" & suffix)
                Next
                ' The step appends its results to its own list vrp<RID>, which starts empty.
                Dim lists As New List(Of String)
                For Each m As Match In Regex.Matches(definition, "length\((vrp[0-9]+)\)")
                    If Not lists.Contains(m.Groups(1).Value) Then lists.Add(m.Groups(1).Value)
                Next
                For Each l As String In lists
                    sb.AppendLine(l & " <- list()")
                Next
                sb.AppendLine(definition)

                IO.File.WriteAllText(Path.Combine(dir, "main.R"), sb.ToString(), New UTF8Encoding(False))
                IO.File.WriteAllText(Path.Combine(dir, "vrp.R"), RUtils.vrpFunctions(), New UTF8Encoding(False))
                dirPath = dir
                Return True
            Catch ex As Exception
                VRPLog.file.errLn("R source export failed: " & ex.Message)
                Return False
            End Try
        End Function

    End Class

End Namespace
