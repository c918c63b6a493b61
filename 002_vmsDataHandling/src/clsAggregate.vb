' Builds the aggregation step of a data-handling tool as a form panel. The user ticks statistics
' for each value column in a grid, picks key columns and an optional weight column, and the class
' turns those choices into a script for one of four back ends: R, a file-based script engine
' called with a parallel count (makeScriptFileBD) or without one (makeScriptFileVAP), and SQL
' built through m_dbScript. setInfo fills the controls from ActiveDataInfo, checkParameter
' validates them, and each makeScriptFile method returns a script plus a parameter text in gui.
' setParameter reads that same gui text back to restore the controls, so the labels written and
' the labels parsed must stay in step. Grid row 0 is the select-all row, grid column 0 holds
' column names, and grid column j selects entry j of each generator's local suffix table.
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' 集計クラス
''' </summary>
Public Class clsAggregate
    Inherits clsBase

    ''' <summary>
    ''' setInfo passes one of these two base names to getAutoName to propose the result name. The
    ''' second is used when isForR is set.
    ''' </summary>
    Private clsName As String = "集計" '名称
    Private RClsName As String = "Aggregate" '名称

    ''' <summary>
    ''' Passed to getAutoName both for the proposed result name in setInfo and for the temporary
    ''' table name in makeScriptFileDB.
    ''' </summary>
    Private clsNameIdx As Integer = 1

    Private suffixes() As String = {"", "count", "sum", "avg", "variance", "min", "max", "sumsq"}
    Private keycntname As String = "keycount"

    Private clmname2Idx As System.Collections.Specialized.OrderedDictionary

    'パラメータのスクリプト
    Private keyStr As String = "キー"
    ''' <summary>
    ''' keyStr and the three labels here are written as left-hand sides into gui by every
    ''' makeScriptFile method and are matched again in setParameter. Like with no wildcard
    ''' characters acts as an equality test there, so changing one text breaks the restoring of
    ''' saved parameters.
    ''' </summary>
    Private weightStr As String = "重み列"
    Private weightMethodStr As String = "重み付き計算方法"
    Private countKeyStr As String = "キー列カウント"

    'Form上のコントロール
    Public aggGrid As DataGridView
    ''' <summary>
    ''' The event handlers below are attached through the WithEvents fields Agg_DataGrid,
    ''' Agg_KeyListBox and Agg_CountCheckBox, while their bodies read and write aggGrid, keyListBox
    ''' and countCheckBox.
    ''' </summary>
    Friend WithEvents Agg_DataGrid As DataGridView
    Public keyListBox As CheckedListBox
    Friend WithEvents Agg_KeyListBox As ListBox
    Public weightComboBox As ComboBox
    Public countCheckBox As CheckBox
    Friend WithEvents Agg_CountCheckBox As CheckBox
    Public resultNameText As TextBox
    Public weightRecordRadio As RadioButton
    Public weightStRadio As RadioButton

    ''' <summary>
    ''' Anchor for Shift+click range checking in the key list. setInfo resets it to -1, which the
    ''' click handler treats as "no anchor yet".
    ''' </summary>
    Dim m_checkedListBoxPreviousIndex As Integer

    ''' <summary>
    ''' すべての列をチェックしているかのチェック
    ''' </summary>
    ''' <returns>結果</returns>
    Private Function checkAllRow() As Boolean
        ' Starts at row 1 so the select-all row is skipped. The result becomes True as soon as any
        ' value row has any ticked statistic, so the function reports "at least one" rather than
        ' "every row". With no value rows the loop does not run and the result is False.
        Dim result As Object = False

        For i = 1 To aggGrid.RowCount - 1
            result = checkedRow(i)
            If CBool(result) Then
                Exit For
            End If
        Next

        Return CBool(result)
    End Function

    Private Function checkedRow(ByVal rowIndex As Integer) As Boolean
        ' Column 0 holds the column name, so scanning starts at column 1. The row counts as ticked
        ' when any statistic cell converts to True.
        Dim result As Boolean = False
        Dim i As Integer

        Try
            For i = 1 To aggGrid.ColumnCount - 1
                If CBool(aggGrid(i, rowIndex).Value) Then
                    result = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any exception while reading or converting a cell makes the whole row count as
            ' unticked instead of stopping the caller.
            Return False
        End Try

        Return result
    End Function


    ''' <summary>
    ''' 指定した変数の中身を作るスクリプト生成
    ''' </summary>
    Private Sub makeScriptAsTable(ByVal targetName As String, ByVal targetList As List(Of String), ByRef script As String)
        ' Appends to the ByRef script. An empty list becomes an empty-string assignment, so the
        ' generated script still defines the variable.
        If targetList.Count = 0 Then
            script &= targetName & " = """";" & vbCrLf
        Else
            script &= targetName & " = " & vbCrLf
            script &= "#begin" & vbCrLf
            ' The list is emitted as a single data line led by a dummy header name. For example,
            ' targetName keyColNames with items K1 and K2 yields AggDummyColumnName_keyColNames,
            ' K1 and K2 joined by ifoJoinDelm between the #begin and #end; lines, followed by the
            ' as.table conversion line.
            script &= "AggDummyColumnName_" & targetName & "," & String.Join(ifoJoinDelm, targetList.ToArray) & vbCrLf
            script &= "#end;" & vbCrLf
            script &= targetName & " = as.table(" & targetName & ",""one_col"");" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' データの初期化によりDBが変更された場合の処理
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord)
        ' The base class is set up first. The lists are then emptied so that column names from the
        ' previous data are not offered, and the weight method falls back to the record option.
        MyBase.setInitialize(dbScript, callPrint, callAllData, callExe, callRevWord)

        aggGrid.Rows.Clear()
        keyListBox.Items.Clear()
        weightComboBox.Items.Clear()

        weightRecordRadio.Checked = True
        weightStRadio.Checked = False

        Me.TabIndex = 3
    End Sub

    ''' <summary>
    ''' データの初期化によりDBが変更された場合の処理
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal rutils As VRPCore.RUtils, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord, ByVal callRRevWord As CallRRevWord)
        ' Same reset as the other overload, but for the variant that also receives R utilities and
        ' an R word callback.
        MyBase.setInitialize(dbScript, rutils, callPrint, callAllData, callExe, callRevWord, callRRevWord)

        aggGrid.Rows.Clear()
        keyListBox.Items.Clear()
        weightComboBox.Items.Clear()

        weightRecordRadio.Checked = True
        weightStRadio.Checked = False

        Me.TabIndex = 3
    End Sub

    ''' <summary>
    ''' 操作対象のデータが切り替えられた場合の処理
    ''' </summary>
    Public Overrides Sub setInfo()
        ' Rebuilds every control from ActiveDataInfo.DataSheetInfo. setParameter also calls this
        ' method to throw away a half-applied restore.
        Dim cell As DataGridViewCell
        Dim colType As String
        'ユーザーインターフェース上の処理

        aggGrid.SuspendLayout()

        Dim clsNameAuto = clsName
        If isForR Then
            clsNameAuto = RClsName
        End If

        ' Proposes a fresh result name each time the active data changes, overwriting whatever the
        ' user had typed.
        resultNameText.Text = getAutoName(clsNameAuto, clsNameIdx, False)

        aggGrid.Rows.Clear()
        keyListBox.Items.Clear()
        weightComboBox.Items.Clear()

        ' Row 0 is the select-all row. Clicking one of its statistic cells toggles the whole
        ' column (see AggGrid_CellClick), and the grey colour marks it apart from the data rows.
        aggGrid.Rows.Add()
        aggGrid(0, 0).Value = "全選択"

        For Each cell In aggGrid.Rows(0).Cells
            cell.Style.BackColor = Color.LightGray
        Next

        ' The literal at index 0 acts as a sentinel: every makeScriptFile method compares
        ' SelectedItem with this same text to mean "no weight column", so the two texts must stay
        ' identical.
        weightComboBox.Items.Add("なし")
        weightComboBox.SelectedIndex = 0

        weightRecordRadio.Checked = True
        weightStRadio.Checked = False

        ' No statistic is ticked yet, so the count-only mode is on. The checked-changed handler
        ' keeps this box and the grid ticks consistent.
        countCheckBox.Checked = True


        ' Clears the Shift+click anchor, since the key list is about to be refilled and old
        ' indices would point at different items.
        m_checkedListBoxPreviousIndex = -1

        ' Each column is placed by its type. Key columns go only to the key list. prm columns get
        ' a grid row, a key-list entry and a weight entry. fact columns get a grid row and a
        ' weight entry but cannot be keys. Columns of any other type appear nowhere. Each label is
        ' the column name followed by the type in angle brackets, and the generators pass labels
        ' through trimBrackets before use.
        For i = 0 To ActiveDataInfo.DataSheetInfo.nCol - 1
            colType = "<" & strColType(ActiveDataInfo.DataSheetInfo.colTypes(i)) & ">"

            If ActiveDataInfo.DataSheetInfo.colTypes(i) = vmsColType.key Then

                keyListBox.Items.Add(ActiveDataInfo.DataSheetInfo.colNames(i) & colType)
            ElseIf ActiveDataInfo.DataSheetInfo.colTypes(i) = vmsColType.prm Then

                aggGrid.Rows.Add()

                ' The row just added is the last one, so its index is Rows.Count - 1. Grid row
                ' order therefore follows column order in the sheet.
                cell = aggGrid(0, aggGrid.Rows.Count - 1)
                cell.Value = ActiveDataInfo.DataSheetInfo.colNames(i) & colType
                cell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

                keyListBox.Items.Add(ActiveDataInfo.DataSheetInfo.colNames(i) & colType)

                weightComboBox.Items.Add(ActiveDataInfo.DataSheetInfo.colNames(i) & colType)
            ElseIf ActiveDataInfo.DataSheetInfo.colTypes(i) = vmsColType.fact Then

                aggGrid.Rows.Add()

                cell = aggGrid(0, aggGrid.Rows.Count - 1)
                cell.Value = ActiveDataInfo.DataSheetInfo.colNames(i) & colType
                cell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

                weightComboBox.Items.Add(ActiveDataInfo.DataSheetInfo.colNames(i) & colType)
            End If
        Next

        ' Passing False resumes layout without forcing an immediate relayout.
        aggGrid.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' 入力されたパラメータのチェック
    ''' </summary>
    ''' <returns>チェック結果</returns>
    Public Overrides Function checkParameter() As Boolean
        Dim i As Integer
        Dim tmpResultName As String = ""
        Dim tmpResultBefore As String = Nothing

        'ユーザー入力のチェック

        Dim result As Boolean = False
        ' checkResultName may hand back a replacement name in tmpResultBefore. It is written into
        ' the text box because every generator reads the name from there, not from this local.
        tmpResultName = resultNameText.Text.Trim

        If Not checkResultName(tmpResultName, tmpResultBefore) Then Return False
        If tmpResultBefore IsNot Nothing Then
            resultNameText.Text = tmpResultBefore
        End If

        ' The method succeeds only if at least one statistic is ticked or at least one key is
        ' checked. makeScriptFileDB fails outright when both are empty, so this check keeps that
        ' path from being reached.
        For i = 1 To aggGrid.RowCount - 1
            If checkedRow(i) Then
                result = True
                Exit For
            End If
        Next

        If keyListBox.CheckedItems.Count > 0 Then result = True

        If Not result Then
            MsgBoxExclaModal("集計項目もしくは集計キーを1つ以上選択してください。")
        End If

        Return result
    End Function

    ''' <summary>
    ''' パラメータ値の設定（スクリプト実行後の表示切り替え）
    ''' </summary>
    ''' <param name="param">パラメータ値</param>
    ''' <returns>設定結果</returns>
    Public Overrides Function setParameter(ByVal param As String) As Boolean
        Dim buf_column As String()
        Dim bl As Boolean() = Nothing
        Dim k As Integer
        Dim noneTicked As Boolean = True

        ' param is the gui text produced by a makeScriptFile method. Each line is split at the
        ' first '=' by getBothSides and handled in order. A line whose left side matches no
        ' branch, such as the operation line, is ignored.
        Try


            Dim colsr As New System.IO.StringReader(param)
            Dim st As String
            Dim rowIdx As Integer
            Dim clmIdx As Integer
            Dim lefthand As String
            Dim righthand As String

            While True
                st = colsr.ReadLine()

                If st Is Nothing Then
                    Exit While
                End If

                lefthand = Nothing
                righthand = Nothing
                getBothSides(st, lefthand, righthand, "=")

                ' The pattern matches any left side starting with 列, such as 列3. The number after
                ' it is not used; the grid row is found by the name in the first field, and if
                ' several rows match, the last one wins.
                If lefthand Like "列*" Then
                    buf_column = Split(righthand, ifoJoinDelm)

                    '行番号を検索する
                    rowIdx = -1
                    For k = 1 To aggGrid.Rows.Count - 1
                        If StrComp(trimBrackets(aggGrid(0, k).Value.ToString), buf_column(0)) = 0 Then
                            rowIdx = k
                        End If
                    Next
                    ' A saved column missing from the current data abandons the whole restore.
                    ' ERROR_EXIT calls setInfo to reset every control and returns False.
                    If rowIdx < 0 Then 'マッチする行がない場合設定は対象外とする
                        GoTo ERROR_EXIT
                    End If

                    ' Field k sets grid column k. CBool accepts the 0 and 1 flags that the
                    ' generators write. A line with more flags than the grid has columns throws,
                    ' and the Catch routes that to ERROR_EXIT as well.
                    For k = 1 To buf_column.Count - 1
                        aggGrid(k, rowIdx).Value = CBool(buf_column(k))
                        If CBool(buf_column(k)) Then
                            noneTicked = False
                        End If
                    Next
                    ' Commits the programmatic values so that the grid and later reads agree.
                    aggGrid.EndEdit()
                ElseIf lefthand Like keyStr Then
                    ' One flag per key-list item, all False, so that only the keys named on this
                    ' line end up checked.
                    ReDim bl(keyListBox.Items.Count - 1)
                    For k = 0 To keyListBox.Items.Count - 1
                        bl(k) = False
                    Next
                    ' An empty key line leaves the current checks untouched. After setInfo, that
                    ' means none are checked.
                    If righthand = "" Then
                        Continue While
                    End If
                    buf_column = Split(righthand, ifoJoinDelm)

                    'キー列名を検索する
                    For k = 0 To buf_column.Count - 1
                        ' Every stored key name must match some list item. A single unknown key
                        ' aborts the restore before any check state has been changed.
                        clmIdx = -1
                        For i = 0 To keyListBox.Items.Count - 1
                            If StrComp(buf_column(k), trimBrackets(keyListBox.Items(i).ToString)) = 0 Then
                                clmIdx = i
                                bl(i) = True
                            End If
                        Next
                        If clmIdx < 0 Then     'マッチする列がない場合設定は対象外とする
                            GoTo ERROR_EXIT
                        End If
                    Next
                    ' Check states are applied only after every name has been verified, so a
                    ' failed line never leaves half of the keys checked.
                    For i = 0 To keyListBox.Items.Count - 1
                        keyListBox.SetItemChecked(i, bl(i))

                    Next
                ElseIf lefthand Like weightStr Then
                    ' An empty weight line leaves the current selection, which setInfo set to the
                    ' no-weight sentinel.
                    If righthand = "" Then
                        Continue While
                    End If
                    'マッチする列を検索する
                    clmIdx = -1
                    For i = 0 To weightComboBox.Items.Count - 1
                        If StrComp(righthand, trimBrackets(weightComboBox.Items(i).ToString)) = 0 Then
                            clmIdx = i
                        End If
                    Next
                    If clmIdx < 0 Then     'マッチする列がない場合設定は対象外とする
                        GoTo ERROR_EXIT
                    End If
                    ' The index is that of the last combo item whose trimmed label equals the
                    ' stored name.
                    weightComboBox.SelectedIndex = clmIdx
                ElseIf lefthand Like weightMethodStr Then
                    If righthand = "" Then
                        Continue While
                    End If
                    ' Only the exact record-method text selects the record option. Any other
                    ' non-empty text selects statistical weighting.
                    If StrComp(righthand, "レコード値を変換") = 0 Then
                        weightRecordRadio.Checked = True
                        weightStRadio.Checked = False
                    Else
                        weightRecordRadio.Checked = False
                        weightStRadio.Checked = True
                    End If
                ElseIf lefthand Like "結果" Then

                    resultNameText.Text = righthand

                ElseIf lefthand Like "並列実行数" Then
                    ' The remaining keys restore settings held outside this class. A value that
                    ' CInt or CBool cannot convert throws and ends in ERROR_EXIT.
                    NParallel = CInt(righthand)
                ElseIf lefthand Like "バイナリ出力" Then
                    ' makeScriptFileDB writes this flag as 0 or 1 through Convert.ToInt32, and
                    ' CBool reads either form back.
                    OutputVdtCheck.Checked = CBool(righthand)

                ElseIf lefthand Like "出力形式" Then
                    ' The stored number is the outputDB value that makeScriptFileDB wrote, used
                    ' here as the combo index. The combo order therefore has to match the output
                    ' type numbers.
                    DBTypeCombo.SelectedIndex = CInt(righthand)
                End If
            End While

            ' When any statistic was restored, the count-only box is cleared. Its handler accepts
            ' the change because checkAllRow now returns True.
            If Not noneTicked Then countCheckBox.Checked = False

        Catch ex As Exception
            GoTo ERROR_EXIT
        End Try

        ' Success returns here, so the label below is reached only through a GoTo on failure.
        Return True
ERROR_EXIT:
        setInfo()
        Return False
    End Function

    ''' <summary>
    ''' R用スクリプト生成
    ''' </summary>
    ''' <param name="rObjName">R側オブジェクト格納用変数</param>
    ''' <param name="outputTable">出力テーブル情報</param>
    ''' <param name="scriptList">スクリプトリスト</param>
    ''' <param name="gui">パラメータ格納用テーブル</param>
    ''' <param name="msg">メッセージ</param>
    ''' <returns>処理結果</returns>
    Public Overrides Function makeScriptFileRData(ByVal rObjName As String, ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim currentCol As String
        Dim colStr As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim colNum As Integer
        Dim row As String
        Dim keysInScript As String = ""
        Dim keys As String = ""
        Dim rowNames As New List(Of String)
        Dim keyNames As New List(Of String)
        Dim summaryInfo As New List(Of String)
        Dim result As Boolean = False
        ' Statistic names passed to the R function, indexed by grid column. Index 0 is a
        ' placeholder for the name column.
        Dim suffixes() As String = {"", "count", "sum", "mean", "var", "min", "max", "sqSum", "prod"}

        gui = ""
        keysInScript = ""
        keys = ""


        Dim weightMethodText As String = ""
        Dim script As String
        Dim tmpMethod As String = ""

        '新規データ名の取得と格納
        Dim resultName As String = resultNameText.Text.Trim
        ' The gui text is assembled throughout the method and its header lines are prepended at
        ' the end.
        gui &= "結果" & "=" & resultName & vbCrLf
        Try
            colNum = 0

            ' Only the count of rowNames matters below: it decides between the summary mode and
            ' the count mode.
            For i = 1 To aggGrid.RowCount - 1
                If checkedRow(i) Then
                    rowNames.Add(trimBrackets(aggGrid(0, i).Value))
                End If
            Next

            '集計キー列
            colNum = 0

            For Each row In keyListBox.CheckedItems
                keyNames.Add(trimBrackets(row))
            Next

            If keyNames.Count > 0 Then

                ' keys holds quoted names for the R vector c(...), while keysInScript holds the
                ' bare names saved to gui for setParameter. CheckedIndices follows list order, so
                ' both lists keep the on-screen order.
                For Each colNum In keyListBox.CheckedIndices
                    keys &= quote(trimBrackets(keyListBox.Items(colNum).ToString)) & ifoJoinDelm
                    keysInScript &= trimBrackets(keyListBox.Items(colNum).ToString) & ifoJoinDelm
                Next

                keys = deleteEndDelm(keys, ifoJoinDelm)
                keysInScript = deleteEndDelm(keysInScript, ifoJoinDelm)
            End If

            ' The no-weight sentinel leaves colStr empty, which later produces weight <- NULL.
            If StrComp(weightComboBox.SelectedItem.ToString(), "なし") <> 0 Then
                colStr = trimBrackets(weightComboBox.SelectedItem.ToString)
            End If
            If weightRecordRadio.Checked Then
                tmpMethod = quote("record")
                weightMethodText = "レコード値を変換"
            Else
                tmpMethod = quote("statistics")
                weightMethodText = "統計的重み付け"
            End If


            ' Every grid row is saved, ticked or not, so that setParameter can restore the full
            ' grid. Each line holds the name followed by one 0 or 1 flag per statistic column, in
            ' column order.
            For i = 1 To aggGrid.RowCount - 1
                gui &= "列" & i.ToString & "=" & trimBrackets(aggGrid(0, i).Value.ToString) & ","

                For j = 1 To aggGrid.ColumnCount - 1
                    currentCol = "0" & ifoJoinDelm

                    If CBool(aggGrid(j, i).Value) Then currentCol = "1" & ifoJoinDelm

                    gui &= currentCol
                Next

                gui = deleteEndDelm(gui, ifoJoinDelm)
                gui &= vbCrLf
            Next

            ' Builds one entry per statistic listing the columns ticked for it. For example, if A
            ' has sum and max ticked and B has only sum ticked, column 2 gives sum = c() with A
            ' and B quoted, and column 6 gives max = c() with A quoted.
            For j = 1 To aggGrid.ColumnCount - 1
                row = ""
                For i = 1 To aggGrid.RowCount - 1
                    If CBool(aggGrid(j, i).Value) Then
                        row &= quote(trimBrackets(aggGrid(0, i).Value.ToString)) & ifoJoinDelm
                    End If
                Next
                row = deleteEndDelm(row, ifoJoinDelm)
                ' A statistic that no row ticks is left out of sumInfo altogether.
                If row <> "" Then
                    summaryInfo.Add(suffixes(j) & " = c(" & row & ")")
                End If
            Next

            Dim script1 As String = "input <- " & ActiveDataInfo.RName & vbCrLf
            If keys <> "" Then
                script1 &= "key <- c(" & keys & ")" & vbCrLf
            Else
                script1 &= "key <- NULL" & vbCrLf
            End If

            ' With no ticked statistic, at least one key must be checked (see checkParameter), and
            ' the call only counts records per key.
            If rowNames.Count > 0 Then
                script1 &= "way <- " & quote("summary") & vbCrLf

                script1 &= "sumInfo <- list(" & vbCrLf
                For i = 0 To summaryInfo.Count - 1
                    script1 &= summaryInfo(i) & ifoJoinDelm
                Next
                script1 = deleteEndDelm(script1, ifoJoinDelm)
                script1 &= vbCrLf & ")" & vbCrLf
            Else
                script1 &= "way <- " & quote("count") & vbCrLf
                script1 &= "sumInfo <- NULL" & vbCrLf
            End If
            If colStr <> "" Then
                script1 &= "weight <- " & quote(colStr) & vbCrLf
            Else
                script1 &= "weight <- NULL" & vbCrLf
            End If

            script1 &= "method <- " & tmpMethod & vbCrLf

            ' The result becomes an R variable named after the user's result name, so that name
            ' also has to be a valid R identifier.
            script1 &= resultName & " <- vrp.RAggregate(input, key, way, sumInfo, weight, method)" & vbCrLf

            ' Appends the result to the list held in rObjName using <<-. When the list is empty a
            ' new list(name=name) is created; otherwise the new element is concatenated, so
            ' earlier results in the list are kept.
            script = script1 & "if(length(" & rObjName & ")==0){" & rObjName & " <<- list(" & resultName & "=" & resultName & ")}else{" & rObjName & " <<- c(" & rObjName & "," & resultName & "=list(" & resultName & "))} #" & vbCrLf

            gui &= keyStr & "=" & keysInScript & vbCrLf
            gui &= weightStr & "=" & colStr & vbCrLf
            gui &= weightMethodStr & "=" & weightMethodText & vbCrLf
            gui &= countKeyStr & "=" & vbCrLf
            ' The header names the result and records operation 4 ahead of the parameter lines.
            gui = "## " & resultName & vbCrLf & "操作=4" & vbCrLf & gui

            ' The RData marker, rather than a file path, tells the caller the result lives in the
            ' R object.
            outputTable.Add(resultName, "RData")

            scriptList.Add(script)

        Catch ex As Exception
            ' Any exception skips result = True, so the method returns False without adding
            ' anything to outputTable or scriptList.
            GoTo ERROR_EXIT
        End Try

        result = True
ERROR_EXIT:

        Return result
    End Function

    ''' <summary>
    ''' スクリプト生成
    ''' </summary>
    ''' <param name="outputTable">出力テーブル情報</param>
    ''' <param name="scriptList">スクリプトリスト</param>
    ''' <param name="gui">パラメータ格納用テーブル</param>
    ''' <param name="msg">メッセージ</param>
    Public Overrides Function makeScriptFileBD(ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim currentCol As String
        Dim colStr As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim colNum As Integer
        Dim row As String
        Dim keysInScript As String = ""
        Dim rowNames As New List(Of String)
        Dim keyNames As New List(Of String)
        Dim resultNames As New List(Of String)
        Dim SumCountNames As New List(Of String)
        Dim result As Boolean = False
        ' Japanese result column suffixes, indexed by grid column. The 平均 and 分散 columns are
        ' derived in the generated script rather than returned by the engine.
        Dim suffixes() As String = {"", "件数", "合計", "平均", "分散", "最小", "最大", "二乗和", "積"}


        ' The six raw aggregates produced for each target column. The generated script reads the
        ' 件数, 合計 and 二乗和 columns by these names to derive the mean and the variance.
        Dim suffixes1() As String = {"件数", "合計", "二乗和", "最小", "最大", "積"}

        Dim weightMethodText As String = ""
        Dim renamePath As String
        Dim script As String
        Dim quotedWeightCol As String
        Dim tmpMethod As String = ""

        gui = ""

        '新規データ名の取得と格納
        script = "table = read_file(" & quote(ActiveDataInfo.DataPath) & ");" & vbCrLf
        ' The first element of the file table is handed to the engine as its list of input files.
        script &= "filePathList = table(1);" & vbCrLf
        ' The parallel run count goes straight into the script and is also saved to gui below.
        script &= "nparallel = " & NParallel & ";" & vbCrLf
        Dim resultName As String = resultNameText.Text.Trim
        gui &= "結果" & "=" & resultName & vbCrLf

        ' The output is written to a fresh temporary .vdt file, and outputTable maps the result
        ' name to that path.
        renamePath = m_vmsObj.getOneTempFile & ".vdt"

        Try
            colNum = 0
            For i = 1 To aggGrid.RowCount - 1
                If checkedRow(i) Then
                    rowNames.Add(trimBrackets(aggGrid(0, i).Value))
                End If
            Next

            colNum = 0

            For Each row In keyListBox.CheckedItems
                keyNames.Add(trimBrackets(row))
            Next
            If keyNames.Count > 0 Then

                For Each colNum In keyListBox.CheckedIndices
                    keysInScript &= trimBrackets(keyListBox.Items(colNum).ToString) & ifoJoinDelm
                Next
                keysInScript = deleteEndDelm(keysInScript, ifoJoinDelm)

            End If

            If StrComp(weightComboBox.SelectedItem.ToString(), "なし") <> 0 Then

                colStr = trimBrackets(weightComboBox.SelectedItem.ToString)
            End If
            quotedWeightCol = quote(colStr)
            If weightRecordRadio.Checked Then
                tmpMethod = quote("")
                weightMethodText = "レコード値を変換"
            Else
                tmpMethod = quote("重み付")
                weightMethodText = "統計的重み付け"
            End If

            ' Final column selection, keys first and then name.suffix for each ticked statistic in
            ' grid order. For example, key K with A's 合計 and 分散 ticked gives K, A.合計, A.分散.
            resultNames = New List(Of String)(keyNames)
            For i = 1 To aggGrid.RowCount - 1
                gui &= "列" & i.ToString & "=" & trimBrackets(aggGrid(0, i).Value.ToString) & ","

                For j = 1 To aggGrid.ColumnCount - 1
                    currentCol = "0" & ifoJoinDelm
                    If CBool(aggGrid(j, i).Value) Then
                        currentCol = "1" & ifoJoinDelm
                        resultNames.Add(trimBrackets(aggGrid(0, i).Value) & "." & suffixes(j))
                    End If

                    gui &= currentCol
                Next

                gui = deleteEndDelm(gui, ifoJoinDelm)
                gui &= vbCrLf
            Next
            ' Names for the raw engine output, keys first and then all six raw aggregates for each
            ' ticked row. For example, K and A give K, A.件数, A.合計, A.二乗和, A.最小, A.最大, A.積.
            SumCountNames = New List(Of String)(keyNames)
            For Each row In rowNames
                For Each suffix In suffixes1

                    SumCountNames.Add(row & "." & suffix)

                Next
            Next
            ' The engine call below refers to targetColNames, keyColNames, weightColName and
            ' weightMethod, so these tables must be emitted before that call.
            makeScriptAsTable("targetColNames", rowNames, script)
            makeScriptAsTable("keyColNames", keyNames, script)
            script &= "weightColName = " + quotedWeightCol + ";" & vbCrLf
            script &= "weightMethod = " + tmpMethod + ";" & vbCrLf
            makeScriptAsTable("resultColNames", resultNames, script)
            makeScriptAsTable("aggregateColNames", SumCountNames, script)
            script &= "result = aggregate_bd(nparallel, filePathList,targetColNames,keyColNames,weightColName,weightMethod);" & vbCrLf

            ' The mean is the sum divided by the count, and the variance is the sum of squares
            ' divided by the count minus the squared mean. For example, count 4, sum 10 and sum of
            ' squares 30 give mean 2.5 and variance 7.5 - 6.25 = 1.25. Both derived columns are
            ' then bound on, and resultColNames picks the ticked ones.
            If rowNames.Count > 0 Then
                script &= "result(aggregateColNames) = result;" & vbCrLf
                script &= "rowCol = result(paste(targetColNames,"".件数""));" & vbCrLf
                script &= "sumXCol = result(paste(targetColNames,"".合計""));" & vbCrLf
                script &= "sumX2Col = result(paste(targetColNames,"".二乗和""));" & vbCrLf
                script &= "meanXCol(paste(targetColNames,"".平均"")) = sumXCol/rowCol;" & vbCrLf
                script &= "varXCol(paste(targetColNames,"".分散"")) = sumX2Col/rowCol - meanXCol^2;" & vbCrLf
                script &= "result = cbind(result,meanXCol,varXCol);" & vbCrLf
                script &= resultName & " = result(resultColNames);" & vbCrLf
            Else
                ' With no statistic ticked, the result columns are named as the keys followed by a
                ' 件数 count column.
                script &= resultName & "(rbind(resultColNames,""件数"")) = result;" & vbCrLf
            End If
            script &= "dump_to_file(" + resultName + ifoJoinDelm + quote(renamePath) & "); //" & vbCrLf

            gui &= keyStr & "=" & keysInScript & vbCrLf
            gui &= weightStr & "=" & colStr & vbCrLf
            gui &= weightMethodStr & "=" & weightMethodText & vbCrLf
            gui &= countKeyStr & "=" & vbCrLf
            ' Only this variant stores the parallel count, which setParameter restores into
            ' NParallel.
            gui &= "並列実行数=" & NParallel.ToString & vbCrLf

            gui = "## " & resultName & vbCrLf & "操作=4" & vbCrLf & gui

            outputTable.Add(resultName, renamePath)

            scriptList.Add(script)

        Catch ex As Exception
            GoTo ERROR_EXIT
        End Try

        result = True
ERROR_EXIT:

        Return result
    End Function

    ''' <summary>
    ''' DBスクリプト生成
    ''' </summary>
    ''' <param name="outputTable">出力テーブル情報</param>
    ''' <param name="scriptList">スクリプトリスト</param>
    ''' <param name="gui">パラメータ格納用テーブル</param>
    ''' <param name="msg">メッセージ</param>
    ''' <returns>処理結果</returns>
    Public Overrides Function makeScriptFileDB(ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, ByRef gui As String, ByRef msg As String, ByVal outputDB As Integer, ByVal outputVdt As Boolean) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim dbSource As String = ""
        Dim dbSchema As String = ""
        Dim dbPassword As String = ""
        Dim driverName As String = ""
        Dim targetCol As String
        Dim tmpColName As String
        Dim sumColName As String
        Dim currentCol As String

        Dim colNum As Integer
        Dim key As String
        Dim selectExprs As List(Of String)
        Dim rowNames As New List(Of String)
        Dim keyNames As New List(Of String)
        Dim keysInScript As String = ""
        Dim keyListStr As String = Nothing
        Dim selectCols As String = Nothing
        Dim colStr As String
        Dim resultSql As String
        Dim sql As String
        ' SQL alias suffixes, indexed by grid column. The same index j is also passed to
        ' getAggFunctions to choose the aggregate expression.
        Dim suffixes() As String = {"", "cnt", "sum", "avg", "var", "min", "max", "sumsq"}
        Dim tmpName As String
        Dim weightCol As String
        Dim tmpSelect As String = ""
        Dim aliasTbl As String = "asTbl"
        Dim tableDeleteScript As String

        Dim tmpSql As New List(Of String)
        Dim resultArray As New List(Of String)
        ' Grouping list for the temporary table. It starts at CNT__ and gains SUM__name for every
        ' grid row, so rows A and B give CNT__,SUM__A,SUM__B.
        Dim sumCntName As String = "CNT__"
        Dim tmpScript As String
        Dim script As String = Nothing
        Dim result As Boolean = False
        Dim weightMethodText As String = ""
        Dim parenStr As String
        Dim resultName As String
        Dim tmpMethod As String
        Dim renamePath As String

        Try
            gui = ""
            keysInScript = ""
            colStr = ""
            ' getDBInfo fills the ByRef values. Only driverName is used below, to choose quoting
            ' and the drop logic.
            m_dbScript.getDBInfo(dbSource, dbSchema, dbPassword, driverName)
            ' The default script is kept apart and placed before everything else when the script
            ' is added to scriptList at the end.
            tmpScript = m_dbScript.getDefScript(False) & "//" & vbCrLf
            Dim srcDbName = getDBName(ActiveDataInfo.Name)
            Dim srcTbl = getResultName(ActiveDataInfo.Name)
            Dim schemaName = getDBName(srcTbl)
            If schemaName <> "" Then
                schemaName = dbSchema
                schemaName = schemaName.ToUpper
            End If

            resultName = resultNameText.Text.Trim
            gui &= "結果" & "=" & resultName & vbCrLf

            Dim allresult As String = resultName
            ' The source database name qualifies the result. For example, database db1 and result
            ' agg give the table name db1.agg and the variable name db1_agg.
            Dim resultTableName As String = srcDbName & "." & allresult
            Dim resultVarName As String = resultTableName.Replace(".", "_")

            colNum = 0
            For i = 1 To aggGrid.RowCount - 1
                If checkedRow(i) Then
                    rowNames.Add(trimBrackets(aggGrid(0, i).Value))
                End If
            Next

            colNum = 0

            For Each key In keyListBox.CheckedItems
                ' Key identifiers are wrapped by quote when the driver name contains Oracle,
                ' PostgreSQL or HDB, and left bare otherwise. The same test recurs for each
                ' identifier built below.
                If driverName.IndexOf("Oracle") >= 0 Or driverName.IndexOf("PostgreSQL") >= 0 Or driverName.IndexOf("HDB") >= 0 Then
                    keyNames.Add(quote(trimBrackets(key)))
                Else
                    keyNames.Add(trimBrackets(key))
                End If
            Next

            If keyNames.Count > 0 Then

                For Each colNum In keyListBox.CheckedIndices
                    keysInScript &= trimBrackets(keyListBox.Items(colNum).ToString) & ifoJoinDelm
                Next

                keysInScript = deleteEndDelm(keysInScript, ifoJoinDelm)
            End If

            If StrComp(weightComboBox.SelectedItem.ToString(), "なし") <> 0 Then

                colStr = trimBrackets(weightComboBox.SelectedItem.ToString)
            End If
            weightCol = colStr

            If weightRecordRadio.Checked Then
                tmpMethod = quote("")
                weightMethodText = "レコード値を変換"
            Else
                tmpMethod = quote("重み付")
                weightMethodText = "統計的重み付け"
            End If


            ' Name of the intermediate table that holds the source rows joined with their
            ' per-column calculations.
            tmpName = getAutoName(resultName & "__TMP_", clsNameIdx, False)

            ' resultArray holds the aliases and selectExprs the matching expressions. Both start with
            ' the key names and are appended together, so index i pairs an expression with its
            ' alias in the select below.
            resultArray = New List(Of String)(keyNames)
            selectExprs = New List(Of String)(keyNames)
            tmpSql = New List(Of String)
            ' Every grid row is processed, ticked or not, so sumCntName and tmpSql cover unticked
            ' columns too, while resultArray and selectExprs gain entries only for ticked
            ' statistics.
            For i = 1 To aggGrid.RowCount - 1
                targetCol = trimBrackets(aggGrid(0, i).Value.ToString)
                tmpColName = "SUM__" & targetCol
                If driverName.IndexOf("HDB") >= 0 Then
                    tmpColName = quote(tmpColName)
                End If
                sumCntName &= "," & tmpColName

                gui &= "列" & i.ToString & "=" & targetCol & ","

                For j = 1 To aggGrid.ColumnCount - 1
                    currentCol = "0" & ifoJoinDelm

                    If CBool(aggGrid(j, i).Value) Then
                        currentCol = "1" & ifoJoinDelm
                        If driverName.IndexOf("HDB") >= 0 Then
                            resultArray.Add(quote(targetCol & "_" & suffixes(j)))
                        Else
                            resultArray.Add(targetCol & "_" & suffixes(j))
                        End If
                        ' The aggregate expression comes from m_dbScript and depends on the
                        ' statistic index, the column, the weight column and the weighting method.
                        selectExprs.Add(m_dbScript.getAggFunctions(j, targetCol, weightCol, tmpMethod))
                    End If

                    gui &= currentCol
                Next

                gui = deleteEndDelm(gui, ifoJoinDelm)
                gui &= vbCrLf

                ' Without keys, a single CNT__ expression is added once, while the first row is
                ' processed. It sums the weight column under statistical weighting and otherwise
                ' counts the first grid column.
                If keyNames.Count = 0 And tmpSql.Count = 0 Then
                    If weightCol <> "" And tmpMethod = quote("重み付") Then

                        If driverName.IndexOf("Oracle") >= 0 Or driverName.IndexOf("PostgreSQL") >= 0 Or driverName.IndexOf("HDB") >= 0 Then
                            tmpSql.Add("sum(" & quote(weightCol) & ") as CNT__")
                        Else
                            tmpSql.Add("sum(" & weightCol & ") as CNT__")
                        End If
                    Else
                        If driverName.IndexOf("Oracle") >= 0 Or driverName.IndexOf("PostgreSQL") >= 0 Or driverName.IndexOf("HDB") >= 0 Then
                            tmpSql.Add("count(" & quote(targetCol) & ") as CNT__")
                        Else
                            tmpSql.Add("count(" & targetCol & ") as CNT__")
                        End If
                    End If
                End If

                tmpColName = "Calc_" & targetCol
                If driverName.IndexOf("HDB") >= 0 Then
                    tmpColName = quote(tmpColName)
                End If
                ' One calculation fragment per grid row, named Calc_ plus the column. The keyed
                ' form of tmpSelect wraps each fragment in one closing parenthesis.
                tmpSql.Add(m_dbScript.getAggTmpScripts(srcTbl, aliasTbl, tmpColName, targetCol, keyNames, weightCol, tmpMethod))

            Next

            resultSql = "select "
            If rowNames.Count > 0 Then
                For i = 0 To resultArray.Count - 1

                    selectCols = selectCols & selectExprs(i) & " as " & resultArray(i) & ","
                Next

                selectCols = deleteEndDelm(selectCols, ifoJoinDelm)
                resultSql &= selectCols & " from " & tmpName
                ' The grouping always ends with sumCntName, so the CNT__ and SUM__ columns of the
                ' intermediate table take part in every group.
                If keyNames.Count = 0 Then
                    resultSql &= " group by " & sumCntName
                Else
                    For Each key In keyNames
                        keyListStr = keyListStr & key & ","
                    Next
                    resultSql &= " group by " & keyListStr & sumCntName
                End If
            ElseIf keyNames.Count > 0 Then
                For Each key In keyNames
                    keyListStr = keyListStr & key & ","
                Next

                ' The count-only path reads the source table directly and never uses the
                ' intermediate table.
                If driverName.IndexOf("HDB") >= 0 Then
                    resultSql &= keyListStr & "count(*) as " & quote("sum")
                Else
                    resultSql &= keyListStr & "count(*) as sum"
                End If
                ' Only this branch strips the trailing delimiter. In the statistic branch the
                ' trailing comma is followed by sumCntName.
                keyListStr = deleteEndDelm(keyListStr, ifoJoinDelm)
                resultSql &= " from " & srcTbl & " group by " & keyListStr
            Else
                ' Neither statistics nor keys: the method fails without emitting anything.
                GoTo ERROR_EXIT
            End If

            ' When outputDB is 2, no table is dropped or created: the intermediate table is made as
            ' for the other types, then the result is only selected and keeps its bare name.
            If outputDB <> vmsOutputDbType.Memory Then

                ' Oracle and HDB names are upper-cased, and the old table is dropped only when the
                ' existence query returns exactly one row. Other drivers issue the drop directly.
                If driverName.IndexOf("Oracle") >= 0 Then
                    allresult = allresult.ToUpper
                    resultTableName = srcDbName & "." & allresult
                    resultVarName = resultTableName.Replace(".", "_")
                    sql = m_dbScript.getConfirmTableScriptForOracle(allresult)
                    script = m_dbScript.getVAPRunScript(sql, "result") & vbCrLf

                    sql = m_dbScript.getDeleteTableScript(allresult, outputDB)
                    script &= "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(sql, "") & "}" & vbCrLf

                ElseIf driverName.IndexOf("HDB") >= 0 Then
                    allresult = allresult.ToUpper
                    resultTableName = srcDbName & "." & allresult
                    resultVarName = resultTableName.Replace(".", "_")
                    sql = m_dbScript.getConfirmTableScriptForHana(allresult)
                    script = m_dbScript.getVAPRunScript(sql, "result") & vbCrLf

                    sql = m_dbScript.getDeleteTableScript(allresult, outputDB)
                    script &= "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(sql, "") & "}" & vbCrLf

                Else
                    sql = m_dbScript.getDeleteTableScript(allresult, outputDB)
                    script = m_dbScript.getVAPRunScript(sql, "") & vbCrLf
                End If
            End If

            ' The intermediate table is made only when a statistic is ticked: only then does resultSql
            ' read from it, and only then does the grid have value rows.
            If rowNames.Count > 0 Then
                ' The intermediate table keeps every source column and adds the calculated
                ' columns.
                tmpSelect = "select " & aliasTbl & ".*,"
                If keyNames.Count <= 0 Then
                    ' Without keys, the calculations come from one subquery over the whole source
                    ' table, cross-joined to every source row.
                    tmpSelect &= " Calc_Tbl.* from " & srcTbl & " " & aliasTbl & ",(select "

                    For i = 0 To tmpSql.Count - 1
                        tmpSelect &= tmpSql(i) & ","
                    Next
                    tmpSelect = deleteEndDelm(tmpSelect, ",")

                    ' The subquery alias is written without "as" for Oracle and with "as" for the
                    ' other drivers.
                    If driverName.IndexOf("Oracle") >= 0 Then
                        tmpSelect &= " from " & srcTbl & ") Calc_Tbl"
                    Else
                        tmpSelect &= " from " & srcTbl & ") as Calc_Tbl"
                    End If
                Else

                    ' With keys, CNT__ is taken from the first grid row's Calc_ fragment and one
                    ' SUM__ column is taken from each row's fragment.
                    targetCol = trimBrackets(aggGrid(0, 1).Value.ToString)
                    tmpColName = "Calc_" & targetCol
                    If driverName.IndexOf("HDB") >= 0 Then
                        tmpColName = quote(tmpColName)
                    End If
                    tmpSelect &= " " & tmpColName & ".CNT__ as CNT__,"

                    For i = 1 To aggGrid.RowCount - 1
                        targetCol = trimBrackets(aggGrid(0, i).Value.ToString)
                        tmpColName = "Calc_" & targetCol
                        sumColName = "SUM__" & targetCol
                        If driverName.IndexOf("HDB") >= 0 Then
                            tmpColName = quote(tmpColName)
                            sumColName = quote(sumColName)
                        End If
                        tmpSelect &= " " & tmpColName & ".SUM__ as " & sumColName & ","

                    Next
                    tmpSelect = deleteEndDelm(tmpSelect, ",")
                    tmpSelect &= " from "
                    ' One opening parenthesis per grid row matches the one closing parenthesis
                    ' appended after each fragment. With keys, tmpSql holds exactly one fragment
                    ' per row, so two rows give (( source asTbl fragment1) fragment2).
                    parenStr = New String("("c, aggGrid.RowCount - 1)
                    tmpSelect &= parenStr
                    tmpSelect &= " " & srcTbl & " " & aliasTbl & " "

                    For i = 0 To tmpSql.Count - 1
                        tmpSelect &= tmpSql(i) & ")"
                    Next
                End If


                ' The intermediate table is always created with the Memory output type, whatever
                ' outputDB is.
                script &= m_dbScript.getCreateTableScript(tmpName, tmpSelect, vmsOutputDbType.Memory, False) & vbCrLf
            End If

            If outputDB <> vmsOutputDbType.Memory Then
                ' The result table is created from resultSql, which reads the intermediate table
                ' when statistics are ticked.
                script &= m_dbScript.getCreateTableScript(allresult, resultSql, outputDB, False) & vbCrLf

                ' delete tables just after creating them -----
                tableDeleteScript = m_dbScript.getDeleteTableScript(tmpName, vmsOutputDbType.Memory)
                ' The intermediate table is only read while the result table is created, so it is
                ' dropped immediately afterwards.
                script &= m_dbScript.getVAPRunScript(tableDeleteScript, "") & vbCrLf

                ' When binary output is requested, the result table is also fetched into the
                ' variable that the dump below writes.
                If outputVdt Then
                    script &= m_dbScript.getResultVAPRunScript(allresult, resultVarName) & vbCrLf
                End If
            Else
                ' For Memory output the names stay unqualified, and the result is only selected
                ' into a variable named after the result.
                resultTableName = allresult
                resultVarName = allresult
                script &= m_dbScript.getSelectTableScript(allresult, resultSql) & vbCrLf
            End If


            If outputVdt Then
                renamePath = m_vmsObj.getOneTempFile & ".vdt"
                ' The dump runs only when the variable exists, and the temporary path is recorded
                ' in outputTable. Otherwise the DB marker records that the result stays in the
                ' database.
                script &= "if(not is.null(" & resultVarName & ")){dump_to_file(" & resultVarName & ", " & quote(renamePath) & ");} //" & vbCrLf
                outputTable.Add(resultTableName, renamePath)
            Else
                outputTable.Add(resultTableName, "DB")
            End If

            gui &= keyStr & "=" & keysInScript & vbCrLf
            gui &= weightStr & "=" & colStr & vbCrLf
            gui &= weightMethodStr & "=" & weightMethodText & vbCrLf
            gui &= countKeyStr & "=" & vbCrLf
            ' The flag is saved as 0 or 1 and the output type as its number, which setParameter
            ' reads back into OutputVdtCheck and DBTypeCombo.
            gui &= "バイナリ出力=" & CStr(Convert.ToInt32(outputVdt)) & vbCrLf

            gui &= "出力形式=" & CStr(outputDB) & vbCrLf


            ' The header uses the qualified table name, unlike the other generators, which use the
            ' bare result name.
            gui = "## " & resultTableName & vbCrLf & "操作=4" & vbCrLf & gui

            scriptList.Add(tmpScript & script)

        Catch ex As Exception
            GoTo ERROR_EXIT
        End Try

        result = True
ERROR_EXIT:

        Return result

    End Function

    ''' <summary>
    ''' VAPスクリプト生成
    ''' </summary>
    ''' <param name="outputTable">出力テーブル情報</param>
    ''' <param name="scriptList">スクリプトリスト</param>
    ''' <param name="gui">パラメータ格納用テーブル</param>
    ''' <param name="msg">メッセージ</param>
    ''' <returns>処理結果</returns>
    Public Overrides Function makeScriptFileVAP(ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim currentCol As String
        Dim colStr As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim colNum As Integer
        Dim row As String
        Dim keysInScript As String = ""
        Dim rowNames As New List(Of String)
        Dim keyNames As New List(Of String)
        Dim resultNames As New List(Of String)
        Dim SumCountNames As New List(Of String)
        Dim result As Boolean = False
        ' Same suffix tables as makeScriptFileBD, with the same roles.
        Dim suffixes() As String = {"", "件数", "合計", "平均", "分散", "最小", "最大", "二乗和", "積"}

        Dim suffixes1() As String = {"件数", "合計", "二乗和", "最小", "最大", "積"}

        Dim weightMethodText As String = ""
        Dim script As String
        Dim quotedWeightCol As String
        Dim tmpMethod As String = ""

        gui = ""

        '新規データ名の取得と格納
        Dim resultName As String = resultNameText.Text.Trim
        gui &= "結果" & "=" & resultName & vbCrLf

        ' Fresh temporary .vdt path for the result, recorded in outputTable under the result name.
        Dim renamePath As String = m_vmsObj.getOneTempFile & ".vdt"

        Try
            colNum = 0
            For i = 1 To aggGrid.RowCount - 1
                If checkedRow(i) Then
                    rowNames.Add(trimBrackets(aggGrid(0, i).Value))
                End If
            Next

            colNum = 0

            For Each row In keyListBox.CheckedItems
                keyNames.Add(trimBrackets(row))
            Next
            If keyNames.Count > 0 Then

                For Each colNum In keyListBox.CheckedIndices
                    keysInScript &= trimBrackets(keyListBox.Items(colNum).ToString) & ifoJoinDelm
                Next
                keysInScript = deleteEndDelm(keysInScript, ifoJoinDelm)

            End If

            If StrComp(weightComboBox.SelectedItem.ToString(), "なし") <> 0 Then

                colStr = trimBrackets(weightComboBox.SelectedItem.ToString)
            End If
            quotedWeightCol = quote(colStr)
            If weightRecordRadio.Checked Then
                tmpMethod = quote("")
                weightMethodText = "レコード値を変換"
            Else
                tmpMethod = quote("重み付")
                weightMethodText = "統計的重み付け"
            End If

            resultNames = New List(Of String)(keyNames)
            For i = 1 To aggGrid.RowCount - 1
                gui &= "列" & i.ToString & "=" & trimBrackets(aggGrid(0, i).Value.ToString) & ","

                For j = 1 To aggGrid.ColumnCount - 1
                    currentCol = "0" & ifoJoinDelm
                    If CBool(aggGrid(j, i).Value) Then
                        currentCol = "1" & ifoJoinDelm
                        resultNames.Add(trimBrackets(aggGrid(0, i).Value) & "." & suffixes(j))
                    End If

                    gui &= currentCol
                Next

                gui = deleteEndDelm(gui, ifoJoinDelm)
                gui &= vbCrLf
            Next
            SumCountNames = New List(Of String)(keyNames)
            For Each row In rowNames
                For Each suffix In suffixes1

                    SumCountNames.Add(row & "." & suffix)

                Next
            Next
            ' The input is read and dumped to its own temporary .vdt file, and that single file is
            ' what the engine call receives.
            script = "table = read_file(" + quote(ActiveDataInfo.DataPath) + ");" & vbCrLf
            script &= "filePath = paste(get_a_temp_file(), "".vdt"");" & vbCrLf
            script &= "dump_to_file(table, filePath);" & vbCrLf
            makeScriptAsTable("targetColNames", rowNames, script)
            makeScriptAsTable("keyColNames", keyNames, script)
            script &= "weightColName = " + quotedWeightCol + ";" & vbCrLf
            script &= "weightMethod = " + tmpMethod + ";" & vbCrLf
            makeScriptAsTable("resultColNames", resultNames, script)
            makeScriptAsTable("aggregateColNames", SumCountNames, script)
            ' Same parameters as the parallel engine call, but with one file path and no parallel
            ' count.
            script &= "result = aggregate_bd_block(filePath,targetColNames,keyColNames,weightColName,weightMethod);" & vbCrLf

            ' Same mean and variance derivation from the count, sum and sum of squares as in
            ' makeScriptFileBD.
            If rowNames.Count > 0 Then
                script &= "result(aggregateColNames) = result;" & vbCrLf
                script &= "rowCol = result(paste(targetColNames,"".件数""));" & vbCrLf
                script &= "sumXCol = result(paste(targetColNames,"".合計""));" & vbCrLf
                script &= "sumX2Col = result(paste(targetColNames,"".二乗和""));" & vbCrLf
                script &= "meanXCol(paste(targetColNames,"".平均"")) = sumXCol/rowCol;" & vbCrLf
                script &= "varXCol(paste(targetColNames,"".分散"")) = sumX2Col/rowCol - meanXCol^2;" & vbCrLf
                script &= "result = cbind(result,meanXCol,varXCol);" & vbCrLf
                script &= resultName & " = result(resultColNames);" & vbCrLf
            Else
                script &= resultName & "(rbind(resultColNames,""件数"")) = result;" & vbCrLf
            End If
            script &= "dump_to_file(" + resultName + ifoJoinDelm + quote(renamePath) & "); //" & vbCrLf

            gui &= keyStr & "=" & keysInScript & vbCrLf
            gui &= weightStr & "=" & colStr & vbCrLf
            gui &= weightMethodStr & "=" & weightMethodText & vbCrLf
            ' Unlike makeScriptFileBD, no parallel count is saved here.
            gui &= countKeyStr & "=" & vbCrLf

            gui = "## " & resultName & vbCrLf & "操作=4" & vbCrLf & gui

            outputTable.Add(resultName, renamePath)

            scriptList.Add(script)

        Catch ex As Exception
            GoTo ERROR_EXIT
        End Try

        result = True
ERROR_EXIT:

        Return result
    End Function


    ''' <summary>
    ''' オブジェクトセル選択時処理
    ''' </summary>
    Public Sub AggGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Agg_DataGrid.CellClick
        Dim rowIndex As Integer
        Dim clmIndex As Integer
        Dim index As Integer

        ' A Shift+click is handled by AggGrid_CellMouseDown, so toggling below happens only
        ' without Shift.
        rowIndex = e.RowIndex
        clmIndex = e.ColumnIndex

        'Shiftキー押下中判定
        If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) <> Keys.Shift Then
            ' Clicking a statistic cell in the select-all row sets every row of that column, row 0
            ' included, to the inverse of row 0's value. For example, if row 0 is unticked, the
            ' whole column becomes ticked.
            If rowIndex = 0 And clmIndex > 0 Then
                Dim checked As Boolean = CBool(aggGrid(clmIndex, 0).Value)

                For index = 0 To aggGrid.RowCount - 1
                    aggGrid(clmIndex, index).Value = Not checked
                Next
            ElseIf rowIndex > 0 And clmIndex > 0 Then
                ' A data cell is toggled on its own. Column 0 and header clicks change nothing
                ' here.
                aggGrid(clmIndex, rowIndex).Value = Not (aggGrid(clmIndex, rowIndex).Value)
            End If
        End If

        ' Keeps the count-only box in step with the grid: cleared when any statistic is ticked,
        ' set when none is. Setting it runs its handler, which clears all ticks.
        If checkAllRow() Then
            countCheckBox.Checked = False
        Else
            countCheckBox.Checked = True
        End If

        ' Commits the programmatic values so that the grid does not keep a pending edit.
        aggGrid.EndEdit()
    End Sub

    ''' <summary>
    ''' With Shift held, the value of the first selected cell is copied across the rectangle between
    ''' that cell and the clicked cell. Row 0 and column 0 are excluded on both ends.
    ''' </summary>
    Public Sub AggGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Agg_DataGrid.CellMouseDown

        With aggGrid
            If .SelectedCells.Count > 0 Then
                Dim startX As Integer = .SelectedCells(0).ColumnIndex
                Dim startY As Integer = .SelectedCells(0).RowIndex

                'Shiftキー押下中判定
                If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift And
                    startX > 0 And startY > 0 And
                    e.ColumnIndex > 0 And e.RowIndex > 0 Then

                    'コピーする範囲を決定
                    Dim minX As Integer = Math.Min(startX, e.ColumnIndex)
                    ' The bounds are ordered, so dragging up or left fills the same rectangle as
                    ' dragging down or right.
                    Dim maxX As Integer = Math.Max(startX, e.ColumnIndex)
                    Dim minY As Integer = Math.Min(startY, e.RowIndex)
                    Dim maxY As Integer = Math.Max(startY, e.RowIndex)

                    Dim i As Integer
                    Dim j As Integer

                    For i = minX To maxX
                        For j = minY To maxY
                            ' The anchor cell lies inside the rectangle and is written with its
                            ' own value, so it keeps its value throughout the loop.
                            .Item(i, j).Value = .Item(startX, startY).Value
                        Next
                    Next
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' キーリストボックスクリック時処理(Shift+クリック)
    ''' </summary>
    Public Sub KeyListBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agg_KeyListBox.Click
        Dim selectedIndex As Integer

        With keyListBox

            ' The selection has already moved to the clicked item, while
            ' m_checkedListBoxPreviousIndex still holds the previous click.
            selectedIndex = .SelectedIndex
            'Shiftキー押下中判定
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift And selectedIndex >= 0 And m_checkedListBoxPreviousIndex >= 0 Then
                '選択範囲を決定し、クリックされた項目と前回クリックされた項目の間の項目チェック状態を設定する

                Dim min As Integer = Math.Min(selectedIndex, m_checkedListBoxPreviousIndex)
                Dim max As Integer = Math.Max(selectedIndex, m_checkedListBoxPreviousIndex)

                ' Every item from the anchor to the clicked item, inclusive, takes the anchor's
                ' check state.
                For i = min To max
                    .SetItemChecked(i, .GetItemChecked(m_checkedListBoxPreviousIndex))
                Next
            ElseIf selectedIndex <> m_checkedListBoxPreviousIndex And selectedIndex >= 0 Then
                ' A plain click toggles the item, but only when it differs from the recorded
                ' anchor. Clicking the same item again without Shift leaves its state unchanged.
                .SetItemChecked(selectedIndex, Not .GetItemChecked(selectedIndex))
            End If
        End With

        ' The clicked item becomes the anchor for the next click.
        m_checkedListBoxPreviousIndex = selectedIndex
    End Sub

    Public Sub KeyListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agg_KeyListBox.SelectedIndexChanged
        Dim selectedIndex As Integer

        With keyListBox

            selectedIndex = .SelectedIndex
            ' A selection change from the keyboard moves the range anchor to the new index. A
            ' click's change is left to KeyListBox_Click, which needs the previous click's index.
            If System.Windows.Forms.Control.MouseButtons = MouseButtons.None Then m_checkedListBoxPreviousIndex = selectedIndex
        End With
    End Sub


    ''' <summary>
    ''' 「列数をカウント」チェックボックスのチェック状態が変わったときの処理
    ''' </summary>
    Public Sub CountCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agg_CountCheckBox.CheckedChanged
        ' Checking the box clears every statistic tick, the select-all row included, which turns
        ' the step into a per-key count.
        If countCheckBox.Checked Then
            For i = 1 To aggGrid.ColumnCount - 1
                For j = 0 To aggGrid.RowCount - 1
                    aggGrid(i, j).Value = False
                Next
            Next
            aggGrid.EndEdit()
        Else
            ' Clearing the box is accepted only while some statistic is ticked. Otherwise it is
            ' set again, which re-enters this handler and clears the already empty grid.
            If checkAllRow() = False Then
                countCheckBox.Checked = True
            End If
        End If
    End Sub

End Class
