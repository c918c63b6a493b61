' Declares callback delegate signatures for running, name listing, message output, word checks and
' input/output setup, plus a DataType enum whose members serve as plain tags.
Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Cryptography

Public Delegate Sub CallDoExe()
Public Delegate Sub CallGetAllDataNames()
Public Delegate Sub CallPrintMsgToVMS(ByVal strMsg As String)
Public Delegate Function CallRRevWord(ByVal word As String) As Boolean
Public Delegate Function CallRevWord(ByVal word As String) As Boolean

Public Enum DataType
    IsVAP
    IsBD
    IsTable
    IsView
    IsRData
End Enum

Public Delegate Function callSetIO(ByVal nInput As Integer, ByVal inputName() As String, ByVal nOutput As Integer, ByVal outputName() As String) As Boolean
