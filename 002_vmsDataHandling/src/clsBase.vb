' Serves as the base for operations that build scripts for the active data. It holds the script
' builder, R utilities and callbacks that setInitialize supplies, and subclasses override the
' parameter and makeScriptFile hooks, whose base versions return True. makeScriptFile picks the
' hook from the active data's type. checkResultName checks a result name against the tree,
' existing data and reserved words, and records in OverwriteResult which tree entries the user
' agreed to overwrite. For binary-data scripts, getProCondScriptBD and getEndCondScriptBD wrap a
' caller-written procedure body, and getAutoName proposes the next unused name.
Imports Microsoft.VisualBasic
Imports VRPCore.ClassUtils

Public Class clsBase
  Protected m_dbScript As clsDBScript
  Protected RU As VRPCore.RUtils
  ''' <summary>
  ''' Display labels for column types, with index 0 left empty so the first real label sits at index
  ''' 1.
  ''' </summary>
  Protected strColType As String() = {"", "文字列", "整数", "実数"}
  ''' <summary>
  ''' ベクトルを区切る記号
  ''' </summary>
  ''' <remarks></remarks>
  Protected ifoJoinDelm As String = ","

  ''' <summary>
  ''' Holds the node names the user agreed to overwrite in the latest checkResultName call, and is
  ''' emptied again if the user cancels. The property exposes it as Object.
  ''' </summary>
  Protected m_overwriteResult As String()
  Public ReadOnly Property OverwriteResult As Object
    Get
      Return m_overwriteResult
    End Get
  End Property

  '最後に使われた番号が何番目か調べてその次の番号をつくる
  Protected Function getAutoName(ByVal kind As String, _
                                  ByRef idx As Integer, _
                                  Optional ByVal owIdx As Boolean = False) As String

    ' Starting from idx, tries kind & idx, then kind & idx+1 and so on, until the candidate is not
    ' among existing names that begin with kind. For example, kind "work" and idx 1, with work1
    ' and work2 present, yields work3. idx is updated to the number used only when owIdx is True,
    ' so callers can continue from there.
    Dim ss As New ArrayList
    Dim i As Integer = idx
    Dim strName As String = kind & i.ToString
    Dim name As String

    ' Fills the shared name list only if it has not been loaded yet, so names created after that
    ' load are not seen here.
    getAllDataNames()
    For Each name In AllDataNames
      If name Like kind & "*" Then
        ss.Add(name)
      End If
    Next

    ss.Sort()

    While ss.IndexOf(strName) >= 0
      i = i + 1
      strName = kind & i.ToString
    End While
    If owIdx = True Then idx = i

    Return strName
  End Function
  ''' <summary>
  ''' Opens the procedure that runs on each input file; the caller appends the body that turns table
  ''' into result, then calls getEndCondScriptBD to close it. In parallel mode the procedure
  ''' receives a table rather than a path, so the path is taken from its first cell.
  ''' </summary>
  Protected Sub getProCondScriptBD(ByRef script As String)
    script &= "myFunction = procedure( inputFilePath, outputFolder, &outputFilePath ) {" + vbCrLf
    If NParallel >= 2 Then
      script &= "   inputFilePath = cell( inputFilePath, 1, 1 );" + vbCrLf
    End If
    script &= "   inputFilePath.split = split.path( inputFilePath );" + vbCrLf
    script &= "   outputFilePath = paste( outputFolder, inputFilePath.split(2), sep=""\"" );" + vbCrLf
    script &= "   table = read_binary( inputFilePath );" + vbCrLf
  End Sub

  ''' <summary>
  ''' Closes the procedure, appends outputScript, then makes outputFolder1 if needed and deletes old
  ''' data.*.vdt files from it before any input is processed. The surviving output paths land in the
  ''' vdtFiles column of strWork. outputFolder1, table, nparallel and filePathList are not defined
  ''' here, so they must already exist in the script.
  ''' </summary>
  Protected Sub getEndCondScriptBD(ByVal strWork As String, ByVal outputScript As String, ByRef script As String)
    ' A file is written only when result has rows; otherwise the returned path is empty, and the
    ' sel at the end drops it.
    script &= "   if( nrow( result ) > 0 ){ dump_to_file( result, outputFilePath ); } else { outputFilePath = """"; }" + vbCrLf
    script &= "}" + vbCrLf
    script &= outputScript

    script &= "if( folder_exist( outputFolder1 ) == 0 ) { make_folder(outputFolder1); }" + vbCrLf
    script &= "delete_file( dirp( outputFolder1, ""data.*.vdt"") );" + vbCrLf

    ' The serial branch loops over the rows of table, one input path per row, and collects the
    ' returned paths with rbind. For example, three inputs where the second yields no rows give
    ' p1, "", p3, and vdtFiles keeps only p1 and p3.
    If NParallel = 1 Then
      script &= "result = {};" + vbCrLf
      script &= "for(r in {1:nrow(table)}) {" + vbCrLf
      script &= "   inputFilePath = cell( table, 1, r );" + vbCrLf
      script &= "   myFunction( inputFilePath, outputFolder1, ?outputFilePath );" + vbCrLf
      script &= "   result = rbind( result, outputFilePath );" + vbCrLf
      script &= "}" + vbCrLf
      script &= strWork + "( ""vdtFiles"" ) = sel( result(1)!="""", result(1) );" + vbCrLf
    Else
      'In parallel
      script &= "procedure_in_parallel( nparallel, ""myFunction"", filePathList, outputFolder1, ?" & strWork & " );" + vbCrLf
      ' The parallel results in strWork are combined with rbind, and then empty paths are dropped
      ' as in the serial branch.
      script &= strWork & " = rbind( " & strWork & " );" + vbCrLf
      script &= strWork & "( ""vdtFiles"" ) = sel( " & strWork & "(1)!="""", " & strWork & "(1) );" + vbCrLf
    End If
  End Sub

  Public Sub New()

  End Sub

  Public CallPrintMsgToVMS As CallPrintMsgToVMS
  Public CallGetAllDataNames As CallGetAllDataNames
  Public CallDoExe As CallDoExe
  Public CallRevWord As CallRevWord
  Public CallRRevWord As CallRRevWord
  Public TabIndex As Integer
  Public OutputVdtCheck As System.Windows.Forms.CheckBox
  Public DBTypeCombo As System.Windows.Forms.ComboBox
  Public frmConfirmResult As frmConfirmResult


  ''' <summary>
  ''' Wires the script builder and callbacks. This overload leaves RU and CallRRevWord untouched;
  ''' the overload below sets them too.
  ''' </summary>
  Public Overridable Sub setInitialize(ByVal dbScript As clsDBScript, _
                                       ByVal callPrint As CallPrintMsgToVMS, _
                                       ByVal callAllDataNames As CallGetAllDataNames, _
                                       ByVal callExe As CallDoExe, _
                                       ByVal callRevW As CallRevWord)
    m_dbScript = dbScript
    Me.CallPrintMsgToVMS = callPrint
    Me.CallGetAllDataNames = callAllDataNames
    Me.CallDoExe = callExe
    Me.CallRevWord = callRevW

  End Sub
  Public Overridable Sub setInitialize(ByVal dbScript As clsDBScript, _
                                       ByVal rutils As VRPCore.RUtils, _
                                       ByVal callPrint As CallPrintMsgToVMS, _
                                       ByVal callAllDataNames As CallGetAllDataNames, _
                                       ByVal callExe As CallDoExe, _
                                       ByVal callRevW As CallRevWord, _
                                       ByVal callRRevW As CallRRevWord)
    m_dbScript = dbScript
    RU = rutils
    Me.CallPrintMsgToVMS = callPrint
    Me.CallGetAllDataNames = callAllDataNames
    Me.CallDoExe = callExe
    Me.CallRevWord = callRevW
    Me.CallRRevWord = callRRevW

  End Sub
  ''' <summary>
  ''' Loads the shared vmsDataHandling.AllDataNames through the callback only while it is still
  ''' Nothing, whereas checkResultName calls the callback every time.
  ''' </summary>
  Public Sub getAllDataNames()
    If vmsDataHandling.AllDataNames Is Nothing Then
      Me.CallGetAllDataNames()
    End If
  End Sub

  ''' <summary>
  ''' Hooks for subclasses; the base versions do nothing or accept any parameter by returning True.
  ''' </summary>
  Public Overridable Sub setInfo()
  End Sub

  Public Overridable Function setParameter(ByVal param As String) As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function
  Public Overridable Function checkParameter(ByVal param As String) As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function
  ''' <summary>
  ''' クラスを用いてスクリプトの作成を行う
  ''' </summary>
  ''' <param name="outputTable">出力テーブル、出力するデータ名</param>
  ''' <param name="script">実行スクリプト</param>
  ''' <param name="gui">復元スクリプト</param>
  ''' <param name="msg">エラー時のメッセージ</param>
  ''' <param name="outputDB">データベースへの出力時出力先のDBコード</param>
  ''' <returns>True: スクリプトの作成を行った、False: スクリプトの作成を行わなかった</returns>
  ''' <remarks></remarks>
  Public Function makeScriptFile(ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                                 ByRef script As ArrayList, _
                                 ByRef gui As String, _
                                 ByRef msg As String, _
                                 ByVal outputDB As Integer, _
                                 ByVal outputVdt As Boolean) As Boolean
    ' Dispatches on the active data's type. Any other type reaches End Function and returns False,
    ' the Boolean default, meaning no script was made. outputDB and outputVdt are passed on only
    ' for tables and views.
    Select Case vmsDataHandling.ActiveDataInfo.Type
      Case DataType.IsVAP
        Return makeScriptFileVAP(outputTable, script, gui, msg)
      Case DataType.IsBD
        Return makeScriptFileBD(outputTable, script, gui, msg)
      Case DataType.IsTable, DataType.IsView
        Return makeScriptFileDB(outputTable, script, gui, msg, outputDB, outputVdt)
      Case Else

    End Select
  End Function
  ''' <summary>
  ''' The base versions produce no script but still report True, so a subclass that does not
  ''' override one appears to succeed.
  ''' </summary>
  Public Overridable Function makeScriptFileRData( _
                              ByVal rObjName As String, _
                              ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                              ByRef scriptList As ArrayList, _
                              ByRef gui As String, _
                              ByRef msg As String) As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function

  Public Overridable Function makeScriptFileBD( _
                              ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                              ByRef scriptList As ArrayList, _
                              ByRef gui As String, _
                              ByRef msg As String) As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function
  Public Overridable Function makeScriptFileDB( _
                              ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                              ByRef scriptList As ArrayList, _
                              ByRef gui As String, _
                              ByRef msg As String, _
                              ByVal outputDB As Integer, _
                              ByVal outputVdt As Boolean) As Boolean

    Dim ret As Boolean = True
    Return ret
  End Function


  Public Overridable Function makeScriptFileVAP(ByRef outputTable As Collections.Specialized.OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function
  ''' <summary>
  ''' スクリプトの作成を行う
  ''' </summary>
  ''' <returns>True: スクリプトの作成を行った、False: スクリプトの作成を行わなかった</returns>
  ''' <remarks></remarks>
  Public Overridable Function checkParameter() As Boolean
    Dim ret As Boolean = True
    Return ret
  End Function

  ''' <summary>
  ''' Returns True and sets resultname to the name as typed only when the name is well formed, is
  ''' not taken by data outside the tree, has been confirmed for overwrite if it names a tree entry,
  ''' and is not reserved. Any exception returns False without a message, including Hashtable.Add
  ''' throwing when two child nodes share the same text.
  ''' </summary>
  Public Function checkResultName(ByVal name As String, ByRef resultname As String) As Boolean

    Dim msg As String = ""
    Dim strUserId As String = ""
    Dim strDB As String = ""
    Dim strPassword As String = ""
    Dim strDBType As String = ""
    Dim name_ As String = name
    Try
      If isGoodName(name, msg) = False Then
        If msg = "" Then
          msg = "結果名を入力してください。"
        End If
        MsgBoxExclaModal(msg)
        Return False
      End If
      '既存データのチェック
      Me.CallGetAllDataNames()
      '上書きチェック
      Dim result As DialogResult
      Dim resultList As New ArrayList
      Dim resultingroup As New ArrayList
      Dim Table_Derivation As Hashtable
      Dim node As TreeNode
      Dim AllDataName As String
      Dim arIsExistFile As String()
      Dim strMessage As String

      'ツリービューの名称を格納
      Table_Derivation = New Hashtable()
      ' Maps each child node's display text to its node name under the active data's node; only
      ' these entries can be offered for overwrite.
      For Each node In ActiveDataInfo.Node.Nodes
        Table_Derivation.Add(node.Text, node.Name)
      Next
      ' For Oracle or HDB connections the name is uppercased before matching, so result1 is
      ' compared as RESULT1.
      m_dbScript.getDBInfo(strDB, strUserId, strPassword, strDBType)
      If strDB IsNot Nothing Then
        If strDBType.IndexOf("Oracle") >= 0 Or strDBType.IndexOf("HDB") >= 0 Then
          name = name.ToUpper
        End If
      End If
      '上書き -----------------------------------
      If Table_Derivation.ContainsKey(name) Then
        resultingroup.Add(Table_Derivation(name))
      End If
      For Each AllDataName In AllDataNames
        If AllDataName = Nothing Then Continue For
        If StrComp(name, AllDataName) = 0 Then
          If Table_Derivation.ContainsKey(AllDataName) = False Then
            'ツリーにない書き込み先のデータが存在？
            resultList.Add(AllDataName)
          End If
        End If
      Next

      ' Cleared here so that only this call's confirmed names remain; a cancel clears it again.
      ReDim m_overwriteResult(-1)
      If resultingroup.Count > 0 Then
        m_overwriteResult = resultingroup.ToArray(GetType(String))
        result = frmConfirmResult.ShowDialog(m_overwriteResult)
        If result = Windows.Forms.DialogResult.Cancel Then
          ReDim m_overwriteResult(-1)
          Return False
        End If
      End If

      If resultList.Count > 0 Then
        arIsExistFile = resultList.ToArray(GetType(String))
        strMessage = String.Join(", ", arIsExistFile)
        MsgBoxExclaModal( _
          "結果名" & vbCrLf & vbCrLf & "   " & strMessage & vbCrLf & vbCrLf & _
          "は既に存在しています。結果名を変更して実行してください。")
        Return False
      End If

      '予約語をチェック
      name = name_
      ' Reserved words are checked against the name as typed, not the uppercased form, and the
      ' typed form is what resultname returns. Table and view names are checked with CallRevWord,
      ' and R data names with CallRRevWord plus the fixed name VRPOriginalInput.
      If (vmsDataHandling.ActiveDataInfo.Type = DataType.IsTable _
         Or vmsDataHandling.ActiveDataInfo.Type = DataType.IsView) _
          And CallRevWord(name) = True Then
        MsgBoxExclaModal("結果名「" & name & "」は予約語のため使用できません。")
        Return False
      End If
      If vmsDataHandling.ActiveDataInfo.Type = DataType.IsRData _
          AndAlso (CallRRevWord(name) = True _
                   Or StrComp(name, "VRPOriginalInput") = 0) Then
        MsgBoxExclaModal("結果名「" & name & "」は予約語のため使用できません。")
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try

    resultname = name
    Return True

  End Function

  ''' <summary>
  ''' Hook for subclasses; it does nothing in the base class.
  ''' </summary>
  Public Overridable Sub IncrProductNumber()
  End Sub
End Class
