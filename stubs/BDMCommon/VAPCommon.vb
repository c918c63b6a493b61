' Stand-in for the maker's BDMCommon library: module VAPCommon.
Imports System.IO

Namespace BDMCommon

    Public Module VAPCommon

        ''' <summary>
        ''' Whether this icon already has output data files: files named like its info file up to
        ''' the first dot, then ".*.vdt" (vdmNode12.name.ifo gives vdmNode12.*.vdt), beside it.
        ''' </summary>
        Public Function existOutputVdt(ByVal vmsObj As Object) As Boolean
            Dim infoFile As String = CStr(vmsObj.getMyInfoFile())
            If String.IsNullOrEmpty(infoFile) Then Return False
            Dim dir As String = Path.GetDirectoryName(infoFile)
            If Not Directory.Exists(dir) Then Return False
            Dim name As String = Path.GetFileName(infoFile)
            Dim dot As Integer = name.IndexOf(".")
            If dot < 0 Then Return False
            Return Directory.GetFiles(dir, name.Substring(0, dot) & ".*.vdt").Length > 0
        End Function

    End Module

End Namespace
