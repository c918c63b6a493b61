' Stands in for the RServCommon library of the R platform: the result of an R call (RCallResult)
' and a reader of the host's data files (VDTFile, VdtRow). The host stand-in's .vdt is a UTF-8
' CSV text file whose first line holds the column names.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text

Namespace RServCommon

    ''' <summary>Outcome of one R call: whether it succeeded.</summary>
    Public Class RCallResult
        Public ReadOnly Property Succeeded As Boolean

        Public Sub New(ByVal succeeded As Boolean)
            Me.Succeeded = succeeded
        End Sub
    End Class

    ''' <summary>One data line of a .vdt file.</summary>
    Public Class VdtRow
        Private ReadOnly m_fields As String()

        Public Sub New(ByVal fields As String())
            m_fields = fields
        End Sub

        Public Function getString(ByVal col As Integer) As String
            Return m_fields(col)
        End Function

        Public Function getLong(ByVal col As Integer) As Long
            Return Long.Parse(m_fields(col).Trim(), Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function getInt(ByVal col As Integer) As Integer
            Return Integer.Parse(m_fields(col).Trim(), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A .vdt file read whole: column names and rows of text fields.</summary>
    Public Class VDTFile
        Public colNames As String() = New String() {}
        Public rows As New List(Of VdtRow)

        Public ReadOnly Property nCol As Integer
            Get
                Return colNames.Length
            End Get
        End Property

        ''' <summary>Reads the file; headerOnly stops after the column names.</summary>
        Public Function readVdt(ByVal path As String, ByVal headerOnly As Boolean) As Boolean
            rows.Clear()
            colNames = New String() {}
            If Not File.Exists(path) Then Return False
            Using sr As New StreamReader(path, New UTF8Encoding(False))
                Dim line As String = sr.ReadLine()
                If line Is Nothing Then Return False
                colNames = splitCsv(line)
                If headerOnly Then Return True
                line = sr.ReadLine()
                While line IsNot Nothing
                    If line <> "" Then rows.Add(New VdtRow(splitCsv(line)))
                    line = sr.ReadLine()
                End While
            End Using
            Return True
        End Function

        ''' <summary>The first row whose field col equals text, or Nothing.</summary>
        Public Function searchRowWithString(ByVal col As Integer, ByVal text As String) As VdtRow
            For Each r As VdtRow In rows
                If r.getString(col) = text Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>Splits one CSV line; double-quoted fields may hold commas and doubled quotes.</summary>
        Public Shared Function splitCsv(ByVal line As String) As String()
            Dim fields As New List(Of String)
            Dim sb As New StringBuilder()
            Dim inQuote As Boolean = False
            Dim i As Integer = 0
            While i < line.Length
                Dim c As Char = line(i)
                If inQuote Then
                    If c = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        sb.Append(c)
                        i += 1
                    ElseIf c = """"c Then
                        inQuote = False
                    Else
                        sb.Append(c)
                    End If
                ElseIf c = """"c Then
                    inQuote = True
                ElseIf c = ","c Then
                    fields.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            fields.Add(sb.ToString())
            Return fields.ToArray()
        End Function
    End Class

End Namespace
