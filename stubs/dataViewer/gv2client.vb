' Stand-in for the host's data-and-graph viewer client (<systemCmd>\dataViewer\gv2client.exe).
' The viewer is a host program and is not rebuilt; this plain program answers the two ways the
' data-handling dialog starts it:
'   gv2client [options] <path>... -n <name>...   writes a frame id (its process id) into the lock
'       file given with -l, and shows the names and paths in a list until its window is closed
'   gv2client --exec <commands.xml>              appends the file's commands (Add, Delete, Select,
'       Close with the files they name) to the host log, then exits
' The host log is the host stand-in's host.log: its temp files (the lock file, the command
' files) are in <work folder>\tmp, and host.log is in the work folder.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Module Gv2Client

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim options As New Dictionary(Of String, String)
        Dim paths As New List(Of String)
        Dim names As New List(Of String)
        Dim afterN As Boolean = False
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i)
            If a = "-n" Then
                afterN = True
            ElseIf a.StartsWith("-") AndAlso a.Contains("=") Then
                options(a.Substring(0, a.IndexOf("="))) = a.Substring(a.IndexOf("=") + 1)
            ElseIf a.StartsWith("-") AndAlso i + 1 < args.Length Then
                options(a) = args(i + 1)
                i += 1
            ElseIf afterN Then
                names.Add(a)
            Else
                paths.Add(a)
            End If
            i += 1
        End While

        If options.ContainsKey("--exec") Then
            execute(options("--exec"))
            Return
        End If

        Dim frameId As String = Process.GetCurrentProcess().Id.ToString()
        Dim rows As New List(Of String)
        For j As Integer = 0 To paths.Count - 1
            rows.Add(If(j < names.Count, names(j), "") & vbTab & paths(j))
        Next
        If options.ContainsKey("-l") Then
            File.WriteAllText(options("-l"), frameId)
            log(options("-l"), "open " & String.Join("; ", rows).Replace(vbTab, " ") & " frame=" & frameId)
        End If

        Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        list.Columns.Add("名前", 150)
        list.Columns.Add("パス", 450)
        For Each row As String In rows
            list.Items.Add(New ListViewItem(row.Split(ControlChars.Tab)))
        Next
        Dim frame As New Form With {.Text = If(options.ContainsKey("-t"), options("-t"), "gv2client"), .Size = New Size(620, 300)}
        frame.Controls.Add(list)
        Application.Run(frame)
    End Sub

    ''' <summary>Each command of the file as one line in the host log: name, file, table name, frame id.</summary>
    Private Sub execute(ByVal xmlFile As String)
        Dim doc As New XmlDocument
        doc.Load(xmlFile)
        For Each command As XmlElement In doc.DocumentElement.ChildNodes.OfType(Of XmlElement)()
            Dim line As String = command.Name
            For Each part As String In {"TargetFilePath", "TableName"}
                Dim node As XmlNode = command.SelectSingleNode(part)
                If node IsNot Nothing Then line &= " " & node.InnerText
            Next
            log(xmlFile, line & " frame=" & command.GetAttribute("frameId"))
        Next
    End Sub

    Private Sub log(ByVal tempFile As String, ByVal text As String)
        Dim workFolder As String = Path.GetDirectoryName(Path.GetDirectoryName(Path.GetFullPath(tempFile)))
        File.AppendAllText(Path.Combine(workFolder, "host.log"), "[gv2client] " & text & Environment.NewLine, New UTF8Encoding(False))
    End Sub

End Module
