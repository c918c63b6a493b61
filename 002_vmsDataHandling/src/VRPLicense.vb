' Checks the product license by reading the package VERSION and the analytics platform ROOTDIR
' from HKLM registry keys, then calling the CheckPasswd export of vmsTools.dll loaded from that
' root. vrpCheckLicense picks the full or runtime package from a comma-separated list, calls
' vrpCheckPasswd, and maps the result onto the return-code ranges listed below, printing a message
' through the caller's window object.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

'
' VRP ライセンスチェック関連
' 
Module VRPLicense
    ' 返値
    ' 0      ok
    ' 100番台 アプリケーションでの問題
    ' 200番台 システムでの問題
    ' 900番台 開発が想定していないもの

    Private Const PACKAGE_NAME As String = "Visual R Platform"
    Private Const PACKAGE_NAME_RUNTIME As String = "Visual R Platform Runtime"

    Private Const PACKAGE_REGKEY As String = "SOFTWARE\Contoso Labs\Visual R Platform\INFO"
    Private Const PACKAGE_REGKEY_RUNTIME As String = "SOFTWARE\Contoso Labs\Visual R Platform\RUNTIME"

    Private Const VAP_REGKEY As String = "SOFTWARE\Contoso Labs\Visual Analytics Platform\INFO"


    Private Declare Ansi Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByRef dllToLoad As String) As IntPtr
    Private Declare Ansi Function GetProcAddress Lib "kernel32" (ByVal hModule As IntPtr, ByRef procedureName As String) As IntPtr
    Private Declare Ansi Function FreeLibrary Lib "kernel32" (ByVal hModule As IntPtr) As Boolean

    ''' <summary>
    ''' StdCall delegate matching the native export; it receives the major version and the registry
    ''' key being checked.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Private Delegate Function CheckPasswd(ByVal version As String, ByVal path As String) As Integer

    Private Sub showMessage(ByVal msgWindow As Object, ByVal msg As String)
        If Not msg Is Nothing Then
            ' Late-bound call, so msgWindow must expose prtMessage; a Nothing message prints
            ' nothing.
            msgWindow.prtMessage(msg)
        End If
    End Sub

    Private Function vrpCheckPasswdCore(ByVal key As String) As Integer
        Dim hModule As IntPtr
        Dim pFunc As IntPtr

        ' 指定キーが存在するか調べる
        Dim regkey As RegistryKey
        regkey = Registry.LocalMachine.OpenSubKey(key, False)
        If regkey Is Nothing Then
            ' キーが存在しない
            Return -3
        End If
        Dim version As String = DirectCast(regkey.GetValue("VERSION"), String)
        regkey.Close()
        If version Is Nothing OrElse version.Length = 0 Then
            Return -3
        End If
        ' Only the major part is passed on, e.g. a VERSION of 3.2.1 becomes 3.
        If (version.Length > 0) Then
            Dim vv() As String = version.Split("."c)
            version = vv(0)
        End If

        ' Visual Analytics Platform がインストールされているか
        regkey = Registry.LocalMachine.OpenSubKey(VAP_REGKEY, False)
        If regkey Is Nothing Then
            Return -4
        End If

        Dim rootdir As String = DirectCast(regkey.GetValue("ROOTDIR"), String)
        regkey.Close()

        If rootdir Is Nothing OrElse Len(rootdir) = 0 Then
            Return -4
        End If

        ' vmsTools.dll から公開関数を呼ぶ
        Try
            ' The library path is ROOTDIR followed by \Cmd\vmsTools.dll.
            hModule = LoadLibrary(String.Format("{0}\Cmd\vmsTools.dll", rootdir))
            If hModule = IntPtr.Zero Then
                Return -4
            End If
            pFunc = GetProcAddress(hModule, "CheckPasswd")
            If pFunc = IntPtr.Zero Then
                Return -4
            End If
            Dim passwdFunc As CheckPasswd = DirectCast(Marshal.GetDelegateForFunctionPointer(pFunc, GetType(CheckPasswd)), CheckPasswd)
            Return passwdFunc(version, key)
        Finally
            FreeLibrary(hModule)
        End Try

    End Function

    ' 入力  isRuntime = False : 製品版, True : runtime環境 
    Public Function vrpCheckPasswd(ByVal isRuntime As Boolean) As Integer
        Dim key As String

        If isRuntime Then
            key = PACKAGE_REGKEY_RUNTIME
        Else
            key = PACKAGE_REGKEY
        End If

        Return vrpCheckPasswdCore(key)
    End Function

    ' 製品版ライセンスのチェック  safeならば0(ok)を返す
    ' 入力  addonNames : 必要なライセンスオプション
    Public Function vrpCheckLicense(ByVal addonNames As String, ByRef msgWindow As Object) As Integer
        If addonNames Is Nothing Then
            Return 999
        End If

        ' Names are matched exactly with no trimming, so "A, B" leaves a leading space on the
        ' second name.
        Dim addons() As String = addonNames.Split(","c)

        ' -1000 marks that neither package name was listed.
        Dim ret As Integer = -1000

        If Array.IndexOf(addons, PACKAGE_NAME) > -1 Then
            ret = vrpCheckPasswd(False)
        End If
        ' The runtime check runs only when the full-package check was skipped or returned a
        ' negative value, e.g. a list naming both packages where the full check gives -3 falls
        ' back to the runtime key.
        If (ret < 0) And (Array.IndexOf(addons, PACKAGE_NAME_RUNTIME) > -1) Then
            ret = vrpCheckPasswd(True)
        End If

        ' -1000 becomes 101; -3 and -4 (key, VERSION, ROOTDIR or library unavailable) become 201;
        ' -2 and -1 become 202; any non-negative value becomes 0; other negatives fall through to
        ' 999.
        Select Case ret
            Case -1000
                ' パッケージが指定されない
                showMessage(msgWindow, "実行するには" & " Visual R Platform " & "の利用設定が必要です。")
                Return 101
            Case -4, -3
                showMessage(msgWindow, "Visual R Platform " & "のライセンス情報が取得できませんでした。")
                Return 201
            Case -2, -1
                showMessage(msgWindow, "Visual R Platform " & "のライセンス情報が正しくありません。")
                Return 202
            Case Is >= 0
                Return 0
        End Select

        Return 999
    End Function

End Module
