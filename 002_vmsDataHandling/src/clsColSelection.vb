' Builds a column-selection step: it lists the active data sheet's columns in a check grid, lets
' the user pick which ones to keep, and turns the picks into script text for R, big-data, database
' and VAP targets. setInfo must fill the grid before the other methods run, because setParameter
' and every script builder work only on rows already in colSelGrid. Each makeScriptFile method
' writes a gui text of key=value lines (結果, 列名, and for some targets 並列実行数, バイナリ出力, 出力形式), and
' setParameter parses those same keys to restore the grid. Each builder adds the new data name to
' outputTable and appends its script to scriptList. The two mouse handlers change only the check
' column.
Imports System.Windows.Forms

Imports VRPCore

Public Class clsColSelection
'データマート用
    Inherits clsBase
#Region "宣言"
    ''' <summary>
    ''' Base name for the proposed result name when not in R mode.
    ''' </summary>
    Private clsName As String = "列選択"                 'クラス名
    ''' <summary>
    ''' Used instead of clsName as the auto-name base when isForR is set.
    ''' </summary>
    Private RClsName As String = "ColSel" 'RVisProcフォルダ内のファイル名
    ''' <summary>
    ''' Index handed to getAutoName along with the base name when proposing a result name.
    ''' </summary>
    Private clsNameIdx As Integer = 1                    '自動名生成のためのindex
    ''' <summary>
    ''' Code outside setInfo reads this grid by position, with column 0 as the check box and column
    ''' 1 as the column name, so the grid's column order must keep those two first.
    ''' </summary>
    Public colSelGrid As DataGridView
    Public resultNameText As TextBox
#End Region

    ''' <summary>
    ''' Event source for the CellClick and CellMouseDown handlers; the handlers themselves read and
    ''' write colSelGrid, not this field or the sender.
    ''' </summary>
    Friend WithEvents ColSel_DataGrid As System.Windows.Forms.DataGridView

#Region "初期化関連(共通)"
    ''' <summary>
    ''' 初期化処理(共通)
    ''' </summary>
    ''' <param name="dbScript">DB</param>
    ''' <remarks></remarks>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord)
        ' The base setup runs first, then the grid is emptied; rows only come back when setInfo
        ' runs.
        MyBase.setInitialize(dbScript, callPrint, callAllData, callExe, callRevWord)

        colSelGrid.Rows.Clear()

        TabIndex = 1
    End Sub
    ''' <summary>
    ''' 初期化処理(共通)
    ''' </summary>
    ''' <param name="dbScript"></param>
    ''' <param name="rutils"></param>
    ''' <param name="callPrint">Log出力?</param>
    ''' <param name="callAllData"></param>
    ''' <param name="callExe">実行</param>
    ''' <param name="callRevWord"></param>
    ''' <param name="callRRevWord"></param>
    ''' <remarks></remarks>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal rutils As VRPCore.RUtils, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord, ByVal callRRevWord As CallRRevWord)
        ' Same as the other overload, for the variant that also receives R utilities.
        MyBase.setInitialize(dbScript, rutils, callPrint, callAllData, callExe, callRevWord, callRRevWord)

        colSelGrid.Rows.Clear()

        TabIndex = 1
    End Sub

#End Region

#Region "初期設定"
    ''' <summary>
    ''' 初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub setInfo()
		' Rebuilds the grid from the active data sheet with every column checked, and proposes a
		' result name; setParameter also calls it to return to this default.
		Dim cell As DataGridViewCell
        Dim nCol As Integer
        Dim colNames() As String
        Dim colTypes() As Short
        Dim iRow As Integer

        ' nCol sets the row count, so colNames and colTypes must hold at least nCol entries or
        ' indexing throws.
        nCol = vmsDataHandling.ActiveDataInfo.DataSheetInfo.nCol
        colNames = vmsDataHandling.ActiveDataInfo.DataSheetInfo.colNames
        colTypes = vmsDataHandling.ActiveDataInfo.DataSheetInfo.colTypes

        ' Layout is held during the row loop and resumed with False, so no layout pass is forced
        ' right away.
        colSelGrid.SuspendLayout()

        Dim strClsName As String = clsName
        ' In R mode the short name is used as the base for the proposed result name.
        If isForR Then strClsName = RClsName
        ' データが2つ以上あれば、自動でデータ名を提案
        resultNameText.Text = getAutoName(strClsName, clsNameIdx, False)

        ' Clearing first keeps repeated calls from piling up duplicate rows.
        colSelGrid.Rows.Clear()
        For iRow = 0 To nCol - 1
            colSelGrid.Rows.Add()
            ' Rows.Count - 1 is the row just added; each new row starts checked.
            cell = colSelGrid.Item(colSelGrid.Columns.Item("ColSel_GridColumnSelect").Index, colSelGrid.Rows.Count - 1)
            cell.Value = True

            cell = colSelGrid.Item(colSelGrid.Columns.Item("ColSel_GridColumnName").Index, colSelGrid.Rows.Count - 1)
            cell.Value = colNames(iRow)
            cell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            cell = colSelGrid.Item(colSelGrid.Columns.Item("ColSel_GridColumnType").Index, colSelGrid.Rows.Count - 1)
            ' The numeric type code is turned into display text by strColType.
            cell.Value = strColType(colTypes(iRow))
        Next iRow
        colSelGrid.ResumeLayout(False)

    End Sub
#End Region

#Region "パラメータの確認・設定関連"
    ''' <summary>
    ''' パラメータの整合性チェック(vmsCtl実行用)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function checkParameter() As Boolean
        ' Returns True only when the result name passes checkResultName and at least one row is
        ' checked.
        Dim iRow As Integer          'インデックス
        Dim ResultName As String = ""
        Dim outNewName As String = Nothing

        checkParameter = False

        'チェック1:結果データ名
        ResultName = resultNameText.Text.Trim
        ' checkResultName may offer a replacement name in outNewName; writing it back into the
        ' text box makes the later script builders use it.
        If Not checkResultName(ResultName, outNewName) Then Exit Function
        If Not outNewName Is Nothing Then resultNameText.Text = outNewName

		'チェック2:抽出する列指定があるか
        For iRow = 0 To colSelGrid.RowCount - 1
            If colSelGrid(0, iRow).Value Then
                checkParameter = True
                Exit For
            End If
		Next
		' With no checked row the user is warned and the function returns False.
		If Not checkParameter Then
            MsgBoxExclaModal("対象列を1つ以上選択してください。")
        Else
            checkParameter = True
        End If

	End Function

	''' <summary>
	''' パラメータ解析(vmsCtl実行用)
	''' </summary>
	''' <param name="param">パラメータ</param>
	''' <returns>(True:成功、False:失敗)</returns>
	''' <remarks></remarks>
	Public Overrides Function setParameter(ByVal param As String) As Boolean
		' Restores the grid and options from multi-line key=value text, returning True on success;
		' on any unknown column name or conversion error the grid is reset through setInfo and
		' False is returned.
		Dim paramSplit() As String
		Dim bFound As Boolean
		Dim jdx, i As Integer
		Dim Left, Right As String
		Dim sr As IO.StringReader = Nothing
		Dim line As String

        setParameter = False

		Try
            ' All checks are cleared first so that only names listed in the parameter text end up
            ' selected.
            For iRow As Integer = 0 To colSelGrid.RowCount - 1
                colSelGrid(0, iRow).Value = False
            Next

			sr = New IO.StringReader(param)

			Do
                line = sr.ReadLine
                ' VB string comparison treats Nothing and an empty string as equal, so a blank
                ' line ends parsing just like the end of the text.
                If line = Nothing Then
                    Exit Do
                End If
                ' Cleared for each line before getBothSides fills them.
                Left = Nothing
                Right = Nothing

				getBothSides(line, Left, Right, "=")
				' Like with no wildcard characters acts as an exact match on the key.
				If Left Like "列名" Then
					' For example, 列名=a, then the delimiter, then c, checks the rows named a and
					' c; StrComp here is a case-sensitive binary compare against column 1.
					paramSplit = Split(Right, ifoJoinDelm)  ' 入力をデリミタで分離
					For i = 0 To paramSplit.Count - 1
						bFound = False
                        For jdx = 0 To colSelGrid.RowCount - 1
                            If StrComp(paramSplit(i), colSelGrid(1, jdx).Value.ToString) = 0 Then
                                colSelGrid(0, jdx).Value = True
                                bFound = True
                                Exit For
                            End If
                        Next
                        ' A single listed name missing from the grid aborts the whole restore.
                        If Not bFound Then
                            GoTo ErrorJump
                        End If
                    Next
                ElseIf Left Like "結果" Then
                    resultNameText.Text = Right
                ElseIf Left Like "並列実行数" Then
                    ' CInt and CBool throw on text they cannot convert; the Catch below sends that
                    ' to ErrorJump.
                    NParallel = CInt(Right)
                ElseIf Left Like "バイナリ出力" Then
                    OutputVdtCheck.Checked = CBool(Right)
                ElseIf Left Like "出力形式" Then
                    DBTypeCombo.SelectedIndex = CInt(Right)
                End If
            Loop
            ' Commits the check-box changes made above into the grid.
            colSelGrid.EndEdit()

        Catch ex As Exception
            GoTo ErrorJump
        End Try

        Return True

' Reached on failure; setInfo puts back the all-checked default, and the function still holds
' False.
ErrorJump:
        ' 初期設定
        Call setInfo()

        Return setParameter

	End Function

	''' <summary>
	''' スクリプト作成(RData用)
	''' </summary>
	''' <param name="outputTable"></param>
	''' <param name="scriptList"></param>
	''' <param name="gui"></param>
	''' <param name="msg"></param>
	''' <returns>成否</returns>
	''' <remarks></remarks>
	Public Overrides Function makeScriptFileRData(ByVal rObjName As String,
                                  ByRef outputTable As Collections.Specialized.OrderedDictionary,
                                  ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        ' Builds an R snippet that selects the checked columns from the active data and stores the
        ' result in the list named by rObjName.
        makeScriptFileRData = False
        Dim ResultName, colSel As String

        Dim script As String
        Try
            script = ""
            gui = ""

            ' 結果データ名
            ResultName = resultNameText.Text.Trim
            gui &= "結果=" & ResultName & vbCrLf

            ' 出力列
            colSel = ""
            gui &= "列名="
            For i As Integer = 0 To colSelGrid.RowCount - 1
                If colSelGrid(0, i).Value Then
                    ' Example: rows a (checked), b (unchecked), c (checked) give quote(a), the
                    ' delimiter, quote(c), and a trailing delimiter that deleteEndDelm removes
                    ' below.
                    colSel &= quote(colSelGrid(1, i).Value.ToString) & ifoJoinDelm
                    gui &= colSelGrid(1, i).Value.ToString & ifoJoinDelm
                End If
            Next
            colSel = deleteEndDelm(colSel, ifoJoinDelm)
            gui = deleteEndDelm(gui, ifoJoinDelm)

            ' 入力データ
            script = "input <- " & ActiveDataInfo.RName & vbCrLf

            ' 列選択
            script &= ResultName & " <- vrp.RColSelection(input," & colSel & ")" & vbCrLf
            ' If the list named by rObjName is empty it becomes a one-element list holding the
            ' result; otherwise the result is appended under its own name; <<- assigns outside the
            ' local scope.
            script &= "if(length(" & rObjName & ")==0){" & rObjName & " <<- list(" & ResultName & "=" & ResultName & ")}else{" & rObjName & " <<- c(" & rObjName & "," & ResultName & "=list(" & ResultName & "))} #" & vbCrLf

            ' GUI表示用
            gui = "## " & ResultName & vbCrLf & "操作=2" & vbCrLf & gui & vbCrLf

            ' 新しく生成されるデータのタイプを設定
            outputTable.Add(ResultName, "RData")

            ' スクリプト追加
            scriptList.Add(script)

        Catch ex As Exception
            makeScriptFileRData = False
            Exit Function
        End Try

        Return True

    End Function

#End Region

#Region "スクリプトファイル作成関連"
    ''' <summary>
    ''' スクリプトファイル作成(BigData用)
    ''' </summary>
    ''' <param name="outputTable"></param>
    ''' <param name="scriptList"></param>
    ''' <param name="gui"></param>
    ''' <param name="msg"></param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Overrides Function makeScriptFileBD(ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                                  ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean

        ' Builds a big-data script in this order: read the input file, start condition, column
        ' selection, end condition, dump to a temp .vdt file.
        Dim colSel As String
        Dim i As Integer
        Dim script As String = ""
        Dim ResultName As String      '結果データ名称
        Dim outputScript As String = ""

        makeScriptFileBD = False
        Try
            script = ""
            gui = ""
            '#Region "データ読込み""
            script = "table = read_file(" & quote(vmsDataHandling.ActiveDataInfo.DataPath) & ");" & vbCrLf
            ' The parallel setup lines are emitted only for two or more parallel runs.
            If NParallel >= 2 Then
                script &= "filePathList = as.list( table );" & vbCrLf
                script &= "nparallel = " & NParallel & ";" & vbCrLf
            End If
            '#End Region

            ResultName = resultNameText.Text.Trim
            gui &= "結果=" & ResultName & vbCrLf

            ' One temp file name per call; it is both the dump target and the value stored in
            ' outputTable.
            Dim fNameKey As String = m_vmsObj.getOneTempFile & ".vdt"

            ' 抽出対象列
            colSel = ""
            gui &= "列名="
            For i = 0 To colSelGrid.RowCount - 1
                If colSelGrid(0, i).Value Then
                    colSel &= quote(colSelGrid(1, i).Value.ToString) & ifoJoinDelm
                    gui &= colSelGrid(1, i).Value.ToString & ifoJoinDelm
                End If
            Next
            colSel = deleteEndDelm(colSel, ifoJoinDelm)
            ' Unlike the R version, the column list line ends with a line break here, before the
            ' parallel-count line.
            gui = deleteEndDelm(gui, ifoJoinDelm) & vbCrLf

            ' 開始条件スクリプト
            getProCondScriptBD(script)

            '#Region "条件式生成""
            script &= "   result = table(" & colSel & ");" & vbCrLf
            '#End Region

            outputScript = "outputFolder1 = " & quote(BigDataProperty.OutputFolder & "\" & ResultName) & "; //" & vbCrLf

            ' 終了条件スクリプト
            getEndCondScriptBD(ResultName, outputScript, script)

            ' ifoJoinDelm also separates the two arguments of dump_to_file.
            script &= "dump_to_file(" & ResultName & ifoJoinDelm & " " & quote(fNameKey) & "); //" & vbCrLf

            gui &= "並列実行数=" & NParallel.ToString & vbCrLf
            '  GUI表示用
            gui = "## " & ResultName & vbCrLf & "操作=2" & vbCrLf & gui & vbCrLf

            ' 新しく生成されるデータのタイプを設定
            outputTable.Add(ResultName, fNameKey)

            ' スクリプト追加
            scriptList.Add(script)

        Catch ex As Exception
            Exit Function
        End Try

        Return True
    End Function

    ''' <summary>
    ''' スクリプトファイル作成(DB用)
    ''' </summary>
    ''' <param name="outputTable"></param>
    ''' <param name="scriptList"></param>
    ''' <param name="gui"></param>
    ''' <param name="msg"></param>
    ''' <param name="outputDB">出力先DB</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Overrides Function makeScriptFileDB(ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                                  ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String, ByVal outputDB As Integer, ByVal outputVdt As Boolean) As Boolean

        ' Builds a database script: package header, optional drop of an old table, create table or
        ' select view from the checked columns, and an optional dump to a .vdt file.
        Dim DeleteScript As String
        Dim iRow As Integer          'インデックス
        Dim script As String
        Dim pkgScript As String
        Dim dsn As String = ""
        Dim TableName As String
        Dim temptable As String
        Dim DB As String = ""
        Dim pswd As String = ""
        Dim colSelScript As String
        Dim colSel As String
        Dim tableNames As String
        Dim resultTableName As String
        Dim dbName As String
        Dim HostDBName As String
        Dim ResultName As String
        Dim fNameKey As String
        Dim driver As String = ""

        makeScriptFileDB = False
        Try
            script = ""
            gui = ""

            '#Region "Modelテーブル、Resultテーブル作成""
            m_dbScript.getDBInfo(dsn, DB, pswd, driver)

            ' パッケージ
            pkgScript = m_dbScript.getDefScript(False) & "//" & vbCrLf

            ' HostDBName is taken from the active data name and later prefixes the output table
            ' name.
            HostDBName = getDBName(vmsDataHandling.ActiveDataInfo.Name)

            ' 入力データ名(テーブル名)
            resultTableName = getResultName(vmsDataHandling.ActiveDataInfo.Name)
            dbName = getDBName(resultTableName)


            ' 入力データ名が他DBを参照している場合、出力先にDB名を決定(本来は入力データのDB名のテーブル)
            If dbName <> "" Then
                dbName = DB
                dbName = dbName.ToUpper
            End If

            ' 出力DB名
            ResultName = resultNameText.Text.Trim
            gui &= "結果=" & ResultName & vbCrLf

            TableName = ResultName
            ' Example: host H and result T give tableNames H.T and temptable H_T.
            tableNames = HostDBName & "." & TableName 'DBのテーブルのため
            temptable = tableNames.Replace(".", "_")

            colSel = ""
            gui &= "列名="
            For iRow = 0 To colSelGrid.RowCount - 1
                If colSelGrid(0, iRow).Value Then
                    ' Names are not passed through quote here, unlike the other script builders.
                    colSel &= colSelGrid(1, iRow).Value.ToString & ifoJoinDelm
                    gui &= colSelGrid(1, iRow).Value.ToString & ifoJoinDelm
                End If
            Next
            colSel = deleteEndDelm(colSel, ifoJoinDelm)
            gui = deleteEndDelm(gui, ifoJoinDelm)
            gui &= vbCrLf

            ' テーブル出力
            If outputDB <> DbType.View Then

                ' Oracle and HANA are detected by substring in the driver name; for them the name
                ' is upper-cased, table existence is queried first and the drop runs only when
                ' that query returns one row, while other drivers issue the drop directly.
                If driver.IndexOf("Oracle") >= 0 Then ' Oracle
                    TableName = TableName.ToUpper
                    tableNames = HostDBName & "." & TableName
                    temptable = tableNames.Replace(".", "_")

                    DeleteScript = m_dbScript.getConfirmTableScriptForOracle(TableName)
                    script = m_dbScript.getVAPRunScript(DeleteScript, "result") & vbCrLf

                    DeleteScript = m_dbScript.getDeleteTableScript(TableName, outputDB)
                    script &= "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(DeleteScript, "") & "}" & vbCrLf 'テーブル削除

                ElseIf driver.IndexOf("HDB") >= 0 Then ' HANA
                    TableName = TableName.ToUpper
                    tableNames = HostDBName & "." & TableName
                    temptable = tableNames.Replace(".", "_")

                    DeleteScript = m_dbScript.getConfirmTableScriptForHana(TableName)
                    script = m_dbScript.getVAPRunScript(DeleteScript, "result") & vbCrLf

                    DeleteScript = m_dbScript.getDeleteTableScript(TableName, outputDB)
                    script &= "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(DeleteScript, "") & "}" & vbCrLf 'テーブル削除


                Else
                    DeleteScript = m_dbScript.getDeleteTableScript(TableName, outputDB)
                    script = m_dbScript.getVAPRunScript(DeleteScript, "") & vbCrLf
                End If

                ' 列選択
                colSelScript = m_dbScript.getColSelScript(resultTableName, colSel)
                script &= m_dbScript.getCreateTableScript(TableName, colSelScript, outputDB, False) & vbCrLf

                ' With binary output the created table is also loaded into the variable named by
                ' temptable so the dump below can read it.
                If outputVdt Then
                    script &= m_dbScript.getResultVAPRunScript(TableName, temptable) & vbCrLf
                End If
            Else
                ' View output uses the bare result name, without the host prefix, as both key and
                ' variable.
                tableNames = TableName
                temptable = TableName

                ' 列選択
                colSelScript = m_dbScript.getColSelScript(resultTableName, colSel)
                script = m_dbScript.getSelectTableScript(TableName, colSelScript) & vbCrLf
            End If

            ' The dump is guarded by an is.null check on the temptable variable.
            If outputVdt Then
                fNameKey = m_vmsObj.getOneTempFile & ".vdt"

                script &= "if(not is.null(" & temptable & ")){dump_to_file(" & temptable & ", " & quote(fNameKey) & ");} //" & vbCrLf

                ' 新しく生成されるデータのタイプを設定
                outputTable.Add(tableNames, fNameKey)
            Else
                ' 新しく生成されるデータのタイプを設定
                outputTable.Add(tableNames, "DB")
            End If

            '#End Region

            gui &= "バイナリ出力=" & Convert.ToInt32(outputVdt) & vbCrLf
            ' Written as a number; setParameter uses it directly as the DBTypeCombo index.
            gui &= "出力形式=" & outputDB & vbCrLf
            '------------------------------------------------------------------
            '  GUI表示用
            gui = "## " & tableNames & vbCrLf & "操作=2" & _
                 vbCrLf & gui & vbCrLf

            ' The package header is placed in front of the table script as one entry.
            scriptList.Add(pkgScript & script)

        Catch ex As Exception
            Exit Function
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds a VAP script: read the active data file, select the checked columns into the result
    ''' name, and dump it to a temp .vdt file; no start or end conditions or parallel settings are
    ''' added.
    ''' </summary>
    Public Overrides Function makeScriptFileVAP(ByRef outputTable As Collections.Specialized.OrderedDictionary, _
                                  ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean

        Dim script As String = ""
        Dim fNameKey As String
        Dim ResultName As String      '結果データ名称
        Dim iRow As Integer          'インデックス
        Dim colSel As String

        makeScriptFileVAP = False
        Try
            script = ""
            gui = ""

            ResultName = resultNameText.Text.Trim
            gui &= "結果=" & ResultName & vbCrLf

            fNameKey = m_vmsObj.getOneTempFile & ".vdt"

            '#Region "データ読込み""
            script &= "table = read_file(" & quote(vmsDataHandling.ActiveDataInfo.DataPath) & ");" & vbCrLf

            ' 抽出対象列
            colSel = ""
            gui &= "列名="
            For iRow = 0 To colSelGrid.RowCount - 1
                If colSelGrid(0, iRow).Value Then
                    colSel &= quote(colSelGrid(1, iRow).Value.ToString) & ifoJoinDelm
                    gui &= colSelGrid(1, iRow).Value.ToString & ifoJoinDelm
                End If
            Next
            colSel = deleteEndDelm(colSel, ifoJoinDelm)
            gui = deleteEndDelm(gui, ifoJoinDelm)
            '#End Region


            '#Region "条件式生成""
            script &= ResultName & " = table(" & colSel & ");" & vbCrLf
            '#End Region

            script &= "dump_to_file(" & ResultName & ifoJoinDelm & " " & quote(fNameKey) & "); //" & vbCrLf

            '------------------------------------------------------------------
            '  GUI表示用
            gui = "## " & ResultName & vbCrLf & "操作=2" & vbCrLf & gui & vbCrLf

            ' 新しく生成されるデータのタイプを設定
            outputTable.Add(ResultName, fNameKey)

            scriptList.Add(script)

        Catch ex As Exception
            Exit Function
        End Try

        Return True
    End Function
#End Region

#Region "イベント処理"
    ''' <summary>
    ''' セル選択(vmsCtl実行用)
    ''' </summary>
    ''' <param name="sender">イベント発生外</param>
    ''' <param name="e">イベント発生引数</param>
    ''' <remarks></remarks>
    Public Sub ColSelGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ColSel_DataGrid.CellClick
        ' Toggles the check box in column 0 on a plain click; Shift-clicks are left to the
        ' CellMouseDown handler, and exceptions are ignored.
        Dim col As Integer          'グリッド:列
        Dim row As Integer          'グリッド:行

        Try
            col = e.ColumnIndex
            row = e.RowIndex

            ' Only clicks without Shift act; a Boolean value is negated, an empty string becomes
            ' False and any other string becomes True.
            If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift Then
                ' 行選択 = 単一行
                If (row >= 0) And (col = 0) Then
                    If StrComp(TypeName(colSelGrid(col, row).Value), "Boolean") = 0 Then
                        colSelGrid.Item(col, row).Value = Not colSelGrid.Item(col, row).Value
                    ElseIf StrComp(TypeName(colSelGrid(col, row).Value), "String") = 0 Then
                        If colSelGrid.Item(col, row).Value = "" Then
                            colSelGrid.Item(col, row).Value = False
                        Else
                            colSelGrid.Item(col, row).Value = True
                        End If
                    End If
                End If
            End If

            ' Commits the toggled value right away so it is not left in edit mode.
            colSelGrid.EndEdit()

        Catch ex As Exception
            ' セルの種別がコンボボックスの場合の例外処理
            ' 他に適する処理が無いため例外無視

        End Try

    End Sub

    ''' <summary>
    ''' セルの範囲を選択(vmsCtl実行用)
    ''' </summary>
    ''' <param name="sender">イベント発生外</param>
    ''' <param name="e">イベント発生引数</param>
    ''' <remarks></remarks>
    Public Sub ColSelGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ColSel_DataGrid.CellMouseDown

        ' On Shift+click in column 0, copies the value of the first selected cell to every
        ' column-0 row between it and the clicked row.
        Dim col1 As Integer          'グリッド:列1
        Dim row1 As Integer          'グリッド:行1
        Dim colMin As Integer        'グリッド:列(小)
        Dim colMax As Integer        'グリッド:列(大)
        Dim rowMin As Integer        'グリッド:行(小)
        Dim rowMax As Integer        'グリッド:行(大)
        Dim irow As Integer          'グリッド:行(for文用)
        Dim icol As Integer          'グリッド:列(for文用)
        Dim selCells As DataGridViewSelectedCellCollection      '選択されたセル

        Try
            '範囲選択開始セルの取得
            With colSelGrid
                ' 選択されたセルを取得
                selCells = .SelectedCells

                ' The first selected cell is the anchor and must itself be in column 0 with a
                ' valid row.
                If selCells.Count > 0 Then
                    col1 = selCells(0).ColumnIndex
                    row1 = selCells(0).RowIndex

                    ' 左Shift+クリックであれば、範囲選択開始
                    If ((Control.ModifierKeys And Keys.Shift) = Keys.Shift) And (col1 = 0) And (row1 >= 0) Then
                        If (e.ColumnIndex = 0) And (e.RowIndex >= 0) Then
                            ' 選択開始セルとマウスカーソルのあったセルから範囲を決定
                            colMin = Math.Min(col1, e.ColumnIndex)
                            colMax = Math.Max(col1, e.ColumnIndex)
                            rowMin = Math.Min(row1, e.RowIndex)
                            rowMax = Math.Max(row1, e.RowIndex)

                            '範囲選択
                            For icol = colMin To colMax
                                For irow = rowMin To rowMax
                                    .Item(icol, irow).Value = .Item(col1, row1).Value
                                Next irow
                            Next icol
                        End If
                    End If
                End If

            End With

        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class
