' Sets up an R-side data-handling process icon for a host object that is passed around late-bound.
' initSet must run first, because it caches the host and the icon key that loadObject later hands
' to the shared frmDataHandling form. The popup menu and RunMenu together offer exporting the
' project flow as an R script. get_sys_proc_def turns the icon's Shift_JIS info file into script
' text. forgetResult removes the icon's vdt and RData files and the matching R server object.
Imports System.IO
Imports BDMCommon
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.Drawing

Public Class clsStartRDataHandling
     Inherits clsStartBaseDataHandling

    Public Sub initSet(ByVal vmsObj As Object)

        m_vmsObj = vmsObj
        m_myIconKey = m_vmsObj.getMyIconKey()

        m_iconImageName = "VRP_operate_data_handling.ico"
        m_helpContext = "9108"

        m_nInput = 1
        ReDim m_inputName(m_nInput)
        m_inputName(0) = "table"
        m_inputChangeable = True

        m_nOutput = 1
        ReDim m_outputName(m_nOutput)
        m_outputName(0) = "noName"
        m_outputChangeable = True

        ' The host's info-file path is copied, blanked while setIOInfo_v2 runs, and then restored,
        ' so the host keeps the same path after registration.
        Dim ifoFile As New String(m_vmsObj.m_ifoFile)
        m_vmsObj.m_ifoFile = ""
        m_helpFile = vmsObj.systemRoot & "\help\Visual R Platform\VRPHELP.chm"
        m_vmsObj.setIOInfo_v2(m_nInput, m_inputName, m_inputChangeable, m_nOutput, m_outputName, m_outputChangeable, m_iconImageName, m_helpContext, m_helpFile)
        m_vmsObj.m_ifoFile = ifoFile

    End Sub

    Public Function loadObject(ByRef vmsObj As Object) As Boolean
        Dim bRet As Boolean

        ' isForR is set before the form is built and loaded, unlike the non-R class's loadObject,
        ' which leaves it untouched.
        isForR = True
        m_mainForm = New frmDataHandling()
        m_mainForm.CallSetIO = AddressOf callSetIO

        bRet = m_mainForm.loadObject(vmsObj, m_myIconKey)

        Return bRet
    End Function

    Public Function checkLicense(ByVal addonNames As String, ByRef msgWindow As Object) As Integer
        Dim ret As Integer
        ret = VRPLicense.vrpCheckLicense(addonNames, msgWindow)
        Return ret
    End Function

    Public Sub getNewPopupMenu(ByRef nMenuList As Integer, ByRef menuList() As Short, ByRef menuCaptionList() As String, ByRef menuVisualFG() As Boolean)

        ' Menu arrays are 1-based, and ReDim to nMenuList leaves index 0 unused. Entry 1 is the
        ' visible R export item; entry 2 is close, with an empty caption and a hidden flag.
        nMenuList = 2
        ReDim menuList(nMenuList)
        menuList(1) = 17 'MENU_TUSIN_FLOW_R
        menuList(2) = 12 'MENU_CLOSE
        '12：閉じる
        ReDim menuCaptionList(nMenuList)
        menuCaptionList(1) = "Rソースエクスポート"
        menuCaptionList(2) = ""
        ReDim menuVisualFG(nMenuList)
        menuVisualFG(1) = True
        menuVisualFG(2) = False

    End Sub

    Public Function RunMenu(ByVal Caption As String) As Boolean

        ' The caption must match menuCaptionList(1) exactly, since that text is the only link
        ' between the menu entry and this branch.
        If Caption = "Rソースエクスポート" Then
            Dim RSourceDirPath As String
            Dim vrpNetwork As VRPCore.VRPNetwork

            vrpNetwork = New VRPCore.VRPNetwork()
            RSourceDirPath = ""

            If vrpNetwork.ExportPrjFlowToRScript(m_vmsObj, RSourceDirPath) Then
                ' エクスポート成功.
                m_vmsObj.printMsgToVMS(String.Format("Rスクリプトが({0})にエクスポートされました", RSourceDirPath))
            End If
        End If

        ' True is returned for every caption, whether or not the export succeeds. Only a
        ' successful export prints a message, showing whatever path the export left in
        ' RSourceDirPath.
        Return True

    End Function

    ''' <summary>
    ''' Builds the script text for one icon. For "detail" the given key is used as is, and any other
    ''' type uses the quoted caption. Returns False if reading or parsing throws.
    ''' </summary>
    Public Function get_sys_proc_def(ByVal the_type As String, ByVal keyStr As String, ByVal captionName As String, ByVal myIfoFile As String, ByRef myHeader As String, ByRef myDetail As String) As Boolean

        Dim myKey As String
        Dim mySr As IO.StreamReader = Nothing

        Dim myInputTables As String
        Dim myOutputTables As String
        Dim i As Integer

        myInputTables = ""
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

            myInputTables = readInfoStrMsg(myAllInfo, "入力テーブル名")
            myOutputTables = readInfoStrMsg(myAllInfo, "出力テーブル名")

            If myOutputTables <> "" Then
                Dim outputs() As String
                outputs = Split(myOutputTables, ",")
                ' Each output name gets a "?" prefix and the list a leading comma, e.g. "a,b"
                ' becomes ",?a,?b," before deleteEndDelm is applied for the trailing comma.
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
            ' With inputs "t1" and outputs "a,b" the header reads sys_proc(key,t1,?a,?b);
            ' //caption, and with neither it is sys_proc(key); //caption.
            myHeader = myHeader & myOutputTables & "); //" & captionName

            If the_type = "detail" Then

                myDetail = "##======== Parameter for Process Icon ========" & vbNewLine
                ' Only a whole "key=1" line is replaced, not the text inside longer values such
                ' as "key=12".
                myAllInfo = System.Text.RegularExpressions.Regex.Replace(myAllInfo, "^key=1(?=\r?$)", "key=" & myKey, System.Text.RegularExpressions.RegexOptions.Multiline)
                myAllInfo = replaceLine(myAllInfo, "icon_name", captionName)
                myAllInfo = replaceLine(myAllInfo, "memo", captionName)
                myDetail = myDetail & myAllInfo
            End If

        Catch ex As Exception
            ' myHeader and myDetail are then empty or partly built.
            Return False
        Finally
            If Not mySr Is Nothing Then
                mySr.Close()
            End If
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Clears this icon's results, and nothing happens unless the host reports an output vdt and an
    ''' info file path. Any exception, including a file name without a dot where IndexOf gives -1,
    ''' is swallowed by the empty Catch.
    ''' </summary>
    Public Sub forgetResult(ByVal vmsObj As Object)
        Try
            If VAPCommon.existOutputVdt(vmsObj) = False Then Return
            Dim myInfoFile As String = vmsObj.getMyInfoFile()
            If myInfoFile Is Nothing Then Return
            Dim childInfoFileName As String = Path.GetFileName(myInfoFile)
            ' Files are matched on the info file name up to its first dot, e.g. "proc12.ifo" gives
            ' "proc12.*.vdt", searched in all subfolders.
            childInfoFileName = childInfoFileName.Substring(0, childInfoFileName.IndexOf(".")) & ".*.vdt"

            Dim childDirName As String = Path.GetDirectoryName(myInfoFile)
            Dim vdtFiles() As String = Directory.GetFiles(childDirName, childInfoFileName, SearchOption.AllDirectories)

            'Previous vdt file has been deleted already
            If (vdtFiles.Length > 0) Then
                Dim myRData As String
                Dim seq As Long
                Dim subSeq As Integer
                ' Only the first vdt file is checked, and it yields the seq and subSeq that locate
                ' the R object, named "vrp" plus subSeq.
                If isRData(vmsObj, vdtFiles(0), seq, subSeq) = False Then GoTo DelVdt

                m_RUtils = New VRPCore.RUtils(vmsObj)
                ' On setup failure the R object stays, but the vdt and RData files are still deleted.
                If Not m_RUtils.setupRSrvCh() Then
                    VRPCore.VRPLog.file.errLn("setupRSrvCh failed")
                    GoTo DelVdt
                End If

                ' A connection is tried only when RUtils is not already connected. Failure shows a
                ' message box and skips to deleting files.
                If Not m_RUtils.connected AndAlso Not m_RUtils.connectRServerAlways(vmsObj.systemCmd.ToString(), vmsObj.systemUserRoot.ToString()) Then
                    MsgBox("[ERROR] Failed to connect to RServer", MsgBoxStyle.Exclamation)
                    GoTo DelVdt
                End If

                If Not m_RUtils.RObjExists(seq, subSeq, "") Then GoTo DelVdt

                myRData = "vrp" & subSeq.ToString()
                Dim script As String = ModRScript.getRemoveObjScript(myRData)
                If Not runScript(script, myRData, False, False) Then
                    vmsObj.printMsgToVMS("Rオブジェクトの削除に失敗しました")
                End If
DelVdt:
                ' Reached both by the normal path and by every GoTo above, so all matched vdt
                ' files are deleted whatever happened on the R side.
                For Each tmpFile As String In vdtFiles
                    File.Delete(tmpFile)
                Next
            End If

            'Delete RData
            ReDim vdtFiles(0)
            ' The pattern still holds the ".*.vdt" built earlier, so cutting at the first dot
            ' again gives, e.g., "proc12.*.RData". This runs even when no vdt file was found.
            childInfoFileName = childInfoFileName.Substring(0, childInfoFileName.IndexOf(".")) & ".*.RData"
            vdtFiles = Directory.GetFiles(childDirName, childInfoFileName, SearchOption.AllDirectories)

            For Each tmpFile As String In vdtFiles
                File.Delete(tmpFile)
            Next

        Catch ex As Exception

        End Try
    End Sub


End Class
