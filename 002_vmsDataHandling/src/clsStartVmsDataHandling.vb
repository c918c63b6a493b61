' Sets up the plain data-handling process icon for the host, with no R server work. initSet
' registers one changeable input and output, an icon and a help context, and loadObject then opens
' frmDataHandling with the cached icon key. get_sys_proc_def turns the icon's Shift_JIS info file
' into optional sys_proc_opt lines, a sys_proc line and a pruned parameter block. forgetResult
' deletes the icon's vdt files and output folder.
Imports System.IO
Imports BDMCommon
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.Drawing

Public Class clsStartVmsDataHandling
    Inherits clsStartBaseDataHandling
    Public Sub initSet(ByVal vmsObj As Object)

        m_vmsObj = vmsObj
        m_myIconKey = m_vmsObj.getMyIconKey()

        m_iconImageName = "operate_data_handling.ico"
        m_helpContext = "3201"

        m_nInput = 1
        ReDim m_inputName(m_nInput)
        m_inputName(0) = "table"
        m_inputChangeable = True

        m_nOutput = 1
        ReDim m_outputName(m_nOutput)
        m_outputName(0) = "noName"
        m_outputChangeable = True

        ' The host's info-file path is blanked only for the setIOInfo call and then put back
        ' unchanged.
        Dim ifoFile As New String(m_vmsObj.m_ifoFile)
        m_vmsObj.m_ifoFile = ""
        m_vmsObj.setIOInfo(m_nInput, m_inputName, m_inputChangeable, m_nOutput, m_outputName, m_outputChangeable, m_iconImageName, m_helpContext)
        m_vmsObj.m_ifoFile = ifoFile

    End Sub

    Public Function loadObject(ByRef vmsObj As Object) As Boolean
        Dim bRet As Boolean

        m_mainForm = New frmDataHandling()
        m_mainForm.CallSetIO = AddressOf callSetIO

        bRet = m_mainForm.loadObject(vmsObj, m_myIconKey)

        Return bRet
    End Function

    Public Sub getNewPopupMenu(ByRef nMenuList As Integer, ByRef menuList() As Short, ByRef menuCaptionList() As String, ByRef menuVisualFG() As Boolean)

        ' There is only a close entry at index 1, with an empty caption and a hidden flag; index 0
        ' of each 1-based array stays unused.
        nMenuList = 1
        ReDim menuList(nMenuList)
        menuList(1) = 12 'MENU_CLOSE
        '12：閉じる
        ReDim menuCaptionList(nMenuList)
        menuCaptionList(1) = ""
        ReDim menuVisualFG(nMenuList)
        menuVisualFG(1) = False

    End Sub

    ''' <summary>
    ''' Uses the same key choice and the same False-on-exception rule as the R class's method, but
    ''' option lines may come before the sys_proc line in the header.
    ''' </summary>
    Public Function get_sys_proc_def(ByVal the_type As String, ByVal keyStr As String, ByVal captionName As String, ByVal myIfoFile As String, ByRef myHeader As String, ByRef myDetail As String) As Boolean

        Dim myKey As String
        Dim mySr As IO.StreamReader = Nothing

        Dim ODBC As String
        Dim myInputTables As String
        Dim myOutputTables As String
        Dim i As Integer

        ODBC = ""
        myInputTables = ""
        Dim myOutputFolder As String = ""
        myOutputTables = ""

        Try
            myHeader = ""
            myDetail = ""

            If the_type = "detail" Then
                myKey = keyStr
            Else
                myKey = quote(captionName)
            End If

            mySr = New IO.StreamReader(myIfoFile, System.Text.Encoding.GetEncoding("shift_jis"))

            Dim myAllInfo As String = mySr.ReadToEnd

            myOutputFolder = readInfoStrMsg(myAllInfo, "出力フォルダ")
            If myOutputFolder <> "" Then
                ' The output folder option is written already commented out with "//", so the
                ' header shows the quoted folder without setting it as an option.
                myHeader = myHeader & "//sys_proc_opt(" & myKey & ",""outputFolder""," & quote(myOutputFolder) & ");" & vbNewLine
            End If

            ODBC = readInfoStrMsg(myAllInfo, "ODBC")
            If ODBC <> "" Then
                ' When an ODBC entry exists, user id and password options are emitted with nothing
                ' after "User ID=" and "Password=".
                myHeader = myHeader & "sys_proc_opt(" & myKey & ",""id"",""User ID=""); // ユーザ名" & vbNewLine
                myHeader = myHeader & "sys_proc_opt(" & myKey & ",""pswd"",""Password=""); // パスワード" & vbNewLine
            End If

            myInputTables = readInfoStrMsg(myAllInfo, "入力テーブル名")
            myOutputTables = readInfoStrMsg(myAllInfo, "出力テーブル名")
            ' Output names are rewritten as in the R class, e.g. "a,b" becomes ",?a,?b," before
            ' deleteEndDelm.
            If myOutputTables <> "" Then
                Dim outputs() As String
                outputs = Split(myOutputTables, ",")
                myOutputTables = ","
                For i = 0 To outputs.Count - 1
                    myOutputTables = myOutputTables & "?" & outputs(i) & ","
                Next
                myOutputTables = deleteEndDelm(myOutputTables, ",")
            End If

            myHeader = myHeader & "sys_proc(" & myKey
            If myInputTables <> "" Then
                myHeader = myHeader & "," & myInputTables
            End If
            myHeader = myHeader & myOutputTables & "); //" & captionName

            If the_type = "detail" Then

                myDetail = "##======== Parameter for Process Icon ========" & vbNewLine
                myAllInfo = System.Text.RegularExpressions.Regex.Replace(myAllInfo, "^key=1(?=\r?$)", "key=" & myKey, System.Text.RegularExpressions.RegexOptions.Multiline)
                myAllInfo = replaceLine(myAllInfo, "icon_name", captionName)
                myAllInfo = replaceLine(myAllInfo, "memo", captionName)
                ' Database, output-folder and deleted-table settings are removed from the
                ' parameter block, even though the ODBC and folder entries were already used for
                ' the header above.
                myAllInfo = deleteLine(myAllInfo, "出力データ形式")
                myAllInfo = deleteLine(myAllInfo, "選択DBテーブル名")
                myAllInfo = deleteLine(myAllInfo, "ODBC")
                myAllInfo = deleteLine(myAllInfo, "出力DBテーブル名")
                myAllInfo = deleteLine(myAllInfo, "出力DBビュー名")
                myAllInfo = deleteLine(myAllInfo, "出力フォルダ指定方法")
                myAllInfo = deleteLine(myAllInfo, "出力フォルダ")
                myAllInfo = deleteLine(myAllInfo, "削除テーブル名")
                myDetail = myDetail & myAllInfo
            End If

        Catch ex As Exception
            Return False
        Finally
            If Not mySr Is Nothing Then
                mySr.Close()
            End If
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Overridable, so a subclass can replace the cleanup. It returns early without an output vdt
    ''' or info file, and any exception is swallowed by the empty Catch.
    ''' </summary>
    Public Overridable Sub forgetResult(ByVal vmsObj As Object)
        Dim outputFolder As String = ""

        Try
            If VAPCommon.existOutputVdt(vmsObj) = False Then Return
            Dim myInfoFile As String = vmsObj.getMyInfoFile()
            If myInfoFile Is Nothing Then Return
            Dim childInfoFileName As String = Path.GetFileName(myInfoFile)
            ' Matches files named like the info file up to its first dot, e.g. "proc12.ifo" gives
            ' "proc12.*.vdt", in all subfolders.
            childInfoFileName = childInfoFileName.Substring(0, childInfoFileName.IndexOf(".")) & ".*.vdt"

            Dim childDirName As String = Path.GetDirectoryName(myInfoFile)
            Dim vdtFiles() As String = Directory.GetFiles(childDirName, childInfoFileName, SearchOption.AllDirectories)

            'Previous vdt file has been deleted already
            If (vdtFiles.Length > 0) Then

                For Each tmpFile As String In vdtFiles
                    File.Delete(tmpFile)
                Next
            End If

            ' The folder named by the 出力フォルダ entry is deleted with all its contents, but only when
            ' readInfoMsg succeeds and gives a non-empty path.
            If vmsObj.readInfoMsg("出力フォルダ", outputFolder) AndAlso outputFolder <> "" Then
                Directory.Delete(outputFolder, True)
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
