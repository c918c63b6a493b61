' Stand-in for the maker's BDMCommon library: module BDMCommon (big-data file lists and the
' parallel-count control). Big data is a list of host data files; their column info and strings
' are read through the host object (late-bound).
Imports System.Windows.Forms

Namespace BDMCommon

    Public Module BDMCommon

        ''' <summary>
        ''' Columns of the big data (from the first file) and rows summed over its files, through the
        ''' host's getDataSheetInfoByFileName. With readAll False only the first file is read. A file
        ''' that cannot be read, or whose column count differs from the first, gives False.
        ''' </summary>
        Public Function getBigDataColInfo(ByVal vmsObj As Object, ByVal files() As String,
                                          ByRef nCol As Integer, ByRef nRow As Integer,
                                          ByRef colNames() As String, ByRef colTypes() As Short,
                                          ByVal readAll As Boolean) As Boolean
            Dim first As Boolean = True
            nCol = 0
            nRow = 0
            For Each f As String In files
                If String.IsNullOrEmpty(f) Then Continue For
                Dim r As Integer = 0, c As Integer = 0
                Dim names() As String = {""}
                Dim types() As Short = {0}
                If Not vmsObj.getDataSheetInfoByFileName(f, r, c, names, types) Then Return False
                If first Then
                    nCol = c
                    colNames = names
                    colTypes = types
                    first = False
                ElseIf c <> nCol Then
                    Return False
                End If
                nRow += r
                If Not readAll Then Exit For
            Next
            Return Not first
        End Function

        ''' <summary>
        ''' Distinct strings of column colIdx over the files, in the order found, at most maxCount,
        ''' through the host's getColStrInfo on each file.
        ''' </summary>
        Public Sub getBigDataColStrInfo(ByVal vmsObj As Object, ByVal files() As String,
                                        ByVal colIdx As Integer, ByVal maxCount As Integer,
                                        ByRef strs() As String)
            Dim found As New List(Of String)
            For Each f As String In files
                If String.IsNullOrEmpty(f) Then Continue For
                Dim one() As String = {""}
                vmsObj.getColStrInfo(f, colIdx, maxCount, one)
                If one Is Nothing Then Continue For
                For Each s As String In one
                    If found.Count >= maxCount Then Exit For
                    If s IsNot Nothing AndAlso Not found.Contains(s) Then found.Add(s)
                Next
                If found.Count >= maxCount Then Exit For
            Next
            strs = found.ToArray()
        End Sub

        ''' <summary>
        ''' The parallel count runs from 1 to the machine's processor count. The control shows n
        ''' when it is in that range, else the processor count.
        ''' </summary>
        Public Function setNParallel(ByVal vmsObj As Object, ByVal upDown As NumericUpDown,
                                     ByVal n As Integer) As Boolean
            Dim max As Integer = Environment.ProcessorCount
            upDown.Minimum = 1
            upDown.Maximum = max
            upDown.Value = If(n >= 1 AndAlso n <= max, n, max)
            Return True
        End Function

    End Module

End Namespace
