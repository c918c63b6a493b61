' Shared helpers that run R scripts through the module-wide m_RUtils instance, recognise a VDT
' file holding R environment identifiers, and copy real VDT files over given paths. m_RUtils must
' be assigned before either script function is called, since both dereference it directly. The VDT
' helpers catch exceptions and report failure as False, while exceptions from script runs
' propagate to the caller.
Option Explicit On

Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.Reflection
Imports VRPCore
Imports RServCommon

Module RModCommon
    Public m_RUtils As RUtils
    Public isForR As Boolean = False

    Public Function runScriptAndGetBool(ByVal script As String) As Boolean
        localProcessing(script)
        ' Only the first element of the returned Boolean vector is used as the answer.
        Return m_RUtils.runScriptAndGetBoolVector(script)(0)
    End Function

    Public Function runScript(ByVal script As String, ByVal rObjName As String, ByVal local As Boolean, Optional ByVal silent As Boolean = False) As Boolean
        m_RUtils.writeScriptForDebug(script)
        If local Then
            localProcessing(script)
        End If
        Dim result As RCallResult = m_RUtils.runScript(script, rObjName, silent)
        ' A Nothing result and an unsuccessful result both map to False.
        If result Is Nothing Then
            Return False
        End If
        If result.Succeeded Then
            Return True
        End If
        Return False
    End Function

    Public Function isRData(ByVal vmsObj As Object, ByVal vdtPath As String,
            Optional ByRef REnvID As Long = 0, Optional ByRef RID As Integer = 0) As Boolean
        Dim vdt As New VDTFile()
        Try
            If Not vdt.readVdt(vdtPath, False) Then
                Return False
            End If

            ' The file must have exactly two columns, with the first named vrpparameter; keys are
            ' searched in column 0 and values read from column 1.
            If Not (vdt.colNames(0) = "vrpparameter" And vdt.nCol = 2) Then
                Return False
            End If

            Dim vr As VdtRow = vdt.searchRowWithString(0, "REnvID")
            If vr Is Nothing Then
                Return False
            End If
            ' ByRef outputs are written as each key is found, so REnvID may already be updated
            ' when RID is missing and False is returned.
            REnvID = vr.getLong(1)
            vr = vdt.searchRowWithString(0, "RID")
            If vr Is Nothing Then
                Return False
            End If
            RID = vr.getInt(1)

            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function

    Public Function getRealVdtPath(ByVal vmsPrjFlow As Object, ByRef vdtPaths() As String) As Boolean
        Dim res As Boolean = False
        Try
            Dim i As Integer
            ' Stops at the first path that fails, leaving earlier entries already copied, so the
            ' array may end up partly processed.
            For i = 0 To vdtPaths.Length - 1
                If Not getRealVdtPath(vmsPrjFlow, vdtPaths(i)) Then
                    GoTo Err
                End If
            Next
        Catch ex As Exception
            GoTo Err
        End Try

        res = True
Err:
        Return res
    End Function

    Public Function getRealVdtPath(ByVal vmsPrjFlow As Object, ByRef vdtPath As String) As Boolean
        Dim res As Boolean = False
        Try
            ' Late-bound call on the flow object; when it returns a different path, that file is
            ' copied over vdtPath with overwrite, so the caller's path is unchanged but now holds
            ' the real content.
            Dim ret As String = vmsPrjFlow.getRealVdtPath(vdtPath)
            If Not ret = vdtPath Then
                File.Copy(ret, vdtPath, True)
            End If
        Catch ex As Exception
            GoTo Err
        End Try

        res = True
Err:
        Return res
    End Function

End Module
