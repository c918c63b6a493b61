Option Explicit On
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid


''' <summary>
''' Lets the user define named row selections and turns them into scripts for file (VAP), big data
''' (BD), database tables and views, or R data. The grid holds three bands: BandGroup rows are
''' results, BandCondition rows are column conditions joined by かつ or または, and BandDetail rows list
''' the distinct values of a string column. The makeScriptFile methods turn each result into a
''' positive script and an optional NOT script, and setParameter rebuilds the grid from the saved
''' text they write into gui. Column statistics and distinct values are read only on demand and are
''' cached per data path and column.
''' </summary>
Public Class clsRowSelection
    Inherits vmsDataHandling.clsBase
    ''' <summary>
    ''' Default result names come from getAutoName with this prefix and clsNameIdx. RowSel_AddResult
    ''' swaps in RClsName when RModCommon.isForR is set, so R results get the other prefix.
    ''' </summary>
    Private clsName As String = "行選択"
    Private RClsName As String = "RowSel"
    ''' <summary>
    ''' Counter passed to getAutoName together with the prefix. Within the class only
    ''' IncrProductNumber raises it, so successive auto names depend on the caller invoking that
    ''' method.
    ''' </summary>
    Private clsNameIdx As Integer = 1
    ''' <summary>
    ''' Script text built once in the constructor. getScriptResultBD puts it in front of the
    ''' big-data prelude only when a condition refers to the row-number variable, because only then
    ''' does each file need its starting row.
    ''' </summary>
    Private lineNumberScript As String
    ''' <summary>
    ''' Name of the row-number variable in generated VAP and BD conditions. getScriptCondition
    ''' writes it for the --行番号-- pseudo column and getScriptResultBD searches for it.
    ''' getProCondScriptBD and getScriptResultVAP spell the same name literally, so changing only
    ''' this value leaves the definitions and the conditions out of step.
    ''' </summary>
    Private lineNumberStr As String = "rIndex"
    ''' <summary>
    ''' Private copy of the active data's column names and types, plus the --行番号-- column that
    ''' setInfo appends. It stays Nothing until setInfo builds it. colNameSimulation and
    ''' getDataItemsValueList test for that, and colNameIndex returns -2 on the resulting exception.
    ''' </summary>
    Private dataSheetInfo As DataSheetInfo = Nothing
    ''' <summary>
    ''' Operators offered for 文字列 columns. Items are added with a data value only, and the close-up
    ''' handler stores that data value in 条件演算, where the script builders compare it.
    ''' </summary>
    Private strOperateList As Infragistics.Win.ValueList
    ''' <summary>
    ''' Relational operators for numeric and row-number columns. Their data values go straight into
    ''' the generated conditions, except that getScriptConditionDB turns "==" into "=" for tables
    ''' and views.
    ''' </summary>
    Private relOperateList As Infragistics.Win.ValueList
    ''' <summary>
    ''' The second set of names is shown only for file (VAP) and R data.
    ''' </summary>
    Private rangeData1ColName As String() = {"最小", "平均", "最大"}
    ''' <summary>
    ''' A range cache entry holds six values: the three of rangeData1ColName first, then these
    ''' three. Slots 3 to 5 therefore belong to 1Q, 中央値 and 3Q.
    ''' </summary>
    Private rangeData2ColName As String() = {"1Q", "中央値", "3Q"}
    ''' <summary>
    ''' Marks a value not yet computed, both in grid cells and in the cached contents.
    ''' </summary>
    Private notCalc As String = "***"
    ''' <summary>
    ''' Used for every statistic written to the range cache and the cells. For example, 1234.5
    ''' becomes "1234.50" and 0.5 becomes "0.50".
    ''' </summary>
    Private rangeDataFormat As String = "#0.00"
    Private percentFormat As String = "###.#0"
    ''' <summary>
    ''' Shown in 最小 while writeRangeData reads statistics. A successful read overwrites it through
    ''' writeRangeCell, and every failure path puts back the value saved before the read.
    ''' </summary>
    Private duringCalc As String = "計算中..."
    ''' <summary>
    ''' Default maximum number of string values to list. setInitialize and setInfo write it into
    ''' strMaxText, and checkStrMaxText(True) falls back to it when the text is not an integer.
    ''' </summary>
    Private defMaxRow As Integer = 100
    ''' <summary>
    ''' Threshold for the slow-load prompts. It is compared with the data's row count and with the
    ''' maximum display count.
    ''' </summary>
    Private maxRow As Integer = 500000
    ''' <summary>
    ''' Caches of TempInfoColumn, keyed by data path and column name.
    ''' </summary>
    Private rangeDataInfo As ArrayList = New ArrayList()
    ''' <summary>
    ''' Cache of string details. Contents are triples of value, count and percentage, with *** in
    ''' the last two slots while counts are unknown. Display records whether counts were stored (2)
    ''' or not (0).
    ''' </summary>
    Private strDataInfo As ArrayList = New ArrayList()
    ''' <summary>
    ''' Last list returned by getDataItemsValueList, which setInfo assigns to the 列名 column of the
    ''' condition band.
    ''' </summary>
    Private dataItemsList As ValueList = Nothing

    ''' <summary>
    ''' Debounce timer for typing in 対象. CellChange restarts it, and the Tick handler stops it
    ''' before syncing the checkboxes of editRow.
    ''' </summary>
    Private inputTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Condition row whose 対象, 条件演算 or checkbox changed last. The timer tick and the 条件演算 close-up
    ''' both sync checkboxes for this row. reflectBandDetailCheck returns at once when it is
    ''' Nothing.
    ''' </summary>
    Private editRow As UltraWinGrid.UltraGridRow
    ''' <summary>
    ''' Menu for the detail band. MouseDown attaches it to the grid only on a right click over a
    ''' detail row and detaches it on every other press.
    ''' </summary>
    Private bandDetailContextMenu As System.Windows.Forms.ContextMenuStrip
    Private menuItem_reload As ToolStripMenuItem
    Private menuItem_allSelect, menuItem_allUnselect, menuItem_calc As ToolStripMenuItem
    ''' <summary>
    ''' Condition row whose detail rows were right-clicked, set in MouseDown. All four menu handlers
    ''' read it, so they rely on that right click having happened first.
    ''' </summary>
    Private contextMenuRow As UltraWinGrid.UltraGridRow
    Friend WithEvents RowSel_UltraGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    ''' <summary>
    ''' lastCell is the anchor of a Shift-click range in the detail band, and currentCell is the
    ''' other end. MouseDown sets them, and CellChange fills the range and then moves the anchor to
    ''' currentCell.
    ''' </summary>
    Private lastCell As Infragistics.Win.UltraWinGrid.UltraGridCell = Nothing
    Private currentCell As Infragistics.Win.UltraWinGrid.UltraGridCell = Nothing
    ''' <summary>
    ''' rowSelGrid, strMaxText and dataSource are read but never assigned inside the class, so they
    ''' must be set before setInitialize, setInfo or any grid event. Events arrive through
    ''' RowSel_UltraGrid while all other access goes through rowSelGrid, so the handlers act on the
    ''' right grid only when both name the same one.
    ''' </summary>
    Public rowSelGrid As UltraWinGrid.UltraGrid
    Public strMaxText As TextBox
    Public dataSource As UltraWinDataSource.UltraDataSource

    ''' <summary>
    ''' Builds the operator lists, the line-number script, the debounce timer and the detail context
    ''' menu. Nothing here touches the grid or the data source, so the object can be created before
    ''' those fields are assigned.
    ''' </summary>
    Public Sub New()
        relOperateList = New ValueList
        With relOperateList
            ' Data values are the script operators and the text is full-width. Conditions use the
            ' data value.
            .ValueListItems.Add(">", "＞")
            .ValueListItems.Add(">=", "≧")
            .ValueListItems.Add("==", "＝")
            .ValueListItems.Add("<", "＜")
            .ValueListItems.Add("<=", "≦")
            .ValueListItems.Add("!=", "≠")
        End With
        strOperateList = New ValueList
        With strOperateList
            ' These exact strings are compared in getScriptCondition, checkResultObject and
            ' reflectBandDetailCheck, so renaming an item breaks those checks.
            .ValueListItems.Add("次のいずれか")
            .ValueListItems.Add("次のいずれか以外")
            .ValueListItems.Add("次の文字を含む")
            .ValueListItems.Add("次の文字を含まない")
            .ValueListItems.Add("次の文字で始まる")
            .ValueListItems.Add("次の文字で終わる")
            .ValueListItems.Add("空である")
            .ValueListItems.Add("空でない")
            .ValueListItems.Add("正規表現")
        End With
        ' Builds the running start row of each data file. For two files of 100 and 50 rows, rows
        ' becomes {0, 100}, and that is bound to table as a second column.
        lineNumberScript = "n = 0; rows = { n };" + vbCrLf
        lineNumberScript += "for ( vdtFiles in as.list( table ) ) {" + vbCrLf
        ' Stops once rows has one entry per file, so cbind gets matching row counts.
        lineNumberScript += "   if ( nrow( rows ) >= nrow( table ) ) { break; }" + vbCrLf
        lineNumberScript += "   vdt = read_binary( vdtFiles );" + vbCrLf
        lineNumberScript += "   n = n + nrow( vdt );" + vbCrLf
        lineNumberScript += "   rows = rbind( rows, n );" + vbCrLf
        lineNumberScript += "}" + vbCrLf
        lineNumberScript += "table = cbind( table, rows );" + vbCrLf
        'コンポーネントの初期化処理
        Me.inputTimer = New System.Windows.Forms.Timer()

        'イベントハンドラを追加する
        AddHandler Me.inputTimer.Tick, AddressOf inputTimer_Tick

        ' Debounce delay in milliseconds for typing in 対象.
        Me.inputTimer.Interval = 1200

        ' Menu items in order: 更新, a separator, 全て選択, 全て非選択, a separator, then *** の値表示. Each
        ' handler works on contextMenuRow.
        Me.bandDetailContextMenu = New System.Windows.Forms.ContextMenuStrip()

        Me.menuItem_reload = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItem_reload.Text = "更新"
        AddHandler Me.menuItem_reload.Click, AddressOf Me.menuItemReload_Click
        Me.bandDetailContextMenu.Items.Add(Me.menuItem_reload)
        Me.bandDetailContextMenu.Items.Add(New ToolStripSeparator())
        Me.menuItem_allSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItem_allSelect.Text = "全て選択"
        AddHandler Me.menuItem_allSelect.Click, AddressOf Me.menuItemAllSelect_Click
        Me.bandDetailContextMenu.Items.Add(Me.menuItem_allSelect)
        Me.menuItem_allUnselect = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItem_allUnselect.Text = "全て非選択"
        AddHandler Me.menuItem_allUnselect.Click, AddressOf Me.menuItemAllUnselect_Click
        Me.bandDetailContextMenu.Items.Add(Me.menuItem_allUnselect)
        Me.bandDetailContextMenu.Items.Add(New ToolStripSeparator())
        Me.menuItem_calc = New System.Windows.Forms.ToolStripMenuItem()
        ' The label refers to the *** placeholder because this item fills in counts and
        ' percentages that are still unread.
        Me.menuItem_calc.Text = "*** の値表示"
        AddHandler Me.menuItem_calc.Click, AddressOf Me.menuItemCalc_Click
        Me.bandDetailContextMenu.Items.Add(Me.menuItem_calc)
    End Sub

    ''' <summary>
    ''' Toggles the joiner of a condition row. Any text other than かつ, including an empty joiner
    ''' left on a later row, becomes かつ. MouseDown and DoubleClickCell both call it for clicks on
    ''' 条件結合.
    ''' </summary>
    Private Sub changeCondStr(ByVal cell As UltraWinGrid.UltraGridCell)
        ' The first condition has no joiner, so it is never toggled.
        If cell.Row.Index > 0 Then
            If cell.Value.ToString.Trim = "かつ" Then
                cell.Value = "または"
            Else
                cell.Value = "かつ"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Values under 10 are raised to 10. Text that is not an integer, such as "12.5" or an empty
    ''' string, becomes defMaxRow when defValue is True, and -1 otherwise.
    ''' </summary>
    Private Function checkStrMaxText(ByVal defValue As Boolean) As Integer
        ' -1 survives only when the text is not an integer and defValue is False. The close-up
        ' handler uses that result to refuse a column change.
        Dim ret As Integer = -1
        Try
            ' Convert.ToInt32 on text throws for non-integer text and for values outside Int32, so
            ' "12.5", "" and "99999999999" all land in the Catch.
            ret = Convert.ToInt32(strMaxText.Text)
            ' For example, "3" prints the message and returns 10 after rewriting the text box, so
            ' later reads of strMaxText see the raised value.
            If ret < 10 Then
                CallPrintMsgToVMS("文字列の最大表示個数は10以上にしてください。")
                ret = 10
                strMaxText.Text = ret.ToString()
            End If
        Catch ex As Exception
            ' With defValue False the text box keeps the bad text as typed.
            If defValue = True Then
                ret = defMaxRow
                strMaxText.Text = defMaxRow.ToString()
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Checks each row's names in order: names accepted by isGoodName, existing names needing
    ''' overwrite confirmation or rejection, duplicates, and then reserved words.
    ''' </summary>
    Private Function checkResultName() As Boolean
        'ダブっているかを認識するために、HashTableを使って高速化を図る。
        Dim errMsg As String = ""
        ' Filled by reference from getDBInfo for every row. Only dbName and dbType are used here.
        Dim dbName As String = ""
        Dim schName As String = ""
        Dim pswd As String = ""
        Dim dbType As String = ""
        Dim i, j As Integer
        Dim dataNames As ArrayList
        Dim existNames As ArrayList
        Dim existHash As Hashtable

        ' Called first so that the loop below compares names against AllDataNames as set by this
        ' call.
        Call CallGetAllDataNames()
        Dim childNode As TreeNode
        'データ名を一旦全部リストに入れる。
        dataNames = New ArrayList
        existNames = New ArrayList
        existHash = New Hashtable()
        ' Hashtable.Add throws on a duplicate key, so child node texts must be unique.
        For Each childNode In modCommon.ActiveDataInfo.Node.Nodes
            existHash.Add(childNode.Text, childNode.Name)
        Next
        ' First pass: validates each row's names and sorts every collision into existNames or
        ' dataNames. No collision message appears until all rows are scanned.
        For i = 0 To dataSource.Rows.Count - 1
            '---------------------------------------------------------------------
            '結果名
            Dim strResult As String = dataSource.Rows(i).Item("結果名").ToString.Trim
            Dim strNotResult As String = dataSource.Rows(i).Item("NOT結果名").ToString.Trim
            '空白と特定の予約語がないかをチェック　データ名チェック
            If Not isGoodName(strResult, errMsg) Then
                ' Activating the cell moves grid focus to the offending name before the message
                ' box appears.
                Me.rowSelGrid.Rows(i).Cells("結果名").Activate()
                ' The message for an empty name differs between the first row and later rows.
                If errMsg = "" Then
                    errMsg = "結果名を入力してください。"
                    If i > 0 Then
                        errMsg = "空欄の結果名があります。"
                    End If
                End If
                MsgBoxExclaModal(errMsg)
                checkResultName = False
                Exit Function
            End If

            ' A rejected NOT name stops the check only when isGoodName gave a message.
            If Not isGoodName(strNotResult, errMsg) Then
                Me.rowSelGrid.Rows(i).Cells("NOT結果名").Activate()
                If errMsg <> "" Then
                    MsgBoxExclaModal(errMsg)
                    checkResultName = False
                    Exit Function
                End If
            End If


            '===========================================================
            '空白と特定の予約語がないかをチェック　データ名チェック

            Call m_dbScript.getDBInfo(dbName, schName, pswd, dbType)
            ' For these database types, names are compared upper-cased.
            If dbName IsNot Nothing Then
                If dbType.IndexOf("Oracle") >= 0 Then
                    strResult = strResult.ToUpper
                    strNotResult = strNotResult.ToUpper

                ElseIf dbType.IndexOf("HDB") >= 0 Then
                    strResult = strResult.ToUpper
                    strNotResult = strNotResult.ToUpper
                End If
            End If


            ' existHash keys are compared exactly, so a name typed in lower case matches an
            ' upper-case node only after the Oracle or HDB conversion above.
            If existHash.ContainsKey(strResult) Then
                existNames.Add(existHash(strResult))
            End If
            If existHash.ContainsKey(strNotResult) Then
                existNames.Add(existHash(strNotResult))
            End If
            ' A name that is also a child of the active node is left out here. It is handled only
            ' as an overwrite, never as a hard error.
            For Each str As String In AllDataNames
                If str <> Nothing Then
                    If Strings.StrComp(strResult, str) = 0 Or Strings.StrComp(strNotResult, str) = 0 Then
                        If Not existHash.ContainsKey(str) Then
                            dataNames.Add(str)
                        End If
                    End If
                End If
            Next

        Next

        'OverwriteResult配列を作る
        ReDim m_overwriteResult(-1)
        ' Names already under the active data node only need overwrite confirmation. Their list
        ' stays in m_overwriteResult unless the user cancels.
        If existNames.Count > 0 Then
            'あれば「上書きしますか」確認ダイアローグを出す。
            m_overwriteResult = CType(existNames.ToArray(GetType(String)), String())
            ' ShowDialog receives the node names to overwrite. Any result other than Cancel keeps
            ' them in m_overwriteResult.
            Dim confirmDialogResult As DialogResult = frmConfirmResult.ShowDialog(m_overwriteResult)
            If confirmDialogResult = DialogResult.Cancel Then
                ReDim m_overwriteResult(-1)
                Return False
            End If
        End If

        ' Any other existing data name is a hard error.
        If dataNames.Count > 0 Then
            'なければ「エラーメッセージを出す」
            Dim fixedNames As String() = CType(dataNames.ToArray(GetType(String)), String())
            ' For example, colliding names A and B appear as "A, B" in the message.
            Dim sg As String = String.Join(", ", fixedNames)
            MsgBoxExclaModal("結果名" + vbCrLf + vbCrLf + "   " + sg + vbCrLf + vbCrLf + "は既に存在しています。結果名を変更して実行してください。")
            Return False
        End If

        ' Second pass, reached only after the overwrite dialog was accepted. It checks repeats
        ' among result names, reserved words, and every NOT name.
        For i = 0 To dataSource.Rows.Count - 1
            '---------------------------------------------------------------------
            '結果名
            Dim strResult As String = dataSource.Rows(i).Item("結果名").ToString.Trim


            '自分自身を除いて他に同じ行がないか
            For j = i + 1 To dataSource.Rows.Count - 1
                Dim strResult2 As String = dataSource.Rows(j).Item("結果名").ToString.Trim
                If (Strings.StrComp(strResult, strResult2) = 0) Then
                    MsgBoxExclaModal("結果名「" & strResult & "」が重複しています。")
                    checkResultName = False
                    Exit Function
                End If
            Next

            '予約語かどうかをチェック　データ名チェック
            If ((modCommon.ActiveDataInfo.Type = DataType.IsTable) Or (modCommon.ActiveDataInfo.Type = DataType.IsView)) _
            AndAlso CallRevWord(strResult) Then
                MsgBoxExclaModal("結果名「" + strResult + "」は予約語のため使用できません。")
                checkResultName = False
                Exit Function
            ElseIf (modCommon.ActiveDataInfo.Type = DataType.IsRData) AndAlso
                    (CallRRevWord(strResult) Or (Strings.StrComp(strResult, "VRPOriginalInput") = 0)) Then
                MsgBoxExclaModal("結果名「" + strResult + "」は予約語のため使用できません。")
                checkResultName = False
                Exit Function
            End If

            ' Every NOT name is checked against this row's result name, repeats among NOT names,
            ' and reserved words. For R data, VRPOriginalInput is also reserved.
            For j = 0 To dataSource.Rows.Count - 1
                '---------------------------------------------------------------------
                'NOT結果名
                Dim strNot As String = dataSource.Rows(j).Item("NOT結果名").ToString().Trim()

                'NOT結果がない場合
                If strNot = "" Then
                    Continue For
                End If

                If Not isGoodName(strNot, errMsg) Then
                    Me.rowSelGrid.Rows(j).Cells("NOT結果名").Activate()
                    MsgBoxExclaModal(errMsg)
                    Return False
                End If

                '結果名と自分自身を除いて他になるかどうか
                If (Strings.StrComp(strResult, strNot) = 0) Then
                    MsgBoxExclaModal("結果名「" + strResult + "」とNOT結果名「" + strNot + "」が重複しています。")
                    Return False
                End If

                '他に同じNOT結果がないかどうか（自分自身を除いて）
                For k As Integer = j + 1 To dataSource.Rows.Count - 1
                    Dim strNot2 As String = dataSource.Rows(k).Item("NOT結果名").ToString().Trim()
                    If strNot = strNot2 Then
                        MsgBoxExclaModal("NOT結果名「" + strNot + "」が重複しています。")
                        Return False
                    End If
                Next

                '予約語かどうかをチェック　データ名チェック
                If ((modCommon.ActiveDataInfo.Type = DataType.IsTable) Or (modCommon.ActiveDataInfo.Type = DataType.IsView)) _
                AndAlso CallRevWord(strNot) Then
                    MsgBoxExclaModal("結果名「" + strNot + "」は予約語のため使用できません。")
                    checkResultName = False
                    Exit Function
                ElseIf (modCommon.ActiveDataInfo.Type = DataType.IsRData) AndAlso
                        (CallRRevWord(strNot) Or (Strings.StrComp(strNot, "VRPOriginalInput") = 0)) Then
                    MsgBoxExclaModal("結果名「" + strNot + "」は予約語のため使用できません。")
                    checkResultName = False
                    Exit Function
                End If

            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Turns one condition row into an R expression for getScriptResultRData. strAndOr becomes " |
    ''' " or " &amp; ", strCondDef is always set to empty, and gui receives the five raw fields
    ''' joined by commas. Any exception makes it return False.
    ''' </summary>
    Private Function getScriptConditionRData(ByVal dataRowParent As UltraWinDataSource.UltraDataRow,
                                       ByRef strCondDef As String, ByRef strCond As String,
                                       ByRef strAndOr As String, ByRef gui As String) As Boolean
        Dim strTarget As String

        Try
            strAndOr = dataRowParent.Item("条件結合").ToString.Trim
            ' gui collects joiner, column, type, operator and target in that order, for example
            ' かつ,name,文字列,次のいずれか,A,B, where the target keeps its own commas.
            gui += strAndOr
            If strAndOr = "" Then
                strAndOr = ""
            ElseIf strAndOr = "または" Then
                strAndOr = " | "
            Else
                strAndOr = " & "
            End If
            Dim colName As String = dataRowParent.Item("列名").ToString.Trim
            gui += "," + colName
            Dim colTypeStr As String = dataRowParent.Item("列属性").ToString.Trim
            gui += "," + colTypeStr
            Dim colOpeStr As String = dataRowParent.Item("条件演算").ToString.Trim
            gui += "," + colOpeStr

            strTarget = dataRowParent.Item("対象").ToString()
            ' The empty tests take no target, so any stale text in 対象 is ignored.
            If colOpeStr = "空である" Or colOpeStr = "空でない" Then
                strTarget = ""
            End If
            gui += "," + strTarget

            strCondDef = ""
            If colTypeStr = "文字列" Then
                ' A trailing comma from the checkbox selection leaves an empty last element in
                ' targetStrs.
                Dim targetStrs As String() = strTarget.Split(CChar(","))
                strCond = ModRScript.getRegularExpScript(colOpeStr, colName, targetStrs)
            Else
                strCond = ModRScript.getMathScript(colOpeStr, colName, strTarget)
                ' The pseudo column maps to rIndex, which getScriptResultRData defines as 1 to
                ' nrow(input).
                If colName.IndexOf("--行番号--") >= 0 Then
                    strCond = "rIndex " + colOpeStr + strTarget

                Else
                    ' For example, column x with ">=" and "3" gives input[,<x quoted by
                    ' modCommon.quote>]>=3, with no spaces added.
                    strCond = "input[," + modCommon.quote(colName) + "]" + colOpeStr + strTarget

                End If

            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' SQL counterpart of getScriptCondition for tables and views. Joiners become " or " and " and
    ''' ", and the column name is quoted only for some database types. String conditions are built
    ''' by m_dbScript.getRegularExpScript, and strCondDef is always empty.
    ''' </summary>
    Private Function getScriptConditionDB(ByVal dataRowParent As UltraWinDataSource.UltraDataRow,
                                       ByRef strCondDef As String, ByRef strCond As String,
                                       ByRef strAndOr As String, ByRef gui As String) As Boolean

        Dim dbName As String = ""
        Dim schName As String = ""
        Dim pswd As String = ""
        Dim dbType As String = ""
        Dim strTarget As String

        Try
            strAndOr = dataRowParent.Item("条件結合").ToString.Trim
            gui += strAndOr
            If strAndOr = "" Then
                strAndOr = ""
            ElseIf strAndOr = "または" Then
                strAndOr = " or "
            Else
                strAndOr = " and "
            End If
            Dim colName As String = dataRowParent.Item("列名").ToString.Trim
            gui += "," + colName
            Dim colTypeStr As String = dataRowParent.Item("列属性").ToString.Trim
            gui += "," + colTypeStr
            Dim colOpeStr As String = dataRowParent.Item("条件演算").ToString.Trim
            ' Tables and views take "=" for equality, so the "==" value from relOperateList is
            ' converted.
            If ((Strings.StrComp(colOpeStr, "==", CompareMethod.Binary) = 0) _
            And ((ActiveDataInfo.Type = DataType.IsTable) Or (ActiveDataInfo.Type = DataType.IsView))) Then
                colOpeStr = "="
            End If
            gui += "," + colOpeStr

            ' Unlike the other two builders, this one keeps the target as typed for the empty
            ' tests too.
            strTarget = dataRowParent.Item("対象").ToString()
            gui += "," + strTarget

            ' Called for each condition to learn the database type that decides the quoting below.
            Call m_dbScript.getDBInfo(dbName, schName, pswd, dbType)
            ' Column names are quoted only for these database types.
            If (dbType.IndexOf("Oracle") >= 0) Or (dbType.IndexOf("PostgreSQL") >= 0) Or (dbType.IndexOf("HDB") >= 0) Then
                colName = quote(colName)
            End If

            If colTypeStr = "文字列" Then
                strCondDef = ""
                Dim targetStrs As String() = strTarget.Split(CChar(","))
                ' The split target list and the operator text go unchanged to m_dbScript, which
                ' builds the string test.
                strCond = m_dbScript.getRegularExpScript(colOpeStr, colName, targetStrs)
            Else
                strCondDef = ""
                If colName.IndexOf("--行番号--") >= 0 Then
                    ' A row-number condition is emitted as " rownum..." with a leading space.
                    ' getScriptResultDB looks for "rownum" in this text.
                    strCond = " rownum" + colOpeStr + strTarget
                Else
                    ' For example, price with ">" and "100" gives price>100 on a database that
                    ' does not quote names.
                    strCond = colName + colOpeStr + strTarget
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' VAP-script builder used for file and big-data results. Besides the condition, it can return
    ''' a pattern definition in strCondDef, which the callers emit before the condition that refers
    ''' to it by id.
    ''' </summary>
    Private Function getScriptCondition(ByVal dataRowParent As UltraWinDataSource.UltraDataRow,
                                        ByRef strCondDef As String, ByRef strCond As String,
                                        ByRef strAndOr As String, ByRef gui As String) As Boolean
        Dim strTarget As String

        Try
            strAndOr = dataRowParent.Item("条件結合").ToString.Trim
            gui += strAndOr
            ' An empty joiner marks the first condition. The callers also drop the joiner of the
            ' first non-empty condition they keep.
            If strAndOr = "" Then
                strAndOr = ""
            ElseIf strAndOr = "または" Then
                strAndOr = " or "
            Else
                strAndOr = " and "
            End If
            Dim colName As String = dataRowParent.Item("列名").ToString.Trim
            gui += "," + colName
            Dim colTypeStr As String = dataRowParent.Item("列属性").ToString.Trim
            gui += "," + colTypeStr
            Dim colOpeStr As String = dataRowParent.Item("条件演算").ToString.Trim
            gui += "," + colOpeStr

            strTarget = dataRowParent.Item("対象").ToString()
            ' The empty tests take no target, so any stale text in 対象 is ignored.
            If colOpeStr = "空である" Or colOpeStr = "空でない" Then
                strTarget = ""
            End If
            gui += "," + strTarget

            If colTypeStr = "文字列" Then
                ' The id uses this condition's index under its result, so it is unique within one
                ' result's script.
                Dim id As String = "pat" + CStr(dataRowParent.Index + 1)
                Dim targetStrs As String() = strTarget.Split(CChar(","))
                ' Builds one pattern vector per condition. For example, a target of "A,B," becomes
                ' pat1 = { "A", "B" };. Empty entries after the first are dropped, which removes
                ' the trailing comma left by the checkbox selection.
                strCondDef = """" + targetStrs(0) + """"
                strCond = ""
                For i = 1 To targetStrs.Length - 1
                    If targetStrs(i) = "" Then
                        Continue For
                    End If
                    strCondDef += ", " + """" + targetStrs(i) + """"
                Next
                strCondDef = id + " = { " + strCondDef + " };"
                ' An operator not listed here leaves strCond empty. The callers skip empty
                ' conditions when joining, so such a row drops out of the script.
                Select Case colOpeStr
                    Case "次のいずれか"
                        ' For example, column name with pattern pat1 gives belong( table( "name"
                        ' ), pat1 ).
                        strCond = "belong( table( """ + colName + """ ), " + id + " )"
                    Case "次のいずれか以外"
                        strCond = "not belong( table( """ + colName + """ ), " + id + " )"
                    Case "次の文字を含む"
                        strCond = "is.substr( " + id + ", table( """ + colName + """ ) )"
                    Case "次の文字を含まない"
                        strCond = "not is.substr( " + id + ", table( """ + colName + """ ) )"
                    Case "次の文字で始まる"
                        ' paste with "^" anchors each pattern at the start. The ends-with case
                        ' below appends "$" instead.
                        strCond = "is.substr.reg( paste( ""^"", " + id + " ), table( """ + colName + """) )"
                    Case "次の文字で終わる"
                        strCond = "is.substr.reg( paste( " + id + ", ""$"" ), table( """ + colName + """) )"
                    Case "空である"
                        ' Compares the column with an empty string literal.
                        strCond = "table( """ + colName + """) == """""
                    Case "空でない"
                        strCond = "table( """ + colName + """) != """""
                    Case "正規表現"
                        strCond = "is.substr.reg( " + id + ", table( """ + colName + """) )"
                    Case Else
                End Select

            Else
                strCondDef = ""
                ' The row-number pseudo column becomes the rIndex variable that the result scripts
                ' define.
                If colName = "--行番号--" Then
                    ' For example, "<=" and "100" give rIndex <= 100.
                    strCond = Me.lineNumberStr + " " + colOpeStr + " " + strTarget

                Else
                    ' For example, column x with ">" and "3" gives table( "x" ) > 3.
                    strCond = "table( """ + colName + """ ) " + colOpeStr + " " + strTarget

                End If

            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Appends the opening of the per-file procedure myFunction to script and leaves its brace
    ''' open. getScriptResultBD then appends the pattern definitions and the sel line inside it. The
    ''' line-number lines are written only when existLineNumber is True.
    ''' </summary>
    Protected Sub getProCondScriptBD(ByRef script As String, existLineNumber As Boolean)

        script = script + "myFunction = procedure( inputFilePath, outputFolder, &outputFilePath ) {" + vbCrLf
        If existLineNumber Then
            ' nIndex is the starting row offset that lineNumberScript bound as column 2. It must
            ' be read before inputFilePath is replaced by its first cell below.
            script += "   nIndex = cell( inputFilePath, 2, 1 );" + vbCrLf
        End If
        ' With parallel runs, each call receives a row of the file list, so the path is taken from
        ' its first cell.
        If NParallel >= 2 Then
            script += "   inputFilePath = cell( inputFilePath, 1, 1 );" + vbCrLf
        End If
        ' Splits the input path so its second part can be joined to outputFolder, with a single
        ' backslash as the separator.
        script += "   inputFilePath.split = split.path( inputFilePath );" + vbCrLf
        script += "   outputFilePath = paste( outputFolder,inputFilePath.split(2),sep=""\"" );" + vbCrLf

        ' Each call of the procedure reads only its own file into table, so conditions and rIndex
        ' refer to that file's rows.
        script += "   table = read_binary( inputFilePath );" + vbCrLf
        If existLineNumber Then
            ' Continues the global row numbers across files. With an offset of 100 and a 50-row
            ' file, rIndex is 101 to 150.
            script += "   rIndex = { nIndex+1:nIndex+nrow(table) };" + vbCrLf
        End If

    End Sub


    ''' <summary>
    ''' Builds the R scripts for one result: a shared prelude, then one scriptList entry for the
    ''' positive name and one for the NOT name. Both names go into outputTable with the value
    ''' "RData". The return value is "name" or "name,notname", and guiScript gains one line per
    ''' condition. Nothing is returned on any failure.
    ''' </summary>
    Private Function getScriptResultRData(ByVal rObjName As String, ByVal dataRowParent As UltraWinDataSource.UltraDataRow, ByVal idx As Integer,
                                    ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef guiScript As String) As String

        Dim strScriptFirst As String = ""
        Dim condDefArray As String() = Nothing
        Dim andOrArray As String() = Nothing
        Dim guiArray As String() = Nothing

        Try
            ' Both entries start with the same prelude, so each can run on its own.
            strScriptFirst = "input <- " + ActiveDataInfo.RName + vbCrLf
            ' rIndex is always defined for R data, so row-number conditions need no extra setup.
            strScriptFirst += "rIndex <- { 1:nrow(input) }" + vbCrLf
            Dim outputName As String
            Dim childrenRow As UltraWinDataSource.UltraDataRow
            Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection = dataRowParent.GetChildRows(0)
            ' Arrays are sized to the number of conditions. With no conditions, ReDim (-1) gives
            ' empty arrays and condStr stays empty.
            ReDim condDefArray(childrenRows.Count - 1)
            ReDim andOrArray(childrenRows.Count - 1)
            Dim condArray(childrenRows.Count - 1) As String
            ReDim guiArray(childrenRows.Count - 1)
            For i = 0 To childrenRows.Count - 1
                childrenRow = childrenRows.Item(i)
                ' One failing condition aborts the whole result with Nothing, which
                ' makeScriptFileRData turns into False.
                If getScriptConditionRData(childrenRow, condDefArray(i), condArray(i), andOrArray(i), guiArray(i)) = False Then
                    Return Nothing
                End If
            Next

            For i = 0 To childrenRows.Count - 1
                ' getScriptConditionRData always leaves strCondDef empty, so this loop adds
                ' nothing for R data.
                If condDefArray(i) <> "" Then
                    strScriptFirst += condDefArray(i) + vbCrLf
                End If
            Next

            Dim condStr As String = ""
            ' Empty conditions are skipped and the joiner of the first kept condition is dropped.
            ' For example, A, then an empty row, then または C gives A | C.
            For i = 0 To childrenRows.Count - 1
                If Trim(condArray(i)) <> "" Then
                    If condStr = "" Then
                        condStr = condArray(i)
                    Else
                        condStr += andOrArray(i) + condArray(i)
                    End If
                End If
            Next
            Dim script As String

            '======================================================
            'Postiveなデータ名
            If condStr <> "" Then
                'Postiveなデータ名
                outputName = dataRowParent.Item("結果名").ToString.Trim
                script = "condition <- " + condStr + vbCrLf
                ' vrp.RRowSelection receives the input data and the logical condition, and its
                ' result is stored under the result name.
                script += outputName + " <- vrp.RRowSelection(input, condition)" + vbCrLf
                ' Appends the result to the list named rObjName, creating the list when it is
                ' still empty.
                script += "if(length(" + rObjName + ")==0){"
                script += rObjName + " <<- list(" + outputName + "=" + outputName + ")}else{"
                script += rObjName + " <<- c(" + rObjName + "," + outputName + "=list(" + outputName + "))} #" + vbCrLf
                ' OrderedDictionary.Add throws on a duplicate key, which is one reason
                ' checkResultName rejects repeated result and NOT names.
                outputTable.Add(outputName, "RData")
                ' The return value lists the names written for this result, for example A or
                ' A,notA, and becomes the 結果N line.
                getScriptResultRData = outputName
                scriptList.Add(strScriptFirst + script)

                'Negativeなデータ名
                outputName = dataRowParent.Item("NOT結果名").ToString.Trim
                If outputName <> "" Then
                    ' condition is not assigned in this entry. It negates the value left by the
                    ' positive entry, which is added to scriptList just before it.
                    script = "condition <- !(condition)" + vbCrLf
                    script += outputName + " <- vrp.RRowSelection(input, condition)" + vbCrLf
                    script += "if(length(" + rObjName + ")==0){"
                    script += rObjName + " <<- list(" + outputName + "=" + outputName + ")}else{"
                    script += rObjName + " <<- c(" + rObjName + "," + outputName + "=list(" + outputName + "))} #" + vbCrLf
                    outputTable.Add(outputName, "RData")
                    getScriptResultRData = getScriptResultRData + "," + outputName
                    scriptList.Add(strScriptFirst + script)
                End If

                'GUI画面の表示保存のためのスクリプト
                For i = 0 To childrenRows.Count - 1
                    ' For example, the second condition of the first result is saved as 結果1.条件2=
                    ' followed by its GUI text.
                    guiScript += "結果" + (idx + 1).ToString() + ".条件" + (i + 1).ToString() + "=" + guiArray(i) + vbCrLf
                Next

            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds the big-data scripts for one result. Each scriptList entry is the file-list prelude
    ''' followed by a complete per-file procedure: one for the positive name and one for the NOT
    ''' name. Each output gets its own temporary .vdt path in outputTable. Returns the names joined
    ''' by a comma, or Nothing.
    ''' </summary>
    Private Function getScriptResultBD(ByVal dataRowParent As UltraWinDataSource.UltraDataRow, ByVal idx As Integer,
                                    ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList,
                                    ByRef guiScript As String, ByRef msg As String, ByRef deleteOK As String) As String

        Dim strScriptFirst As String
        Dim outputName As String
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
        Dim childrenRow As UltraWinDataSource.UltraDataRow
        Dim existLineNumber As Boolean = False
        Dim script As String = ""
        Dim postScript As String = ""
        Dim vdtFile As String = ""
        Dim strPreScript As String = ""
        Dim condScriptParall As String = ""

        Try
            childrenRows = dataRowParent.GetChildRows(0)
            ' Here table holds the list of data files, which the parallel prelude and
            ' lineNumberScript iterate over.
            strPreScript = "table = read_file(" + modCommon.quote(ActiveDataInfo.DataPath) + ");" + vbCrLf
            If NParallel >= 2 Then
                ' With two or more parallel runs, the prelude also defines filePathList and
                ' nparallel for the rest of the script.
                condScriptParall = "filePathList = as.list( table );" + vbCrLf
                condScriptParall += "nparallel = " + NParallel.ToString + ";" + vbCrLf
            End If

            Dim condDefArray(childrenRows.Count - 1) As String
            Dim guiArray(childrenRows.Count - 1) As String
            Dim andOrArray(childrenRows.Count - 1) As String
            Dim condArray(childrenRows.Count - 1) As String
            For i = 0 To childrenRows.Count - 1
                childrenRow = childrenRows.Item(i)
                ' In argument order, condDefArray receives the pattern definition, condArray the
                ' condition, andOrArray the and/or joiner and guiArray the GUI text.
                If getScriptCondition(childrenRow, condDefArray(i), condArray(i), andOrArray(i), guiArray(i)) = False Then
                    Return Nothing
                End If
            Next

            For i = 0 To childrenRows.Count - 1
                If condDefArray(i) <> "" Then
                    script += condDefArray(i) + vbCrLf
                End If
            Next

            Dim condStr As String = ""
            For i = 0 To childrenRows.Count - 1
                If Trim(condArray(i)) <> "" Then
                    If condStr = "" Then
                        condStr = condArray(i)
                    Else
                        ' No parentheses are added, so mixed and/or follows the script's own
                        ' precedence.
                        condStr += andOrArray(i) + condArray(i)
                    End If
                End If
            Next
            ' Row numbering is added only when some condition contains the rIndex name. Otherwise
            ' lineNumberScript is left out and the files are not read to count rows.
            If condStr.IndexOf(lineNumberStr) >= 0 Then
                existLineNumber = True
                ' lineNumberScript must come after read_file and before as.list, so that every
                ' entry of filePathList carries its row offset.
                condScriptParall = strPreScript + lineNumberScript + condScriptParall
            Else
                condScriptParall = strPreScript + condScriptParall
            End If

            'Potiveな結果名
            If condStr <> "" Then
                outputName = dataRowParent.Item("結果名").ToString.Trim()
                strScriptFirst = ""
                '終了処理　第一段階
                getProCondScriptBD(strScriptFirst, existLineNumber)
                strScriptFirst += script
                strScriptFirst += "   result = sel ( " + condStr + ", table );" + vbCrLf
                ' outputFolder1 names a folder for this result under BigDataProperty.OutputFolder.
                ' It is handed to getEndCondScriptBD together with the script built so far.
                postScript = "outputFolder1 = " + modCommon.quote(modCommon.BigDataProperty.OutputFolder + "\" + outputName) + "; //" + vbCrLf
                getEndCondScriptBD(outputName, postScript, strScriptFirst)
                ' Each output gets a name from getOneTempFile with .vdt appended. The dump below
                ' writes there only when the result is not null.
                vdtFile = m_vmsObj.getOneTempFile & ".vdt"
                strScriptFirst += "if(not is.null( " + outputName + " )){ dump_to_file(" + outputName + ", " + quote(vdtFile) + "); } //" + vbCrLf
                outputTable.Add(outputName, vdtFile)
                getScriptResultBD = outputName
                ' The prelude is repeated in front of every entry, so each entry is
                ' self-contained.
                scriptList.Add(condScriptParall + strScriptFirst)

                'Negativeな結果名
                outputName = dataRowParent.Item("NOT結果名").ToString.Trim()
                If outputName <> "" Then
                    strScriptFirst = ""
                    '終了処理　第一段階
                    getProCondScriptBD(strScriptFirst, existLineNumber)
                    strScriptFirst += script
                    ' The whole combined condition is wrapped in not ( ... ), so every joined term
                    ' is negated together.
                    strScriptFirst += "   result = sel ( not ( " + condStr + " ), table );" + vbCrLf
                    postScript = "outputFolder1 = " + modCommon.quote(modCommon.BigDataProperty.OutputFolder + "\" + outputName) + "; //" + vbCrLf
                    getEndCondScriptBD(outputName, postScript, strScriptFirst)
                    vdtFile = m_vmsObj.getOneTempFile & ".vdt"
                    strScriptFirst += "if(not is.null( " + outputName + " )){ dump_to_file(" + outputName + ", " + quote(vdtFile) + "); } //" + vbCrLf
                    outputTable.Add(outputName, vdtFile)
                    getScriptResultBD = getScriptResultBD + "," + outputName
                    scriptList.Add(condScriptParall + strScriptFirst)
                End If

                For i = 0 To childrenRows.Count - 1
                    ' guiArray holds the GUI text of each condition, which is what gets saved as
                    ' 結果N.条件M.
                    guiScript += "結果" + (idx + 1).ToString() + ".条件" + (i + 1).ToString() + "=" + guiArray(i) + vbCrLf
                Next
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds the database scripts for one result. outputDB selects the kind of object created,
    ''' with DBOutput.outputArrowServer taking the select-only branch, and outputVdt adds a dump to
    ''' a temporary .vdt. Each entry starts with defScript. The return value lists confirmName and
    ''' the NOT name, upper-cased on Oracle and HDB.
    ''' </summary>
    Private Function getScriptResultDB(ByVal dataRowParent As UltraWinDataSource.UltraDataRow, ByVal idx As Integer,
                                       ByVal outputDB As Integer, ByVal outputVdt As Boolean,
                                       ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList,
                                       ByRef guiScript As String) As String

        Dim strScriptFirst As String
        Dim strScriptDB As String = ""
        Dim dbName As String = ""
        Dim schName As String = ""
        Dim pswd As String = ""
        Dim dbType As String = ""
        Dim outputName As String
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
        Dim childrenRow As UltraWinDataSource.UltraDataRow
        Dim script As String = ""

        Try
            childrenRows = dataRowParent.GetChildRows(0)

            Call m_dbScript.getDBInfo(dbName, schName, pswd, dbType)
            ' The same definition prefix goes in front of both entries of this result.
            Dim defScript As String = m_dbScript.getDefScript(False) + "//" + vbCrLf
            Dim confirmName As String
            ' schemaName prefixes the output names. origConfirmName, derived from the active data
            ' name, is the source passed to the filtering and row-number scripts.
            Dim schemaName As String = getDBName(ActiveDataInfo.Name)
            Dim origConfirmName As String = getResultName(ActiveDataInfo.Name)
            Dim origSchemaName As String = getDBName(origConfirmName)
            If origSchemaName <> "" Then
                origSchemaName = schName
                origSchemaName = origSchemaName.ToUpper
            End If
            ' For a node below the data root, getResultName is applied once more to
            ' origConfirmName.
            If ActiveDataInfo.Node.Level <> 0 Then   'データルート直下ではないことのチェック
                origConfirmName = getResultName(origConfirmName)
            End If
            Dim createStr As String
            Dim condDefArray(childrenRows.Count - 1) As String
            Dim guiArray(childrenRows.Count - 1) As String
            Dim andOrArray(childrenRows.Count - 1) As String
            Dim condArray(childrenRows.Count - 1) As String
            For i = 0 To childrenRows.Count - 1
                childrenRow = childrenRows.Item(i)
                ' getScriptConditionDB has already quoted the column for Oracle, PostgreSQL and
                ' HDB and turned "==" into "=".
                If getScriptConditionDB(childrenRow, condDefArray(i), condArray(i), andOrArray(i), guiArray(i)) = False Then
                    Return Nothing
                End If
                ' Access cannot use row-number conditions at all. MySQL rejects them only when
                ' outputDB is 1.
                If (dbType.IndexOf("Access") >= 0) And (condArray(i).IndexOf("rownum") >= 0) Then
                    modCommon.MsgBoxExclaModal("Access では、行番号を条件に作成することができません。")
                    Return Nothing
                End If
                If (dbType.IndexOf("MySQL") >= 0) And (condArray(i).IndexOf("rownum") >= 0) And (outputDB = 1) Then
                    modCommon.MsgBoxExclaModal("MySQL では、行番号を条件に View を作成することができません。")
                    Return Nothing
                End If
            Next

            Dim condStr As String = ""
            For i = 0 To childrenRows.Count - 1
                If Trim(condArray(i)) <> "" Then
                    If condStr = "" Then
                        condStr = condArray(i)
                    Else
                        condStr += andOrArray(i) + condArray(i)
                    End If
                End If
            Next

            'Potiveな結果のデータベース名(スキーマ.名称)
            If condStr <> "" Then
                outputName = dataRowParent.Item("結果名").ToString.Trim()
                confirmName = outputName
                outputName = schemaName + "." + confirmName
                ' Dots become underscores for the variable name in the generated script. For
                ' example, schema S and name T give S_T.
                createStr = outputName.Replace(".", "_")

                ' outputDB = 2 takes the other branch: no drop step, no schema prefix, and the
                ' name as entered.
                If outputDB <> DBOutput.outputArrowServer Then
                    ' For these databases, the name is upper-cased and the drop runs only when the
                    ' existence query returns exactly one row.
                    If dbType.IndexOf("Oracle") >= 0 Then
                        confirmName = confirmName.ToUpper()
                        outputName = schemaName + "." + confirmName
                        createStr = outputName.Replace(".", "_")
                        strScriptDB = m_dbScript.getConfirmTableScriptForOracle(confirmName)
                        strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "result") + vbCrLf
                        strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                        strScriptFirst += "if(nrow(result)==1){" + m_dbScript.getVAPRunScript(strScriptDB, "") + "}" + vbCrLf

                    ElseIf dbType.IndexOf("HDB") >= 0 Then
                        confirmName = confirmName.ToUpper()
                        outputName = schemaName + "." + confirmName
                        createStr = outputName.Replace(".", "_")
                        strScriptDB = m_dbScript.getConfirmTableScriptForHana(confirmName)
                        strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "result") + vbCrLf
                        strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                        strScriptFirst += "if(nrow(result)==1){" + m_dbScript.getVAPRunScript(strScriptDB, "") + "}" + vbCrLf

                    Else
                        ' Other databases run the drop script unconditionally before creating the
                        ' new object.
                        strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                        strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "") + vbCrLf

                    End If

                    ' Row-number conditions need the source column list, so they go through
                    ' getRowNumScript. The last argument is True here and False in the NOT branch.
                    If condStr.IndexOf("rownum") >= 0 Then
                        script = m_dbScript.getRowNumScript(origConfirmName, ActiveDataInfo.DataSheetInfo.colNames, condStr, True)
                    Else
                        script = m_dbScript.getFilteringScript(origConfirmName, condStr, True)
                    End If
                    ' The select built above becomes the body of the object created under
                    ' confirmName.
                    strScriptFirst += m_dbScript.getCreateTableScript(confirmName, script, outputDB, False) + vbCrLf
                    If outputVdt = True Then
                        strScriptFirst += m_dbScript.getResultVAPRunScript(confirmName, createStr) + vbCrLf
                    End If
                Else
                    ' No schema prefix here: the output key and the script variable are the
                    ' entered name itself.
                    outputName = confirmName
                    createStr = confirmName

                    ' The row-number term starts with a space, so its index here is at least 1.
                    If condStr.IndexOf("rownum") > 0 Then
                        script = m_dbScript.getRowNumScript(origConfirmName, ActiveDataInfo.DataSheetInfo.colNames, condStr, True)
                    Else
                        script = m_dbScript.getFilteringScript(origConfirmName, condStr, True)
                    End If
                    ' This branch builds only a select script, with no drop and no create.
                    strScriptFirst = m_dbScript.getSelectTableScript(confirmName, script) + vbCrLf
                End If
                Dim vdtFile As String
                If outputVdt = True Then
                    vdtFile = m_vmsObj.getOneTempFile & ".vdt"
                    ' With binary output, the created object is also dumped to a temporary .vdt
                    ' file. That path, not "DB", is then recorded in outputTable.
                    strScriptFirst += "if(not is.null(" + createStr + ")){dump_to_file(" + createStr + ", " + quote(vdtFile) + ");} //" + vbCrLf
                    outputTable.Add(outputName, vdtFile)
                Else
                    outputTable.Add(outputName, "DB")
                End If

                ' The return value holds the name without schema, upper-cased where converted. The
                ' outputTable keys include the schema except in the select-only branch.
                getScriptResultDB = confirmName
                scriptList.Add(defScript + strScriptFirst)

                'Negativeな結果のデータベース名(スキーマ.名称)
                outputName = dataRowParent.Item("NOT結果名").ToString.Trim()
                If outputName <> "" Then
                    confirmName = outputName
                    outputName = schemaName + "." + confirmName
                    createStr = outputName.Replace(".", "_")

                    If outputDB <> DBOutput.outputArrowServer Then
                        If dbType.IndexOf("Oracle") >= 0 Then
                            confirmName = confirmName.ToUpper()
                            outputName = schemaName + "." + confirmName
                            createStr = outputName.Replace(".", "_")
                            strScriptDB = m_dbScript.getConfirmTableScriptForOracle(confirmName)
                            strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "result") + vbCrLf
                            strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                            strScriptFirst += "if(nrow(result)==1){" + m_dbScript.getVAPRunScript(strScriptDB, "") + "}" + vbCrLf

                        ElseIf dbType.IndexOf("HDB") >= 0 Then
                            confirmName = confirmName.ToUpper()
                            outputName = schemaName + "." + confirmName
                            createStr = outputName.Replace(".", "_")
                            strScriptDB = m_dbScript.getConfirmTableScriptForHana(confirmName)
                            strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "result") + vbCrLf
                            strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                            strScriptFirst += "if(nrow(result)==1){" + m_dbScript.getVAPRunScript(strScriptDB, "") + "}" + vbCrLf

                        Else
                            strScriptDB = m_dbScript.getDeleteTableScript(confirmName, outputDB)
                            strScriptFirst = m_dbScript.getVAPRunScript(strScriptDB, "") + vbCrLf
                        End If

                        If condStr.IndexOf("rownum") >= 0 Then
                            script = m_dbScript.getRowNumScript(origConfirmName, ActiveDataInfo.DataSheetInfo.colNames, condStr, False)
                        Else
                            script = m_dbScript.getFilteringScript(origConfirmName, condStr, False)
                        End If
                        strScriptFirst += m_dbScript.getCreateTableScript(confirmName, script, outputDB, False) + vbCrLf
                        If outputVdt = True Then
                            strScriptFirst += m_dbScript.getResultVAPRunScript(confirmName, createStr) + vbCrLf
                        End If
                    Else
                        outputName = confirmName
                        createStr = confirmName

                        If condStr.IndexOf("rownum") > 0 Then
                            script = m_dbScript.getRowNumScript(origConfirmName, ActiveDataInfo.DataSheetInfo.colNames, condStr, False)
                        Else
                            script = m_dbScript.getFilteringScript(origConfirmName, condStr, False)
                        End If
                        strScriptFirst = m_dbScript.getSelectTableScript(confirmName, script) + vbCrLf
                    End If

                    If outputVdt = True Then
                        Dim notVdtFile As String
                        notVdtFile = m_vmsObj.getOneTempFile & ".vdt"
                        strScriptFirst += "if(not is.null(" + createStr + ")){dump_to_file(" + createStr + ", " + quote(notVdtFile) + ");} //" + vbCrLf
                        outputTable.Add(outputName, notVdtFile)
                    Else
                        outputTable.Add(outputName, "DB")
                    End If

                    getScriptResultDB = getScriptResultDB + "," + confirmName

                    scriptList.Add(defScript + strScriptFirst)
                End If


                ' Conditions are saved once per result, after both entries.
                For i = 0 To childrenRows.Count - 1
                    guiScript += "結果" + (idx + 1).ToString() + ".条件" + (i + 1).ToString() + "=" + guiArray(i) + vbCrLf
                Next
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds the file (VAP) scripts for one result. A prelude reads the file, defines the patterns
    ''' and, when needed, rIndex. Each output then adds its sel line and a dump to a temporary .vdt
    ''' recorded in outputTable. Returns "name" or "name,notname", or Nothing.
    ''' </summary>
    Private Function getScriptResultVAP(ByVal dataRowParent As UltraWinDataSource.UltraDataRow, ByVal idx As Integer,
                                        ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef guiScript As String) As String
        Dim strScriptFirst As String = Nothing
        Dim outputName As String
        Dim childrenRow As UltraWinDataSource.UltraDataRow
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection

        Try
            childrenRows = dataRowParent.GetChildRows(0)
            ' read_file loads the data file into table before any pattern is defined.
            strScriptFirst = "table = read_file(" + modCommon.quote(ActiveDataInfo.DataPath) + ");" + vbCrLf

            Dim condDefArray(childrenRows.Count - 1) As String
            Dim guiArray(childrenRows.Count - 1) As String
            Dim andOrArray(childrenRows.Count - 1) As String
            Dim condArray(childrenRows.Count - 1) As String
            For i = 0 To childrenRows.Count - 1
                childrenRow = childrenRows.Item(i)
                ' As in getScriptResultBD, andOrArray gets the joiner and guiArray the GUI text.
                If getScriptCondition(childrenRow, condDefArray(i), condArray(i), andOrArray(i), guiArray(i)) = False Then
                    Return Nothing
                End If
            Next

            For i = 0 To childrenRows.Count - 1
                ' Pattern definitions come before rIndex and the sel lines, so the ids exist when
                ' the conditions run.
                If condDefArray(i) <> "" Then
                    strScriptFirst += condDefArray(i) + vbCrLf
                End If
            Next

            Dim condStr As String = ""
            For i = 0 To childrenRows.Count - 1
                If Trim(condArray(i)) <> "" Then
                    If condStr = "" Then
                        condStr = condArray(i)
                    Else
                        ' For example, x > 3 followed by a または row with y <= 5 gives: table( "x" )
                        ' > 3 or table( "y" ) <= 5
                        condStr += andOrArray(i) + condArray(i)
                    End If
                End If
            Next
            ' rIndex is defined only when a condition uses the row-number pseudo column.
            If (condStr.IndexOf("rIndex") >= 0) Then
                strScriptFirst += "rIndex = { 1:nrow(table) };" + vbCrLf
            End If

            If condStr <> "" Then

                'Potiveなデータ名
                outputName = dataRowParent.Item("結果名").ToString.Trim
                ' For example, result R1 with condition table( "x" ) > 3 gives R1 = sel ( table(
                ' "x" ) > 3, table );
                Dim script As String = outputName + " = sel ( " + condStr + ", table );" + vbCrLf

                Dim vdtFile As String = m_vmsObj.getOneTempFile & ".vdt"
                script += "if(not is.null(" + outputName + ")){dump_to_file(" + outputName + ", " + quote(vdtFile) + ");} //" + vbCrLf
                outputTable.Add(outputName, vdtFile)
                getScriptResultVAP = outputName
                ' The NOT entry reuses the same prelude string, so both entries define identical
                ' patterns.
                scriptList.Add(strScriptFirst + script)
                'Negativeなデータ名
                outputName = dataRowParent.Item("NOT結果名").ToString.Trim
                If outputName <> "" Then
                    ' Negates the whole combined condition, with the same pattern definitions and
                    ' rIndex as the positive entry.
                    script = outputName + " = sel ( not ( " + condStr + " ), table );" + vbCrLf
                    vdtFile = m_vmsObj.getOneTempFile & ".vdt"
                    script += "if(not is.null(" + outputName + ")){dump_to_file(" + outputName + ", " + quote(vdtFile) + ");} //" + vbCrLf
                    outputTable.Add(outputName, vdtFile)
                    getScriptResultVAP = getScriptResultVAP + "," + outputName
                    scriptList.Add(strScriptFirst + script)
                End If

                For i = 0 To childrenRows.Count - 1
                    guiScript += "結果" + (idx + 1).ToString() + ".条件" + (i + 1).ToString() + "=" + guiArray(i) + vbCrLf
                Next

            Else
                ' A result whose conditions are all empty yields Nothing, and makeScriptFileVAP
                ' then returns False.
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Validates the condition contents of every result row. The first failure shows a message and
    ''' returns False; an exception also returns False, but without a message.
    ''' </summary>
    Private Function checkResultObject() As Boolean

        Dim childrenRow As UltraWinDataSource.UltraDataRow
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection

        Try
            Dim opeStr As String
            Dim colOpeStr As String
            Dim targetStr As String
            For i = 0 To dataSource.Rows.Count - 1
                Dim row1 As UltraWinDataSource.UltraDataRow = dataSource.Rows.Item(i)
                Dim resultName As String = row1.Item("結果名").ToString.Trim
                childrenRows = row1.GetChildRows(0)
                For j = 0 To childrenRows.Count - 1
                    childrenRow = childrenRows.Item(j)
                    opeStr = childrenRow.Item("列属性").ToString.Trim
                    colOpeStr = childrenRow.Item("条件演算").ToString.Trim
                    ' 対象 is read untrimmed, so a target of one space is not treated as empty by
                    ' the check below.
                    targetStr = childrenRow.Item("対象").ToString()
                    ' A comma splits patterns only for the one-of operators; the matching and
                    ' regex operators take a single pattern.
                    If (targetStr.IndexOf(",") >= 0) And ((colOpeStr = "次の文字を含む") Or
                    (colOpeStr = "次の文字を含まない") Or (colOpeStr = "次の文字で始まる") Or (colOpeStr = "次の文字で終わる") Or (colOpeStr = "正規表現")) Then
                        modCommon.MsgBoxExclaModal("文字列マッチング（正規表現）では（,）で区切った複数個のパターンを入力できません。")
                        Return False
                    End If
                    ' Only the empty tests may have an empty target.
                    If Not ((colOpeStr = "空である") Or (colOpeStr = "空でない")) And (targetStr = "") Then
                        modCommon.MsgBoxExclaModal("結果名「" + resultName + "」の条件対象に空欄があります。")
                        Return False
                    End If
                    ' Non-string columns need a numeric target.
                    If Not (opeStr = "文字列") And (IsNumeric(targetStr) = False) Then
                        modCommon.MsgBoxExclaModal("結果名「" + resultName + "」の条件対象の数値が正しくありません。")
                        Return False
                    End If
                Next
            Next

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Looks up a name in the private dataSheetInfo, whose last column is --行番号--. For example,
    ''' with columns a, b and --行番号--, " b " returns 1.
    ''' </summary>
    Private Function colNameIndex(ByVal cName As String) As Integer

        Try
            Dim i As Integer

            For i = 0 To dataSheetInfo.colNames.Length - 1
                If (Strings.StrComp(Strings.Trim(cName), dataSheetInfo.colNames(i), CompareMethod.Binary) = 0) Then Return i
            Next
            ' Returns -1 for an unknown name and -2 on an exception, for example when
            ' dataSheetInfo is Nothing. Only the argument is trimmed.
            Return -1
        Catch ex As Exception
            Return -2
        End Try

    End Function

    ''' <summary>
    ''' Stores the items of strData as the cache entry for colName under the active data path,
    ''' replacing any entry for the same pair.
    ''' </summary>
    Private Sub saveDataInfo(ByVal colName As String, ByVal display As Integer, ByVal strData As ArrayList, ByRef info As ArrayList)
        Dim i As Integer
        Dim target As New TempInfoColumn()

        target.DataPath = ActiveDataInfo.DataPath
        target.ColName = colName
        target.Display = display
        For i = 0 To strData.Count - 1
            ' Items are added one by one to the entry's own list, so later changes to the strData
            ' list do not alter the cache.
            target.Contents.Add(strData.Item(i))
        Next
        Dim target1 As TempInfoColumn
        ' Each data path and column pair keeps at most one entry. The old entry is removed and the
        ' new one is appended last.
        For i = 0 To info.Count - 1
            target1 = CType(info(i), TempInfoColumn)
            If (target1.DataPath = target.DataPath) And (target1.ColName = target.ColName) Then
                info.RemoveAt(i)
                Exit For
            End If
        Next
        info.Add(target)

    End Sub

    ''' <summary>
    ''' Updates only the Display level of an existing entry for colName under the active data path.
    ''' With no such entry nothing changes.
    ''' </summary>
    Private Sub saveExtendedInfoDisplay(ByVal colName As String, ByVal display As Integer, ByRef info As ArrayList)
        Dim target As TempInfoColumn
        For Each target In info
            If (Strings.StrComp(target.DataPath, ActiveDataInfo.DataPath) = 0) _
                And (Strings.StrComp(target.ColName, colName) = 0) Then
                target.Display = display
                Return
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns False when the entry for colName holds any *** slot, which means its quartiles or
    ''' counts were not read yet.
    ''' </summary>
    Private Function getDsRangeInfoFull(ByVal colName As String, ByVal info As ArrayList) As Boolean
        ' Starts True, so a column with no cache entry also counts as full.
        Dim ret As Boolean = True
        Dim target As TempInfoColumn
        For Each target In info
            If (Strings.StrComp(target.DataPath, ActiveDataInfo.DataPath) = 0) _
                And (Strings.StrComp(target.ColName, colName) = 0) Then

                For Each content As String In target.Contents
                    If content = notCalc Then
                        ret = False
                        Exit For
                    End If
                Next
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Tells whether the cache holds at least row entries for colName. The slow-load prompts use it
    ''' so that a cached column opens without asking.
    ''' </summary>
    Private Function existDetailColumn(ByVal colName As String, ByVal info As ArrayList, ByVal row As Integer) As Boolean

        Dim i As Integer = -1
        Dim target As TempInfoColumn = Nothing
        Try
            i = -1
            For j = 0 To info.Count - 1
                target = CType(info(j), TempInfoColumn)
                If (target.DataPath = ActiveDataInfo.DataPath) And (target.ColName = colName) Then
                    i = j
                    Exit For
                End If
            Next

            ' After a fruitless loop, target points at the last entry, but i is still -1, so this
            ' line returns first.
            If i < 0 Then Return False
            If target Is Nothing Then Return False
            ' Contents holds triples of value, count and percentage. For example, 300 items mean
            ' 100 entries, so a row of 100 passes and 101 fails.
            If target.Contents.Count / 3 < row Then Return False

            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Reads a cached entry for colName into display and rltArraylist and returns True, or returns
    ''' False so the caller reads fresh data. Items are appended, so callers pass a new list.
    ''' </summary>
    Private Function setDetailColumn(ByVal colName As String, ByVal info As ArrayList, ByRef display As Integer, ByRef rltArraylist As ArrayList,
            Optional ByVal row As Integer = -1) As Boolean

        '戻り値は詳細表示可能かどうか。

        Dim i As Integer = -1
        Dim target As TempInfoColumn = Nothing
        Try
            i = -1
            For j = 0 To info.Count - 1
                target = CType(info(j), TempInfoColumn)
                If (Strings.StrComp(target.DataPath, ActiveDataInfo.DataPath) = 0) And
                        (Strings.StrComp(target.ColName, colName) = 0) Then
                    i = j
                    Exit For
                End If
            Next

            If i < 0 Then Return False

            If target Is Nothing Then Return False

            ' With no row limit, or fewer than 10 cached entries, any cache is accepted. Otherwise
            ' the cached entry count must equal the requested maximum, or the data is read again.
            If row = -1 Or target.Contents.Count / 3 < 10 Then
                'OK
            ElseIf target.Contents.Count / 3 <> row Then
                ' For example, 50 cached entries with a requested 100 fail here and force a
                ' reread, while 5 cached entries pass the check above whatever the request.
                Return False
            End If

            target = CType(info(i), TempInfoColumn)
            display = target.Display
            For j = 0 To target.Contents.Count - 1
                rltArraylist.Add(target.Contents(j))
            Next

            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Writes the three basic statistic cells and, for file and R data, the three quartile cells,
    ''' according to the display level. It writes only the grid row, never the cache.
    ''' </summary>
    Private Sub writeRangeCell(ByVal row As UltraWinGrid.UltraGridRow, ByVal display As Integer, Optional ByVal contents As ArrayList = Nothing)

        Dim str As String = ""
        Dim i As Integer = 0
        For Each colName As String In rangeData1ColName
            ' Display levels: -1 blank, 0 all ***, 1 the first three values from contents, 2 all
            ' six. contents may be Nothing for -1 and 0.
            Select Case display
                Case -1
                    str = ""
                Case 0
                    str = notCalc
                Case 1, 2
                    ' contents must hold at least three items for level 1 and six for level 2.
                    str = CStr(contents(i))
            End Select
            row.Cells(colName).Value = str
            i += 1
        Next
        ' The quartile columns exist only for file (VAP) and R data, and their contents continue
        ' after the first three.
        If ActiveDataInfo.Type = DataType.IsVAP Or ActiveDataInfo.Type = DataType.IsRData Then
            For Each colName As String In rangeData2ColName
                Select Case display
                    Case -1
                        str = ""
                    Case 0, 1
                        str = notCalc
                    Case 2
                        str = CStr(contents(i))
                End Select
                row.Cells(colName).Value = str
                i += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills the statistic cells of a numeric condition row. A usable cache entry is written
    ''' directly; otherwise the statistics are read for the active data type, formatted, written and
    ''' cached. allData True asks for the quartiles as well.
    ''' </summary>
    Private Sub writeRangeData(ByVal row As UltraWinGrid.UltraGridRow, ByVal allData As Boolean)

        Dim tempStr As String
        ' Six slots, one per statistic cell.
        Dim tempD(6 - 1) As Double
        Dim display As Integer = 1
        Dim oldValue As String

        Try
            ' The old value is kept so the 計算中... placeholder can be put back when a read fails.
            oldValue = CType(row.Cells("最小").Value, String)
            row.Cells("最小").Value = duringCalc
            tempStr = row.Cells("列名").Text
            ' Index in the private column list, used by the file and R getters. Database reads use
            ' the column name instead.
            Dim columnIdx As Integer = Me.colNameIndex(tempStr)

            'まず、キャッシュがあればキャッシュから読み出す
            Dim rltArray As ArrayList = New ArrayList
            ' No row limit is passed, so any cached range entry for the column is accepted.
            If Me.setDetailColumn(tempStr, Me.rangeDataInfo, display, rltArray) = True Then
                ' A cached partial range is reread when the quartiles are requested; a complete
                ' one only has its display level raised to 2.
                If allData = True Then
                    'もし、キャッシュが完全なものでなければ、読み込み直す
                    If Me.getDsRangeInfoFull(tempStr, Me.rangeDataInfo) = False Then
                        GoTo readRangeData
                    End If
                    display = 2
                    Me.saveExtendedInfoDisplay(tempStr, display, Me.rangeDataInfo)
                End If
                ' Without allData, the cached display level is written as stored, which may
                ' already be 2.
                writeRangeCell(row, display, rltArray)

            Else
readRangeData:
                ' Clears the six slots, so values no getter fills stay 0.
                ReDim tempD(6 - 1)
                Dim rangeValueInfo As New ArrayList()
                If allData = True Then
                    display = 2
                    Select Case ActiveDataInfo.Type
                        Case DataType.IsVAP
                            If m_vmsObj.getDsRangeInfoFull(ActiveDataInfo.DataPath, columnIdx, tempD) = False Then
                                CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                        ' For big data, tables and views, the full read does nothing here, so
                        ' tempD keeps the zeros set above.
                        Case DataType.IsBD
                            'Do Nothing

                        Case DataType.IsTable, DataType.IsView
                            'Do Nothing

                        Case DataType.IsRData
                            If RU.getRDfRangeInfoFull(ActiveDataInfo.RName, columnIdx, tempD) = False Then
                                CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                    End Select
                    ' The full getters fill tempD in a different order from the partial ones. This
                    ' reorders the values into the cell order 最小, 平均, 最大, 1Q, 中央値, 3Q.
                    rangeValueInfo.Add(tempD(0).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(5).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(4).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(1).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(2).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(3).ToString(Me.rangeDataFormat))

                Else
                    display = 1
                    Select Case ActiveDataInfo.Type
                        Case DataType.IsVAP
                            If m_vmsObj.getDsRangeInfo(ActiveDataInfo.DataPath, columnIdx, tempD) = False Then
                                CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                        Case DataType.IsBD
                            ' Two names from getOneTempFile: one for the result text and one for
                            ' the script.
                            Dim resFileName As String = m_vmsObj.getOneTempFile
                            Dim scriptFileName As String = m_vmsObj.getOneTempFile()
                            Dim xmlDoc As XElement = New XElement("VAPScript")
                            ' XElement.Value joins the added text in order, so the element name
                            ' never appears in the script.
                            xmlDoc.Add("" + vbCrLf)
                            xmlDoc.Add("fileList = read_binary( """)
                            xmlDoc.Add(ActiveDataInfo.DataPath)
                            xmlDoc.Add(""" );" + vbCrLf)
                            ' Only the first file of the list is passed to read_vdt_info_bd.
                            xmlDoc.Add("fileList = fileList(1);" + vbCrLf)
                            xmlDoc.Add("resRange = read_vdt_info_bd( fileList, ""Range"" );" + vbCrLf)
                            xmlDoc.Add("write_to_text_file( resRange, """)
                            xmlDoc.Add(resFileName)
                            xmlDoc.Add(""" );" + vbCrLf)

                            Dim tempScript As String = xmlDoc.Value()
                            ' The script is written in shift_jis, replacing any file of that name,
                            ' before runMyScript runs it.
                            My.Computer.FileSystem.WriteAllText(scriptFileName, tempScript, False, System.Text.Encoding.GetEncoding("shift_jis"))
                            ' A failed run restores 最小 and returns without a message from this
                            ' method.
                            If (m_vmsObj.runMyScript(scriptFileName, "データハンドリング") = False) Then
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(resFileName, System.Text.Encoding.GetEncoding("shift_jis"))

                            '1行ずつ読み込む
                            Dim line As String
                            Dim l() As String = Nothing
                            ' Peek returns -1 at the end of the file, which ends the loop.
                            While sr.Peek() >= 0
                                line = sr.ReadLine()
                                ' Takes the first result line whose first field is the column name.
                                If Split(line, ",")(0) = tempStr Then
                                    l = Split(line, ",")
                                    Exit While
                                End If
                            End While
                            '閉じる
                            sr.Close()

                            ' When no line matches the column name, all three values stay 0.
                            If (l IsNot Nothing) Then
                                ' Field 4 gives the minimum and field 5 the maximum. For example,
                                ' the line x,4,10,0,1,7 gives 1.00, 2.50 and 7.00 in 最小, 平均 and
                                ' 最大.
                                If l(4).IndexOf("INF") < 0 Then
                                    tempD(0) = CDbl(l(4))
                                End If
                                If (l(1).IndexOf("INF") < 0) And (l(2).IndexOf("INF") < 0) Then
                                    ' The mean is field 2 divided by field 1. For example, 10 / 4
                                    ' gives 2.5. Any field containing INF leaves its value at 0.
                                    tempD(1) = CDbl(l(2)) / CDbl(l(1))
                                End If
                                If l(5).IndexOf("INF") < 0 Then
                                    tempD(2) = CDbl(l(5))
                                End If

                            End If

                        Case DataType.IsTable, DataType.IsView
                            ' The database getter takes the data name and the column name rather
                            ' than an index.
                            If (m_dbScript.getDsRangeInfo(ActiveDataInfo.Name, tempStr, tempD) = False) Then
                                CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                        Case DataType.IsRData
                            If RU.getRDfRangeInfo(ActiveDataInfo.RName, columnIdx, tempD) = False Then
                                CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
                                row.Cells("最小").Value = oldValue
                                Return
                            End If

                    End Select
                    ' Partial reads give only min, mean and max. The quartile slots are stored as
                    ' *** so a later full request knows to reread.
                    rangeValueInfo.Add(tempD(0).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(1).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(tempD(2).ToString(Me.rangeDataFormat))
                    rangeValueInfo.Add(Me.notCalc)
                    rangeValueInfo.Add(Me.notCalc)
                    rangeValueInfo.Add(Me.notCalc)

                End If

                ' The grid is written before the cache, and both use the same six strings.
                writeRangeCell(row, display, rangeValueInfo)
                saveDataInfo(tempStr, display, rangeValueInfo, Me.rangeDataInfo)

            End If

        Catch ex As Exception
            ' Any exception, such as a result line with too few fields, restores 最小 and prints the
            ' read-failure message.
            CallPrintMsgToVMS("ファイル情報の読み込みに失敗しました。")
            row.Cells("最小").Value = oldValue
        End Try

    End Sub

    ''' <summary>
    ''' Writes a value, count and percentage triple from contents into one detail row. i is never
    ''' assigned, so it stays 0 and the first triple is used. With display 1 or lower, the count and
    ''' percentage cells show ***.
    ''' </summary>
    Private Sub writeStrCell(ByVal row As UltraWinGrid.UltraGridRow, ByVal display As Integer, Optional ByVal contents As ArrayList = Nothing)

        row.Cells("選択").Value = False
        Dim i As Integer
        row.Cells("内容").Value = contents.Item(3 * i)
        row.Cells("LineNo").Value = i + 1
        If display > 1 Then
            row.Cells("件数").Value = contents.Item(3 * i + 1)
            row.Cells("パーセンテージ").Value = contents.Item(3 * i + 2)
        Else
            row.Cells("件数").Value = notCalc
            row.Cells("パーセンテージ").Value = notCalc
        End If

    End Sub

    ''' <summary>
    ''' Copies the counts and percentages of the cached entry for colName into list, leaving the
    ''' values in list untouched. list must have at least as many items as the cached entry.
    ''' </summary>
    Private Sub mergeStrDetailData(ByVal colName As String, ByVal info As ArrayList, ByRef list As ArrayList)

        Dim i As Integer
        Dim target As TempInfoColumn = Nothing
        For i = 0 To info.Count - 1
            target = CType(info(i), TempInfoColumn)
            If (target.DataPath = ActiveDataInfo.DataPath) And (target.ColName = colName) Then
                Exit For
            End If
            target = Nothing
        Next

        If target Is Nothing Then
            Exit Sub
        End If

        For i = 0 To target.Contents.Count - 1
            ' Slots 0, 3, 6 and so on keep the list's own values; only the counts and percentages
            ' are copied.
            If (i Mod 3 = 0) Then
                GoTo doNothing
            End If
            list(i) = target.Contents(i)
doNothing:
        Next
    End Sub

    ''' <summary>
    ''' Fills the detail rows of a string condition row with values and, when allData is True, with
    ''' their counts and percentages. It uses the cache when it has enough entries; otherwise it
    ''' reads values with counts for the active data type and caches them. Both callers pass allData
    ''' True.
    ''' </summary>
    Private Sub writeStrData(ByVal row As UltraWinGrid.UltraGridRow, ByVal allData As Boolean)

        Dim rltStr() As String
        Dim children As UltraWinGrid.UltraGridChildBand
        Dim display As Integer = 0
        Dim tempInt() As Integer
        Dim tempD As Double
        Dim tempN As Double
        Dim i As Integer

        rltStr = Nothing
        ' The detail band of the condition row. Its rows are written by index below.
        children = row.ChildBands(0)

        Try
            'まず、キャッシュがあればキャッシュから読み出す
            Dim maxCount As Integer = Me.checkStrMaxText(True)
            Dim tempStr As String = row.Cells("列名").Text
            Dim colIdx As Integer = Me.colNameIndex(tempStr)
            Dim n As Integer
            Dim rltArray As ArrayList = New ArrayList
            ' The maximum count is passed as the row limit, so a cache built with another maximum
            ' is reread unless it holds fewer than 10 entries.
            If Me.setDetailColumn(tempStr, Me.strDataInfo, display, rltArray, maxCount) = True Then
                ' A cache saved with display 0 holds values without counts, so a full request
                ' reads again.
                If allData = True And display < 1 Then
                    'もし、キャッシュが完全なものでなければ、読み込み直す
                    GoTo readStrData
                End If
                ' For example, 40 cached entries with a maximum of 100 write 40 rows.
                n = CInt(rltArray.Count / 3)
                If n < maxCount Then
                    maxCount = n
                End If
                i = 0
                ' Assumes the detail band already has at least maxCount rows, created earlier by
                ' displayStrDetailData.
                While (i < maxCount)
                    children.Rows(i).Cells("選択").Value = False
                    children.Rows(i).Cells("内容").Value = rltArray(3 * i)
                    children.Rows(i).Cells("LineNo").Value = i + 1
                    If display > 1 Then
                        children.Rows(i).Cells("件数").Value = rltArray(3 * i + 1)
                        children.Rows(i).Cells("パーセンテージ").Value = rltArray(3 * i + 2)
                    Else
                        ' Without counts the cells hold DBNull, which menuItemCalc_Click checks to
                        ' decide whether counts still need reading.
                        children.Rows(i).Cells("件数").Value = System.DBNull.Value
                        children.Rows(i).Cells("パーセンテージ").Value = System.DBNull.Value
                    End If
                    i += 1
                End While


            Else
readStrData:
                If allData = True Then
                    display = 2
                End If
                Try
                    ReDim rltStr(0)
                    ReDim tempInt(0)
                    Select Case ActiveDataInfo.Type
                        Case DataType.IsVAP
                            ' The VAP getter fills values and counts by reference. The arrays are
                            ' then trimmed to the number of values returned.
                            If (m_vmsObj.getDsColStringsAndCount(ActiveDataInfo.DataPath, colIdx, maxCount, rltStr, tempInt) = False) Then
                                GoTo showReadErr
                            End If
                            n = rltStr.Count()
                            ReDim Preserve rltStr(n - 1)
                            ReDim Preserve tempInt(n - 1)

                        Case DataType.IsBD
                            Dim resFileName As String = m_vmsObj.getOneTempFile
                            Dim scriptFileName As String = m_vmsObj.getOneTempFile()
                            Dim xmlDoc As XElement = New XElement("VAPScript")
                            xmlDoc.Add("" + vbCrLf)
                            xmlDoc.Add("filePath = read_binary( """)
                            xmlDoc.Add(ActiveDataInfo.DataPath)
                            xmlDoc.Add(""" );" + vbCrLf)
                            ' The script passes NParallel, the file list and the column name to
                            ' aggregate_bd and writes its result to resFileName. The loop below
                            ' reads each line as a value followed by a count.
                            xmlDoc.Add("result = aggregate_bd(")
                            xmlDoc.Add(modCommon.NParallel)
                            xmlDoc.Add(",filePath,"""",""")
                            xmlDoc.Add(tempStr)
                            xmlDoc.Add(""","""");" + vbCrLf)
                            xmlDoc.Add("write_to_text_file( result, """)
                            xmlDoc.Add(resFileName)
                            xmlDoc.Add(""" );" + vbCrLf)

                            Dim tempScript As String = xmlDoc.Value()
                            My.Computer.FileSystem.WriteAllText(scriptFileName, tempScript, False, System.Text.Encoding.GetEncoding("shift_jis"))
                            ' Returns at once on failure, skipping the sort reset and ExpandAll at
                            ' the end of this method.
                            If (m_vmsObj.runMyScript(scriptFileName, "データハンドリング") = False) Then
                                Return
                            End If

                            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(resFileName, System.Text.Encoding.GetEncoding("shift_jis"))

                            '1行ずつ読み込む
                            Dim line As String

                            ' The arrays are sized to the maximum count before reading.
                            ReDim rltStr(maxCount - 1)
                            ReDim tempInt(maxCount - 1)
                            Dim l() As String
                            n = 0
                            While sr.Peek() >= 0
                                line = sr.ReadLine()
                                l = Split(line, ",")
                                rltStr(n) = l(0)
                                ' Counts are parsed as Double first, so text such as "12.0" is
                                ' accepted.
                                tempInt(n) = CInt(Double.Parse(l(1)))
                                n += 1
                                ' Reads no more than maxCount lines. The arrays are then trimmed
                                ' to the number actually read.
                                If (maxCount <= n) Then
                                    Exit While
                                End If
                            End While

                            '閉じる
                            sr.Close()
                            ReDim Preserve rltStr(n - 1)
                            ReDim Preserve tempInt(n - 1)

                        Case DataType.IsTable, DataType.IsView
                            ' The database and R getters fill rltStr and tempInt by reference and
                            ' return a count in n.
                            n = m_dbScript.getDsColStringsAndCount(ActiveDataInfo.Name, tempStr, maxCount, rltStr, tempInt)

                        Case DataType.IsRData
                            n = RU.getRDfColStringsAndCount(ActiveDataInfo.RName, colIdx, maxCount, rltStr, tempInt)

                    End Select
                    ' maxCount shrinks to the number of values actually obtained.
                    If rltStr.Count < maxCount Then
                        maxCount = rltStr.Count()
                    End If
                    '-----------------------------------------------------------------------
                    'カウントの合計を計算
                    tempN = 0.0
                    ' The total covers only the listed values, so the percentages are shares among
                    ' them. With more distinct values than the maximum, the listed percentages
                    ' still add up to about 100.
                    For i = 0 To maxCount - 1
                        Try
                            tempD = Double.Parse(tempInt(i).ToString())
                        Catch ex2 As Exception
                            tempD = 0.0
                        End Try
                        tempN += tempD
                    Next

                    Dim n2 As String
                    ' An all-zero total is replaced by 1 so the percentages become 0 instead of
                    ' dividing by zero.
                    If tempN = 0.0 Then
                        tempN = 1.0
                    End If
                    Dim strs As New ArrayList(3 * maxCount - 1)
                    For i = 0 To maxCount - 1
                        ' The count text is stored in the cache as read, while the grid receives
                        ' it parsed as an Integer.
                        n2 = tempInt(i).ToString()
                        Try
                            tempD = Double.Parse(n2)
                        Catch ex2 As Exception
                            tempD = 0.0
                        End Try
                        ' For example, counts 3 and 1 give a total of 4 and percentages of 75 and
                        ' 25. With percentFormat, 75 shows as 75.00 and 0.5 as .50.
                        tempD = tempD / tempN * 100
                        strs.Add(rltStr(i))
                        strs.Add(n2)
                        strs.Add(tempD.ToString(Me.percentFormat))
                        ' Detail band rows are indexed directly, so the band must already have at
                        ' least maxCount rows from displayStrDetailData.
                        children.Rows(i).Cells("選択").Value = False
                        children.Rows(i).Cells("内容").Value = rltStr(i)
                        children.Rows(i).Cells("LineNo").Value = i + 1
                        If display > 1 Then
                            children.Rows(i).Cells("件数").Value = Integer.Parse(n2)
                            children.Rows(i).Cells("パーセンテージ").Value = tempD
                        Else
                            children.Rows(i).Cells("件数").Value = System.DBNull.Value
                            children.Rows(i).Cells("パーセンテージ").Value = System.DBNull.Value
                        End If

                    Next

                    ' The entry is stored with display 2, because both callers pass allData True.
                    ' It replaces the value-only entry left by displayStrDetailData.
                    Me.saveDataInfo(tempStr, display, strs, Me.strDataInfo)
                Catch ex As Exception
                    GoTo showReadErr

                End Try
            End If
            GoTo setSortOrder
' A read error and a normal finish both continue here to restore the detail band's sort and width.
showReadErr:
setSortOrder:
            '---------------------------------------------------------

            Me.rowSelGrid.DisplayLayout.Bands(2).Columns("内容").SortIndicator = SortIndicator.None
            ' LineNo is i + 1, so sorting on it shows values in the order they were read.
            Me.rowSelGrid.DisplayLayout.Bands(2).Columns("LineNo").SortIndicator = SortIndicator.Ascending
            Me.rowSelGrid.DisplayLayout.Override.ColumnAutoSizeMode = UltraWinGrid.ColumnAutoSizeMode.VisibleRows
            ' Widens 内容 to fit the visible rows after the new values are written.
            Me.rowSelGrid.DisplayLayout.Bands(2).Columns("内容").PerformAutoResize(PerformAutoSizeType.VisibleRows)
        Catch ex As Exception

        End Try
        ' Expands the condition row and all its children so the filled values are visible.
        row.ExpandAll()

    End Sub

    ''' <summary>
    ''' Sets the detail rows in dataSource for a string condition. With a usable cache entry it
    ''' writes the values and any cached counts. Otherwise, when expand is True, it reads up to
    ''' maxCount distinct values without counts and caches them with display 0.
    ''' </summary>
    Private Sub displayStrDetailData(ByVal colName As String, ByVal row As UltraWinGrid.UltraGridRow, ByVal expand As Boolean)

        Dim display As Integer = 0
        ' One-element arrays, so the big-data getter has arrays to fill by reference.
        Dim allStr() As String = {""}
        Dim rltStr() As String
        Dim lastMax As Integer = 0
        Dim tempInt() As Integer = {0}
        Dim i As Integer
        Dim maxCount As Integer = Me.checkStrMaxText(True)
        Dim colIdx As Integer = Me.colNameIndex(colName)

        Dim rltArray As ArrayList = New ArrayList
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
        If Me.setDetailColumn(colName, Me.strDataInfo, display, rltArray, maxCount) = True Then
            lastMax = CInt(rltArray.Count / 3)
            If lastMax < maxCount Then
                maxCount = lastMax
            End If
            ' Data rows are reached by grid index. This needs the grid order of results and
            ' conditions to match the data source order.
            childrenRows = dataSource.Rows(row.ParentRow.Index).GetChildRows(0)(row.Index).GetChildRows(0)
            ' SetCount grows or shrinks the detail rows to exactly the number shown.
            childrenRows.SetCount(maxCount)
            For i = 0 To maxCount - 1
                childrenRows(i).Item("選択") = False
                childrenRows(i).Item("内容") = rltArray(3 * i)
                childrenRows(i).Item("LineNo") = i + 1
                If display > 1 Then
                    childrenRows(i).Item("件数") = rltArray(3 * i + 1)
                    childrenRows(i).Item("パーセンテージ") = rltArray(3 * i + 2)
                Else
                    childrenRows(i).Item("件数") = DBNull.Value
                    childrenRows(i).Item("パーセンテージ") = DBNull.Value
                End If
            Next

        Else
            'キャッシュがない場合の処理
            Try
                'もし、expandがfalseなら、表示を１行にしその後展開を止める
                If Not expand Then
                    ' Without expansion, only one empty child row is left and the row is
                    ' collapsed. Values are loaded when the user expands it, because
                    ' BeforeRowExpanded passes expand True.
                    childrenRows = dataSource.Rows(row.ParentRow.Index).GetChildRows(0)(row.Index).GetChildRows(0)
                    childrenRows.SetCount(1)
                    childrenRows(0).Item("選択") = False
                    row.Expanded = False
                    Return
                End If

                ReDim rltStr(0)
                Select Case ActiveDataInfo.Type

                    Case DataType.IsVAP
                        ' Each getter fills rltStr by reference with at most maxCount values.
                        m_vmsObj.getColStrInfo(ActiveDataInfo.DataPath, colIdx, maxCount, rltStr)

                    Case DataType.IsBD
                        ' Big data first reads the whole file list, with no limit, before
                        ' collecting column strings.
                        m_vmsObj.getDsColStringsAndCount(ActiveDataInfo.DataPath, 0, Integer.MaxValue, allStr, tempInt)
                        ' The full file list is then passed with the column index to
                        ' getBigDataColStrInfo.
                        BDMCommon.BDMCommon.getBigDataColStrInfo(m_vmsObj, allStr, colIdx, maxCount, rltStr)

                    Case DataType.IsTable, DataType.IsView
                        m_dbScript.getColStrInfo(ActiveDataInfo.Name, colName, maxCount, rltStr)

                    Case DataType.IsRData
                        RU.getColStrInfo(ActiveDataInfo.RName, colIdx, maxCount, rltStr)

                End Select
                If (rltStr.Count < maxCount) Then
                    maxCount = rltStr.Count()
                End If

                childrenRows = dataSource.Rows(row.ParentRow.Index).GetChildRows(0)(row.Index).GetChildRows(0)
                ' The detail row count is set to the number of values read, which removes rows
                ' left over from an earlier column.
                childrenRows.SetCount(maxCount)
                'キャッシュに登録する文字列連結用ArrayList
                Dim tempArr As ArrayList = New ArrayList(3 * maxCount - 1)
                For i = 0 To maxCount - 1
                    tempArr.Add(rltStr(i))
                    ' Only the values are known here. Counts are cached as *** with display 0, so
                    ' a later full request rereads them.
                    tempArr.Add(notCalc)
                    tempArr.Add(notCalc)
                    childrenRows(i).Item("選択") = False
                    childrenRows(i).Item("内容") = rltStr(i)
                    childrenRows(i).Item("LineNo") = i + 1
                    childrenRows(i).Item("件数") = DBNull.Value
                    childrenRows(i).Item("パーセンテージ") = DBNull.Value
                Next
                ' display is still 0 here, so the entry is marked as holding values only.
                Me.saveDataInfo(colName, display, tempArr, Me.strDataInfo)

            Catch ex As Exception

            End Try

        End If

        ' Runs after both branches, so the detail band is always shown in read order.
        Me.rowSelGrid.DisplayLayout.Bands(2).Columns("内容").SortIndicator = SortIndicator.None
        Me.rowSelGrid.DisplayLayout.Bands(2).Columns("LineNo").SortIndicator = SortIndicator.Ascending
        Me.rowSelGrid.DisplayLayout.Override.ColumnAutoSizeMode = UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        Me.rowSelGrid.DisplayLayout.Bands(2).Columns("内容").PerformAutoResize(PerformAutoSizeType.VisibleRows)
    End Sub

    ''' <summary>
    ''' Handles a numeric condition row: writes cached statistics if any, otherwise ***
    ''' placeholders, and then removes all detail rows.
    ''' </summary>
    Private Sub displayDataDetailData(ByVal colName As String, ByVal row As UltraWinGrid.UltraGridRow)

        Dim display As Integer

        Dim rltArray As ArrayList = New ArrayList
        If Me.setDetailColumn(colName, Me.rangeDataInfo, display, rltArray) = True Then
            writeRangeCell(row, display, rltArray)

        Else
            display = 0
            ' Level 0 puts *** in every statistic cell; a double-click on one of them computes the
            ' values.
            writeRangeCell(row, display)

        End If

        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
        childrenRows = dataSource.Rows(row.ParentRow.Index).GetChildRows(0)(row.Index).GetChildRows(0)
        ' Numeric columns have no detail rows.
        childrenRows.SetCount(0)

    End Sub

    ''' <summary>
    ''' Makes a column cell behave as if the user had just picked it from the list. Returns True
    ''' when the close-up handler succeeded.
    ''' </summary>
    Private Function colNameSimulation(ByRef myCell As UltraWinGrid.UltraGridCell) As Boolean

        colNameSimulation = False
        Dim colName As String = ""
        Try
            If (myCell.Value Is Nothing) Or IsDBNull(myCell.Value) Then
                If (dataSheetInfo Is Nothing) Then
                    Exit Function
                Else
                    ' An empty column cell gets the first column name, then the close-up handler
                    ' runs as if the user picked it. This sets 列属性, 条件演算 and the detail rows.
                    myCell.Value = dataSheetInfo.colNames(0)
                End If
            End If
            ' sender is Nothing because the close-up handler never reads it.
            Dim cea As New UltraWinGrid.CellEventArgs(myCell)

            If Me.RowSelGrid_AfterCellListCloseUp(Nothing, cea) = False Then
                Exit Function
            End If

        Catch ex As Exception

            Exit Function

        End Try

        Return True

    End Function


    ''' <summary>
    ''' Builds a ValueList of every name in the private column list, --行番号-- included, for the 列名
    ''' drop-down.
    ''' </summary>
    Private Function getDataItemsValueList() As ValueList

        ' The previous list's items are cleared before a new list is built. Returns Nothing when
        ' no column info exists.
        If dataItemsList IsNot Nothing Then
            dataItemsList.ValueListItems.Clear()
        End If

        Try
            If dataSheetInfo Is Nothing = False Then
                dataItemsList = New ValueList()
            Else
                Return Nothing
            End If

            Dim i As Integer

            For i = 0 To dataSheetInfo.colNames.Length - 1
                dataItemsList.ValueListItems.Add(dataSheetInfo.colNames(i))
            Next

            Return dataItemsList

        Catch ex As Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Expands every result row with all its descendants. Any exception is swallowed.
    ''' </summary>
    Private Sub RowSel_ExpandAll()
        Dim rows As UltraWinGrid.RowsCollection = rowSelGrid.Rows
        Dim row As UltraWinGrid.UltraGridRow
        Dim i As Integer

        Try
            For i = 0 To rows.Count - 1
                row = rows(i)
                row.ExpandAll()
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The timer is stopped first so the check is reflected once per pause.
    ''' </summary>
    Private Sub inputTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)

        'Timer は一旦停止
        Me.inputTimer.Stop()

        reflectBandDetailCheck(Me.editRow)

    End Sub

    ''' <summary>
    ''' Makes the detail checkboxes of a string condition match its 対象 text and current operator. It
    ''' does nothing for Nothing, for a row with no detail rows, or for a collapsed row.
    ''' </summary>
    Private Sub reflectBandDetailCheck(ByVal row As UltraWinGrid.UltraGridRow)

        If row Is Nothing Then
            Exit Sub
        ElseIf row.ChildBands(0).Rows.Count = 0 Then
            Exit Sub
        ElseIf Not row.Expanded Then
            Exit Sub
        End If

        ' For example, 対象 "A, B," splits into A, " B" and an empty last entry. The last entry is
        ' skipped, and " B" matches a detail value B after trimming.
        Dim target As String = row.Cells("対象").Text.ToString().Trim()
        Dim targetStrs As String() = Strings.Split(target, ",")
        Dim i, j As Integer
        Dim opeStr As String = row.Cells("条件演算").Text.Trim()
        ' Every box is cleared first, so values removed from 対象 become unchecked.
        For i = 0 To row.ChildBands(0).Rows.Count - 1
            row.ChildBands(0).Rows(i).Cells("選択").Value = False
        Next

        Select Case opeStr
            ' Checkboxes are editable only for the one-of operators. For other operators they are
            ' cleared and read-only.
            Case "次のいずれか", "次のいずれか以外"
                For i = 0 To row.ChildBands(0).Rows.Count - 1
                    row.ChildBands(0).Rows(i).Cells("選択").Activation = Activation.AllowEdit
                Next
                Dim targetStr As String
                For j = 0 To targetStrs.Length - 1
                    targetStr = targetStrs(j)
                    ' Skips only the empty entry after a trailing comma. Values are matched after
                    ' trimming both sides.
                    If (targetStr = "") And (j = targetStrs.Length - 1) Then
                        Continue For
                    End If
                    For i = 0 To row.ChildBands(0).Rows.Count - 1
                        If (Strings.StrComp(row.ChildBands(0).Rows(i).Cells("内容").Text.Trim(), targetStr.Trim(), CompareMethod.Binary) = 0) Then
                            row.ChildBands(0).Rows(i).Cells("選択").Value = True

                        End If
                    Next
                Next
            Case Else
                For i = 0 To row.ChildBands(0).Rows.Count - 1
                    row.ChildBands(0).Rows(i).Cells("選択").Activation = Activation.NoEdit
                Next
        End Select

    End Sub

#Region "名前を付けてクラスを追加する"
    ''' <summary>
    ''' Passes the callbacks to the base class, then resets the maximum display count to its
    ''' default.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal callPrint As CallPrintMsgToVMS,
        ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord)
        MyBase.setInitialize(dbScript, callPrint, callAllData, callExe, callRevWord)
        Me.strMaxText.Text = Me.defMaxRow.ToString()
        Me.TabIndex = 0

    End Sub

    ''' <summary>
    ''' R variant: also passes the R utilities and the R reserved-word callback, then resets the
    ''' same defaults.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal rutils As VRPCore.RUtils, ByVal callPrint As CallPrintMsgToVMS,
                                       ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord, ByVal callRRevWord As CallRRevWord)
        MyBase.setInitialize(dbScript, rutils, callPrint, callAllData, callExe, callRevWord, callRRevWord)
        Me.strMaxText.Text = Me.defMaxRow.ToString()
        Me.TabIndex = 0

    End Sub

    'データ情報を設定する
    Public Overrides Sub setInfo()

        ' Resets the grid for the active data: one empty result with one condition, the default
        ' maximum count, a fresh private column list with the pseudo column, and the column
        ' drop-down. Layout is suspended while the rows are rebuilt.
        rowSelGrid.SuspendLayout()
        ' Clearing removes every result. RowSel_AddResult then sizes dataSource from the grid's
        ' row count, which is 0 at this point.
        dataSource.Rows.Clear()

        ' dataSheetInfo is Nothing while the first result is added, so colNameSimulation exits
        ' early. The first condition is then simulated explicitly once the columns are known.
        dataSheetInfo = Nothing
        RowSel_AddResult()
        Me.strMaxText.Text = Me.defMaxRow.ToString()

        dataSheetInfo = New DataSheetInfo(ActiveDataInfo.DataSheetInfo.nCol, ActiveDataInfo.DataSheetInfo.nRow,
                                          ActiveDataInfo.DataSheetInfo.colNames, ActiveDataInfo.DataSheetInfo.colTypes)

        ' Appends the row-number pseudo column with type -1. For 5 columns, indices 0 to 4 stay
        ' and index 5 is added, so nCol becomes 6. ReDim Preserve allocates new arrays, so
        ' ActiveDataInfo's own arrays do not get the entry.
        ReDim Preserve dataSheetInfo.colNames(dataSheetInfo.nCol)
        ReDim Preserve dataSheetInfo.colTypes(dataSheetInfo.nCol)
        dataSheetInfo.colNames(dataSheetInfo.nCol) = "--行番号--"
        dataSheetInfo.colTypes(dataSheetInfo.nCol) = -1
        dataSheetInfo.nCol += 1

        '最初のSetInfoタイミングで、全てのユーザーがバンドの１行目を操作したことにする。
        rowSelGrid.DisplayLayout.Bands(1).Columns("列名").ValueList = Me.getDataItemsValueList()
        rowSelGrid.DisplayLayout.Bands(1).Columns("列名").Style = UltraWinGrid.ColumnStyle.DropDownList
        ' Runs the column setup for the first condition as if the user had picked a column.
        colNameSimulation(rowSelGrid.Rows(0).ChildBands(0).Rows(0).Cells("列名"))
        rowSelGrid.ResumeLayout(False)

    End Sub

    'ユーザが設定した内容のチェック
    '必要な設定がされているか、内容が適正かをチェックする
    Public Overrides Function checkParameter() As Boolean

        ' Names are checked before condition contents.
        checkParameter = False

        ' checkResultName may already have stored the overwrite list when checkResultObject fails
        ' afterwards.
        If checkResultName() = False Then Exit Function

        If checkResultObject() = False Then Exit Function

        checkParameter = True

    End Function

    'パラメータのセット
    'ここでは、指定された処理が行われたかを返します。
    Public Overrides Function setParameter(param As String) As Boolean
        ' Rebuilds the grid from saved text made of key=value lines, as written by the
        ' makeScriptFile methods. Returns True when the whole text was read. Keys that no branch
        ' matches, such as 操作, are skipped.
        Dim condRows As UltraWinDataSource.UltraDataRowsCollection = Nothing
        Dim resultRow As UltraWinDataSource.UltraDataRow = Nothing
        Dim condRow As UltraWinDataSource.UltraDataRow
        Dim line As String
        Dim key As String
        Dim joinStr As String
        Dim colNameGrid As UltraWinGrid.UltraGridCell
        Dim resultNo As Integer

        setParameter = False

        Try
            '読み込み用のストリームリーダー
            Dim sr As IO.StringReader = New IO.StringReader(param)

            ' String comparison with Nothing treats Nothing as an empty string, so a blank line
            ' also ends the read.
            Do
                'テキストファイルの読み込み 
                line = sr.ReadLine()
                '読み込むものがなければ終了
                If (line = Nothing) Then Exit Do

                key = Nothing
                joinStr = Nothing

                ' key and joinStr are filled by getBothSides, and the branches below treat them as
                ' the text before and after "=".
                vmsDataHandling.getBothSides(line, key, joinStr, "=")
                ' This pattern must be tested before the plain "結果*" branch below, because "結果*"
                ' also matches every condition key.
                If key Like "結果*.条件*" Then
                    ' Parses N from a key of the form 結果N.条件M. For example, "結果2.条件3" gives
                    ' resultNo 2, and the next line gives row 3.
                    resultNo = CInt(Strings.Mid(key, Strings.Len("結果") + 1, Strings.InStr(key, ".") - Strings.Len("結果") - 1))
                    ' For 結果12.条件10, "." is at position 5, so Mid takes two characters, 12. 条件
                    ' starts at 6, so Right takes 9 - 7 = 2 characters, 10.
                    Dim row As Integer = CInt(Strings.Right(key, Strings.Len(key) - (Strings.InStr(key, "条件") + Strings.Len("条件") - 1)))
                    ' RowSel_AddCond attaches to the active row, and RowSel_AddResult makes each
                    ' new result active. So a 結果N line must come before its 結果N.条件M lines, and
                    ' conditions must come in order.
                    If row > 1 Then
                        ' Condition 1 reuses the row that RowSel_AddResult created with the
                        ' result.
                        Me.RowSel_AddCond()
                    End If
                    ' The limit of 5 keeps everything after the fourth delimiter in ret(4), so the
                    ' target text may itself contain the delimiter.
                    Dim ret As String() = Strings.Split(joinStr, ifoJoinDelm, 5)
                    ' resultRow comes from the latest 結果N line. A condition line before any such
                    ' line fails here and sends the method to setInfo.
                    condRows = resultRow.GetChildRows(0)
                    ' The last condition row is the one just added or, for 条件1, the result's
                    ' initial one.
                    condRow = condRows.Item(condRows.Count - 1)
                    condRow.Item("条件結合") = ret(0)
                    condRow.Item("列名") = ret(1)
                    ' The grid cell is found by resultNo and row, so the saved numbering must
                    ' match the order in which the rows were created.
                    colNameGrid = Me.rowSelGrid.Rows(resultNo - 1).ChildBands(0).Rows(row - 1).Cells("列名")
                    If Not Me.colNameSimulation(colNameGrid) Then GoTo writeData
                    ' The simulated column pick clears 対象 and sets a default 列属性 and 条件演算. The
                    ' saved values are therefore written only after it.
                    condRow.Item("列属性") = ret(2)
                    condRow.Item("条件演算") = ret(3)
                    condRow.Item("対象") = ret(4)

                ElseIf key Like "結果*" Then
                    ' For example, 結果10 gives 10. Below, only whether it exceeds 1 matters.
                    resultNo = CInt(Replace(key, "結果", ""))
                    Dim ret As String() = Strings.Split(joinStr, ifoJoinDelm)
                    ' Result 1 fills the row already in dataSource instead of adding one.
                    If (resultNo > 1) Then
                        RowSel_AddResult()
                    End If
                    resultRow = dataSource.Rows.Item(dataSource.Rows.Count - 1)
                    resultRow.Item("結果名") = ret(0)
                    ' A 結果N line without a NOT name leaves NOT結果名 unchanged.
                    If ret.Count > 1 Then
                        resultRow.Item("NOT結果名") = ret(1)
                    End If

                ElseIf key Like "最大表示個数" Then
                    ' Taken as text. checkStrMaxText validates it on its next use.
                    Me.strMaxText.Text = joinStr

                ElseIf key Like "並列実行数" Then
                    ' CInt throws on text such as abc, which sends the method to setInfo with a
                    ' False result.
                    vmsDataHandling.NParallel = CInt(joinStr)

                ElseIf key Like "バイナリ出力" Then
                    Me.OutputVdtCheck.Checked = CBool(joinStr)

                ElseIf key Like "出力形式" Then
                    Me.DBTypeCombo.SelectedIndex = CInt(joinStr)

                End If

            Loop

        Catch ex As Exception
            GoTo writeData
        End Try

        setParameter = True

        Exit Function

writeData:

        ' On any parse failure or exception, the grid is rebuilt from scratch by setInfo and the
        ' function returns False.
        setInfo()

    End Function

    ''' <summary>
    ''' Builds the R scripts for every result, filling outputTable and scriptList, then writes the
    ''' saved parameter text into gui. Returns False as soon as one result yields no script.
    ''' </summary>
    Public Overrides Function makeScriptFileRData(ByVal rObjName As String, ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList,
            ByRef gui As String, ByRef msg As String) As Boolean
        Dim resultRow As UltraWinDataSource.UltraDataRow
        Dim result As String
        Dim gui1 As String = ""
        Dim i As Integer

        makeScriptFileRData = False

        Try
            gui = ""
            Dim strScript As String = ""
            For i = 0 To dataSource.Rows.Count - 1
                result = ""
                resultRow = dataSource.Rows.Item(i)
                ' result collects the 結果N.条件M lines of this result.
                Dim strPartial As String = getScriptResultRData(rObjName, resultRow, i, outputTable, scriptList, result)
                If strPartial Is Nothing Then
                    Return False
                End If
                ' For example, 結果1=A,notA followed by that result's condition lines.
                gui1 = "結果" + (i + 1).ToString + "=" + strPartial + vbCrLf
                gui1 += result
                strScript += gui1
            Next

            strScript += "最大表示個数=" + Me.strMaxText.Text.Trim() + vbCrLf

            Dim j As Integer
            ' Every output gets the same full parameter block under its own "## name" header.
            For j = 0 To outputTable.Count - 1
                gui &= "## " & outputTable.Keys(j) & vbCrLf
                gui += "操作=1" + vbCrLf
                gui += strScript
                gui += vbCrLf

            Next
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    'Scriptの作成
    Public Overrides Function makeScriptFileBD(ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList,
            ByRef gui As String, ByRef msg As String) As Boolean

        ' Loops over the results like makeScriptFileRData but uses getScriptResultBD, and builds
        ' the same ## name blocks.
        Dim resultRow As UltraWinDataSource.UltraDataRow
        Dim result As String
        Dim gui1 As String = ""
        Dim i As Integer
        Dim strPartial As String
        Dim strScript As String = ""
        Dim deleteOK As Boolean = False

        makeScriptFileBD = False

        Try
            gui = ""
            For i = 0 To dataSource.Rows.Count - 1
                result = ""
                resultRow = dataSource.Rows.Item(i)
                ' msg and deleteOK are handed on to getScriptResultBD.
                strPartial = getScriptResultBD(resultRow, i, outputTable, scriptList, result, msg, deleteOK)
                If strPartial Is Nothing Then
                    Return False
                End If
                gui1 = "結果" + (i + 1).ToString + "=" + strPartial + vbCrLf
                gui1 += result
                strScript += gui1
            Next

            strScript += "最大表示個数=" + Me.strMaxText.Text.Trim() + vbCrLf
            ' The BD block also saves the parallel count, which setParameter reads back.
            strScript += "並列実行数=" + vmsDataHandling.NParallel.ToString() + vbCrLf

            Dim j As Integer
            For j = 0 To outputTable.Count - 1
                gui &= "## " & outputTable.Keys(j) & vbCrLf
                gui += "操作=1" + vbCrLf
                gui += strScript
                gui += vbCrLf

            Next
        Catch ex As Exception
            Return False
        End Try

        deleteOK = False
        Return True

    End Function


    ''' <summary>
    ''' Builds the database scripts for every result and the parameter text. The text also records
    ''' バイナリ出力 and 出力形式, so setParameter can restore the output choices.
    ''' </summary>
    Public Overrides Function makeScriptFileDB(ByRef outputTable As OrderedDictionary, ByRef script As ArrayList,
            ByRef gui As String, ByRef msg As String, ByVal outputDB As Integer, ByVal outputVdt As Boolean) As Boolean

        Dim resultRow As UltraWinDataSource.UltraDataRow
        Dim result As String
        Dim gui1 As String = ""
        Dim strArray() As String = Strings.Split(ActiveDataInfo.Name, ".")
        Dim i As Integer
        Dim strPartial As String
        Dim strScript As String = ""

        makeScriptFileDB = False

        Try
            gui = ""
            For i = 0 To dataSource.Rows.Count - 1
                result = ""
                resultRow = dataSource.Rows.Item(i)
                ' script receives the entries, each prefixed with the database definition script.
                strPartial = getScriptResultDB(resultRow, i, outputDB, outputVdt, outputTable, script, result)

                If strPartial Is Nothing Then
                    Return False
                End If
                gui1 = "結果" + (i + 1).ToString + "=" + strPartial + vbCrLf
                gui1 += result
                strScript += gui1
            Next

            ' True is written as 1, and CBool in setParameter reads it back.
            strScript += "バイナリ出力=" + Convert.ToInt32(outputVdt).ToString() + vbCrLf
            ' setParameter assigns this number to DBTypeCombo.SelectedIndex, so the combo's item
            ' order must match the outputDB values.
            strScript += "出力形式=" + outputDB.ToString() + vbCrLf
            strScript += "最大表示個数=" + Me.strMaxText.Text.Trim() + vbCrLf

            Dim j As Integer
            For j = 0 To outputTable.Count - 1
                gui += "## " + CStr(outputTable.Keys(j)) + vbCrLf
                gui += "操作=1" + vbCrLf
                gui += strScript
                gui += vbCrLf

            Next
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' File (VAP) counterpart using getScriptResultVAP. Besides the conditions, only 最大表示個数 is
    ''' saved.
    ''' </summary>
    Public Overrides Function makeScriptFileVAP(ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim resultRow As UltraWinDataSource.UltraDataRow
        Dim result As String
        Dim gui1 As String = ""
        Dim i As Integer
        Dim strScript As String = ""

        makeScriptFileVAP = False

        Try
            gui = ""
            For i = 0 To dataSource.Rows.Count - 1
                result = ""
                resultRow = dataSource.Rows.Item(i)
                Dim strPartial As String = getScriptResultVAP(resultRow, i, outputTable, scriptList, result)
                If strPartial Is Nothing Then
                    Return False
                End If
                gui1 = "結果" + (i + 1).ToString + "=" + strPartial + vbCrLf
                gui1 += result
                strScript += gui1
            Next
            strScript += "最大表示個数=" + Me.strMaxText.Text.Trim() + vbCrLf
            Dim j As Integer
            For j = 0 To outputTable.Count - 1
                gui &= "## " & outputTable.Keys(j) & vbCrLf
                gui += "操作=1" + vbCrLf
                gui += strScript
                gui += vbCrLf

            Next
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Advances the counter used for the next auto name.
    ''' </summary>
    Public Overrides Sub IncrProductNumber()

        clsNameIdx += 1

    End Sub

#End Region

    ''' <summary>
    ''' ユーザーが明示的に新しい「結果」を追加したときに呼ばれます。
    ''' </summary>
    Public Sub RowSel_AddResult()
        ' Adds one result row with one condition, names it automatically, expands it and makes it
        ' the active row. Any exception is swallowed.
        Try
            Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
            Dim rowCount As Integer
            Dim newRowIdx As Integer
            Dim strTmp As String

            ' The data source grows by one result, and the new result always starts with one
            ' condition.
            rowCount = rowSelGrid.Rows.Count + 1
            dataSource.Rows.SetCount(rowCount)
            newRowIdx = rowCount - 1
            childrenRows = dataSource.Rows(newRowIdx).GetChildRows(0)
            childrenRows.SetCount(1)

            '最初の条件だけは、nothingに初期化しておく。
            colNameSimulation(rowSelGrid.Rows(newRowIdx).ChildBands(0).Rows(0).Cells("列名"))

            ' In R mode, the auto name uses RClsName instead of clsName.
            Dim clsNameStr As String = Me.clsName
            If RModCommon.isForR Then
                clsNameStr = RClsName
            End If
            ' getAutoName receives the prefix and the counter.
            strTmp = Me.getAutoName(clsNameStr, Me.clsNameIdx, True)

            Me.rowSelGrid.Rows(newRowIdx).Cells(0).Value = strTmp
            ' Result rows are expanded so their first condition is visible.
            If Not Strings.StrComp(Me.rowSelGrid.Rows(newRowIdx).Band.Key, "BandCondition") = 0 Then
                Me.rowSelGrid.Rows(newRowIdx).Expanded = True
            End If
            Me.rowSelGrid.ActiveRow = Me.rowSelGrid.Rows(newRowIdx)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Appends a condition to the result that owns the active row and sets up its column, using
    ''' strColName when given. Without a usable active row nothing is added.
    ''' </summary>
    Public Sub RowSel_AddCond(Optional ByVal strColName As String = "")
        Try
            ' With file or R data and no active row, a single result is activated so a condition
            ' can still be added.
            If (modCommon.ActiveDataInfo.Type = DataType.IsVAP) Or (modCommon.ActiveDataInfo.Type = DataType.IsRData) Then
                If (rowSelGrid.ActiveRow Is Nothing) Then
                    If (rowSelGrid.Rows.Count = 1) Then
                        rowSelGrid.Rows(0).Activate()
                    Else
                        Exit Try
                    End If
                End If
            Else
                If (rowSelGrid.ActiveRow Is Nothing) Then
                    Exit Try
                End If
            End If

            Dim activeRow As UltraWinGrid.UltraGridRow
            Dim cell As UltraWinGrid.UltraGridCell
            Dim rowIdx As Integer
            Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
            Dim childrenRowCount As Integer

            activeRow = rowSelGrid.ActiveRow
            ' Climbs from a detail or condition row to its result row. Other bands add nothing.
            If Strings.StrComp(activeRow.Band.Key, "BandDetail") = 0 Then
                activeRow = rowSelGrid.ActiveRow.ParentRow.ParentRow
            ElseIf Strings.StrComp(activeRow.Band.Key, "BandCondition") = 0 Then
                activeRow = rowSelGrid.ActiveRow.ParentRow
            ElseIf Strings.StrComp(activeRow.Band.Key, "BandGroup") = 0 Then
                activeRow = rowSelGrid.ActiveRow
            Else
                Return
            End If
            rowIdx = activeRow.Index
            childrenRows = dataSource.Rows(rowIdx).GetChildRows(0)
            childrenRowCount = childrenRows.Count
            ' SetCount with one more row appends an empty condition at index childrenRowCount.
            childrenRows.SetCount(childrenRowCount + 1)
            ' The first condition gets an empty joiner, which the condition builders turn into no
            ' operator. Later conditions default to かつ.
            If childrenRowCount = 0 Then
                childrenRows.Item(childrenRowCount).Item(0) = ""
            Else
                childrenRows.Item(childrenRowCount).Item(0) = "かつ"
            End If

            ' The grid row at the old count is the new condition.
            cell = rowSelGrid.Rows(rowIdx).ChildBands(0).Rows(childrenRowCount).Cells("列名")
            If Strings.StrComp(strColName, "") <> 0 Then
                cell.Value = strColName
            End If
            ' With no column given, the empty cell receives the first column name inside
            ' colNameSimulation.
            colNameSimulation(cell)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the string values of the right-clicked condition, then resyncs its checkboxes with
    ''' 対象.
    ''' </summary>
    Private Sub menuItemReload_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim tempStr As String = contextMenuRow.Cells("列名").Text
        Dim maxNum As Integer = Me.checkStrMaxText(True)

        ' The prompt appears only when the column is not cached and the maximum display count is
        ' at least maxRow.
        If (Me.existDetailColumn(tempStr, strDataInfo, maxNum) = False) AndAlso maxRow <= maxNum Then
            If modCommon.MsgBoxQueModal("データ情報取得に時間がかかる場合があります。続けますか？", False) = MsgBoxResult.No Then
                Return
            End If
        End If
        ' expand True makes displayStrDetailData read the values when no cache entry fits.
        displayStrDetailData(tempStr, contextMenuRow, True)
        reflectBandDetailCheck(contextMenuRow)

    End Sub

    ''' <summary>
    ''' Checks every detail row and writes all values to 対象 with a trailing comma, for example A,B,.
    ''' </summary>
    Private Sub menuItemAllSelect_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As String = ""

        Dim i As Integer
        For i = 0 To contextMenuRow.ChildBands(0).Rows.Count - 1
            contextMenuRow.ChildBands(0).Rows(i).Cells("選択").Value = True
            target += contextMenuRow.ChildBands(0).Rows(i).Cells("内容").Value.ToString()
            target += ","
        Next
        ' ChildBands(0).ParentRow is contextMenuRow itself, so this writes the condition's own 対象.
        contextMenuRow.ChildBands(0).ParentRow.Cells("対象").Value = target

    End Sub

    ''' <summary>
    ''' Unchecks every detail row and clears 対象.
    ''' </summary>
    Private Sub menuItemAllUnselect_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim j As Integer
        For j = 0 To contextMenuRow.ChildBands(0).Rows.Count - 1
            contextMenuRow.ChildBands(0).Rows(j).Cells("選択").Value = False
        Next
        contextMenuRow.ChildBands(0).ParentRow.Cells("対象").Value = ""

    End Sub

    ''' <summary>
    ''' Reads counts and percentages for the right-clicked condition when any count is still DBNull.
    ''' It asks first when the maximum display count is at least maxRow, and then resyncs the
    ''' checkboxes.
    ''' </summary>
    Private Sub menuItemCalc_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim tempStr As String
        Dim i As Integer
        Dim maxNum As Integer
        Dim willRead As Boolean = False

        tempStr = contextMenuRow.Cells("列名").Text
        maxNum = Me.checkStrMaxText(True)
        Try
            For i = 0 To contextMenuRow.ChildBands(0).Rows.Count - 1
                ' DBNull marks a count that is not yet read, as written by displayStrDetailData
                ' and by writeStrData without counts.
                If contextMenuRow.ChildBands(0).Rows(i).Cells("件数").Value Is DBNull.Value Then
                    willRead = True
                    Exit For
                End If
            Next
            If willRead Then
                ' Counting is started only if some count is still unread (DBNull).
                If maxRow <= maxNum Then
                    If modCommon.MsgBoxQueModal("データ情報取得に時間がかかる場合があります。続けますか？", False) = MsgBoxResult.No Then
                        Return
                    End If
                End If
                Me.writeStrData(contextMenuRow, True)
            End If
            reflectBandDetailCheck(contextMenuRow)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles the end of a list choice. For 条件演算 it resyncs editRow's checkboxes. For 列名 it clears
    ''' 対象 and the statistics, then sets 列属性, the operator list and the detail rows for the column's
    ''' type. It returns a result so that colNameSimulation can call it directly.
    ''' </summary>
    Public Function RowSelGrid_AfterCellListCloseUp(ByVal sender As Object, ByVal e As UltraWinGrid.CellEventArgs) Handles RowSel_UltraGrid.AfterCellListCloseUp

        Dim target As String
        Dim display As Integer = -1
        Dim columnIndex As Integer
        Dim columnType As Integer
        Dim childrenRows As UltraWinDataSource.UltraDataRowsCollection
        Dim dataRow As UltraWinGrid.UltraGridRow

        Try
            dataRow = e.Cell.Row
            If e.Cell.Column.Key = "条件演算" Then
                Me.reflectBandDetailCheck(Me.editRow)
                Return True
            End If
            If e.Cell.Column.Key <> "列名" Then Return False
            ' A maximum display count that is not a valid number blocks the column change, because
            ' defValue False returns -1 instead of the default.
            If Me.checkStrMaxText(False) < 0 Then Return False
            ' Clearing 対象 and the statistics first keeps values of the previous column from
            ' surviving.
            dataRow.Cells("対象").Value = ""
            display = -1
            writeRangeCell(dataRow, display)
            target = e.Cell.Text.Trim()
            columnIndex = Me.colNameIndex(target)
            ' An unknown column gives index -1, and indexing colTypes with it throws, which ends
            ' in the catch and returns False.
            columnType = dataSheetInfo.colTypes(columnIndex)
            ' Type 1 is a string column. Types above 1 are numeric. Zero or below, including the
            ' row-number pseudo column's -1, falls to the last branch.
            If columnType = dataHandling.DataSheetCommon.EnumColType.IsCharType Then
                ' expand False leaves one placeholder detail row unless a cache entry exists.
                Me.displayStrDetailData(target, dataRow, False)
                dataRow.Cells("列属性").Value = Me.strColType(columnType)
                With dataRow.Cells("条件演算")
                    .ValueList = Me.strOperateList
                    .Style = UltraWinGrid.ColumnStyle.DropDownList
                    ' The first string operator, 次のいずれか, becomes the default.
                    .Value = Me.strOperateList.ValueListItems(0).DataValue
                    .TabStop = DefaultableBoolean.False
                    .Activation = Activation.AllowEdit
                End With
                ' Returns here, so the shared 列属性 assignment at the end serves only the numeric
                ' and pseudo-column branches.
                Return True

            ElseIf columnType > 0 Then
                ' Numeric column: cached statistics or *** placeholders, with no detail rows.
                Me.displayDataDetailData(target, dataRow)
                With dataRow.Cells("条件演算")
                    .ValueList = Me.relOperateList
                    .Style = UltraWinGrid.ColumnStyle.DropDownList
                    ' The first relational operator, >, becomes the default.
                    .Value = Me.relOperateList.ValueListItems(0).DataValue
                    .TabStop = DefaultableBoolean.True
                    .Activation = Activation.AllowEdit
                End With

            Else     'Null 列
                ' columnType becomes 2 so that strColType below receives a positive type instead
                ' of the pseudo column's -1.
                columnType = 2
                childrenRows = dataSource.Rows(dataRow.ParentRow.Index).GetChildRows(0)(dataRow.Index).GetChildRows(0)
                childrenRows.SetCount(0)
                With dataRow.Cells("条件演算")
                    .ValueList = Me.relOperateList
                    .Style = UltraWinGrid.ColumnStyle.DropDownList
                    ' Item 4 of relOperateList is "<=", the default operator for such columns.
                    .Value = Me.relOperateList.ValueListItems(4).DataValue
                    .TabStop = DefaultableBoolean.True
                    .Activation = Activation.AllowEdit
                End With

            End If
            dataRow.Cells("列属性").Value = Me.strColType(columnType)
        Catch ex As Exception
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Hit-tests the press. On a condition row it toggles the joiner or copies a statistic to 対象.
    ''' On a detail row it attaches the context menu for a right click or tracks the Shift-click
    ''' anchor. Elsewhere it clears the anchor.
    ''' </summary>
    Public Sub RowSelGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RowSel_UltraGrid.MouseDown
        'sender で戻されたオブジェクトを取得する
        Dim myCell As UltraWinGrid.UltraGridCell
        Dim myColumn As UltraWinGrid.UltraGridColumn
        Dim myElement As Infragistics.Win.UIElement
        Dim shift As Short
        Dim cellText As String

        Try

            Dim point As New System.Drawing.Point(e.X, e.Y)
            ' ElementFromPoint takes the mouse position in the grid's client coordinates.
            myElement = Me.rowSelGrid.DisplayLayout.UIElement.ElementFromPoint(point)

            If myElement Is Nothing Then
                Me.rowSelGrid.ContextMenuStrip = Nothing
                Me.rowSelGrid.Update()

                Exit Sub
            End If
            ' The menu is cleared on every press, so it appears only after a right click on a
            ' detail row.
            Me.rowSelGrid.ContextMenuStrip = Nothing

            'UltraGridCell 要素を取得する
            myCell = CType(myElement.GetContext(GetType(UltraWinGrid.UltraGridCell)),
                                Infragistics.Win.UltraWinGrid.UltraGridCell)

            If Not (myCell Is Nothing) Then
                Select Case myCell.Row.Band.Key
                    Case "BandCondition"
                        ' A press on a condition row cancels any pending Shift-click range.
                        currentCell = Nothing
                        lastCell = Nothing
                        If myCell.Column.Key = "条件結合" Then
                            Me.changeCondStr(myCell)
                        ElseIf Me.rangeData1ColName.Contains(myCell.Column.Key) Or Me.rangeData2ColName.Contains(myCell.Column.Key) Then
                            ' Clicking a range value copies it to 対象 unless it is blank or ***.
                            cellText = myCell.Value.ToString().Trim()
                            If (cellText <> "") And (cellText <> notCalc) Then
                                myCell.Row.Cells("対象").Value = cellText
                            End If
                        End If

                    Case "BandDetail"
                        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
                            Me.rowSelGrid.ContextMenuStrip = bandDetailContextMenu
                            ' The condition row that owns the clicked detail row.
                            Me.contextMenuRow = myCell.Row.ParentRow

                        Else
                            ' Keys.Shift is &H10000, Control &H20000 and Alt &H40000. A quotient
                            ' of 1 therefore means Shift alone; Shift with Control gives 3 and is
                            ' not a range click.
                            shift = CType(System.Windows.Forms.Control.ModifierKeys \ &H10000, Int16)
                            If shift <> 1 Then
                                Me.lastCell = myCell
                                ' A click without Shift alone resets the anchor and skips the
                                ' range logic.
                                GoTo setLine
                            End If
                            ' The anchor moves unless this is a Shift+left click in the same
                            ' detail band, meaning the same result and condition. Only then is
                            ' currentCell set for range filling.
                            If Me.lastCell Is Nothing Then
                                Me.lastCell = myCell
                            ElseIf e.Button <> System.Windows.Forms.MouseButtons.Left Then
                                Me.lastCell = myCell
                            ElseIf Me.lastCell.Row.ParentRow.ParentRow.Index <> myCell.Row.ParentRow.ParentRow.Index Then
                                Me.lastCell = myCell
                            ElseIf Me.lastCell.Row.ParentRow.Index <> myCell.Row.ParentRow.Index Then
                                Me.lastCell = myCell
                            Else
                                Me.currentCell = myCell
                            End If
                        End If


                    Case Else
                        Me.lastCell = Nothing
                        Me.currentCell = Nothing

                End Select
setLine:

            Else
                Me.rowSelGrid.ContextMenuStrip = Nothing

            End If


            ' When the point has no column context, the menu is removed again.
            myColumn = CType(myElement.GetContext(GetType(UltraWinGrid.UltraGridColumn)),
                    Infragistics.Win.UltraWinGrid.UltraGridColumn)

            If myColumn Is Nothing Then
                Me.rowSelGrid.ContextMenuStrip = Nothing

            End If

            ' イベント処理の再表示をしておく
            Call Me.rowSelGrid.Update()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Before a string condition row expands, loads its values. It asks first when no cache entry
    ''' covers the maximum count and that count is at least maxRow.
    ''' </summary>
    Public Sub RowSelGrid_BeforeRowExpanded(ByVal sender As Object, ByVal e As UltraWinGrid.CancelableRowEventArgs) Handles RowSel_UltraGrid.BeforeRowExpanded

        If Strings.StrComp(e.Row.Band.Key, "BandCondition") <> 0 Then
            Exit Sub
        End If
        If Strings.StrComp(e.Row.Cells("列属性").Text, "文字列") <> 0 Then
            Exit Sub
        End If
        Dim tempStr As String = e.Row.Cells("列名").Text
        Dim maxNum As Integer = Me.checkStrMaxText(True)
        ' Answering No cancels the expansion as well as the load.
        If (Me.existDetailColumn(tempStr, strDataInfo, maxNum) = False) AndAlso maxRow <= maxNum Then
            If modCommon.MsgBoxQueModal("データ情報取得に時間がかかる場合があります。続けますか？", False) = MsgBoxResult.No Then
                e.Cancel = True
                Return
            End If
        End If
        displayStrDetailData(tempStr, e.Row, True)

    End Sub


    ''' <summary>
    ''' reflectBandDetailCheck skips collapsed rows, so the checkboxes are synced with 対象 only once
    ''' the row has expanded.
    ''' </summary>
    Public Sub RowSelGrid_AfterRowExpanded(ByVal sender As Object, ByVal e As UltraWinGrid.RowEventArgs) Handles RowSel_UltraGrid.AfterRowExpanded

        If Strings.StrComp(e.Row.Band.Key, "BandCondition") <> 0 Then
            Exit Sub
        End If
        If Strings.StrComp(e.Row.Cells("列属性").Text, "文字列") <> 0 Then
            Exit Sub
        End If


        reflectBandDetailCheck(e.Row)

    End Sub


    ''' <summary>
    ''' Keeps 対象 and the detail checkboxes in step. A checkbox change rebuilds 対象 from the checked
    ''' values, a 対象 edit restarts the debounce timer, and an operator change records the row for
    ''' the later sync.
    ''' </summary>
    Public Sub RowSelGrid_CellChange(ByVal sender As Object, ByVal e As UltraWinGrid.CellEventArgs) Handles RowSel_UltraGrid.CellChange

        Dim i, stRow, endRow As Integer
        Dim detailBand As UltraWinGrid.UltraGridChildBand
        Dim onoff As Boolean
        Dim changeFlg As Boolean

        Try
            Select Case e.Cell.Column.Key
                Case "選択"
                    Dim target As String = ""
                    If (Not lastCell Is Nothing) And (Not currentCell Is Nothing) Then
                        ' For example, an anchor at row 5 and a click at row 2 fill rows 2 through
                        ' 5.
                        If lastCell.Row.Index > currentCell.Row.Index Then
                            stRow = currentCell.Row.Index
                            endRow = lastCell.Row.Index
                        Else
                            stRow = lastCell.Row.Index
                            endRow = currentCell.Row.Index
                        End If
                        detailBand = currentCell.Row.ParentRow.ChildBands(0)
                        ' Fills the rows from the lower to the higher index with the anchor's
                        ' value. The anchor then moves to the clicked cell.
                        onoff = CBool(lastCell.Value)
                        For i = stRow To endRow
                            detailBand.Rows(i).Cells("選択").Value = onoff
                        Next
                        ' The clicked cell becomes the new anchor for the next Shift-click.
                        lastCell = currentCell
                        currentCell = Nothing
                        ' After a range fill the clicked box already holds its new value, so the
                        ' loop below reads it like any other row.
                        changeFlg = True

                    Else
                        changeFlg = False
                    End If

                    detailBand = e.Cell.Row.ParentRow.ChildBands(0)
                    For i = 0 To detailBand.Rows.Count - 1
                        ' The clicked checkbox's Value still holds its state before the click, so
                        ' it counts as selected when Value is False.
                        If (i = e.Cell.Row.Index) And Not changeFlg Then
                            '実際に書き直された時は、スキップする。
                            If detailBand.Rows(i).Cells("選択").Value = False Then
                                target += (detailBand.Rows(i).Cells("内容").Value).ToString
                                target += ","
                            End If
                        Else
                            If detailBand.Rows(i).Cells("選択").Value = True Then
                                target += (detailBand.Rows(i).Cells("内容").Value).ToString
                                target += ","
                            End If
                        End If
                    Next
                    ' Selected values are joined with a trailing comma, for example "A,B,".
                    ' Readers of 対象 skip that last empty entry.
                    e.Cell.Row.ParentRow.Cells("対象").Value = target
                    ' Reactivating the row and the cell keeps focus on the box that was clicked.
                    e.Cell.Row.Activate()
                    e.Cell.Activate()
                    Me.editRow = e.Cell.Row.ParentRow
                Case "対象"
                    ' Numeric conditions have no checkboxes, so no timer is started for them.
                    If Strings.StrComp(e.Cell.Row.Cells("列属性").Text, "文字列") <> 0 Then
                        Exit Sub
                    End If
                    Me.editRow = e.Cell.Row
                    ' Each change restarts the timer, so the checkboxes are updated only after a
                    ' 1.2 s pause in typing.
                    inputTimer.Stop()
                    inputTimer.Start()

                Case "条件演算"
                    Me.editRow = e.Cell.Row
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A double-click on 条件結合 toggles the joiner. On a statistic cell it computes *** values or
    ''' copies a computed value to 対象. On a detail count or percentage, or on any detail cell
    ''' showing ***, it reads counts for the whole condition.
    ''' </summary>
    Public Sub RowSelGrid_DoubleClickCell(ByVal sender As Object, ByVal e As UltraWinGrid.DoubleClickCellEventArgs) Handles RowSel_UltraGrid.DoubleClickCell

        Dim allData As Boolean = True
        Dim tempStr As String
        Dim maxNum As Integer
        Dim cellText As String
        Dim isRange1, isRange2 As Boolean

        Try
            tempStr = e.Cell.Column.Key
            Select Case e.Cell.Row.Band.Key
                Case "BandCondition"
                    If (tempStr = "条件結合") Then
                        changeCondStr(e.Cell)
                    Else
                        isRange1 = Me.rangeData1ColName.Contains(tempStr)
                        isRange2 = Me.rangeData2ColName.Contains(tempStr)
                        ' Other columns of a condition row are ignored.
                        If (isRange1 = False) And (isRange2 = False) Then Return
                        cellText = e.Cell.Value.ToString().Trim()
                        If cellText = notCalc Then
                            ' Large data asks first. isRange2 requests quartiles only when a
                            ' quartile column was double-clicked.
                            If Me.dataSheetInfo.nRow >= maxRow Then
                                If modCommon.MsgBoxQueModal("このデータの詳細表示は、行数が多いため、時間がかかる恐れがあります。続けますか？", False) = MsgBoxResult.No Then
                                    allData = False
                                End If
                            End If
                            If allData = True Then
                                Me.writeRangeData(e.Cell.Row, isRange2)
                            End If
                        ElseIf cellText <> "" Then
                            e.Cell.Row.Cells("対象").Value = cellText
                        End If
                    End If

                Case "BandDetail"
                    cellText = e.Cell.Value.ToString().Trim()
                    ' Continues when the column is 件数 or パーセンテージ, or when the cell shows ***.
                    If Not tempStr = "件数" And Not tempStr = "パーセンテージ" And Not cellText = notCalc Then Return

                    maxNum = Me.checkStrMaxText(True)

                    ' For example, data of 600000 rows triggers the question while 1000 rows does
                    ' not.
                    If Me.dataSheetInfo.nRow >= maxRow Then
                        If modCommon.MsgBoxQueModal("このデータの詳細表示は、行数が多いため、時間がかかる恐れがあります。続けますか？", False) = MsgBoxResult.No Then
                            allData = False
                        End If
                    End If
                    If allData = True Then
                        ' The condition row that owns the detail rows is passed, so counts are
                        ' read for all its values at once.
                        writeStrData(e.Cell.Row.ParentRow, True)
                    End If

            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Checks a delete request before any rows go. Only the first selected row's band decides
    ''' whether detail rows are involved.
    ''' </summary>
    Public Sub RowSelGrid_BeforeRowsDeleted(ByVal sender As Object,
                ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles RowSel_UltraGrid.BeforeRowsDeleted
        Try
            ' Detail rows cannot be deleted. A result or condition collection always keeps at
            ' least one row.
            e.DisplayPromptMsg = False
            If Strings.StrComp(e.Rows(0).Band.Key, "BandDetail") = 0 Then
                e.Cancel = True
            ElseIf e.Rows.Length = e.Rows(0).ParentCollection.Count Then
                MsgBoxExclaModal("結果または条件を、すべて消すことはできません。")
                e.Cancel = True
            Else
                If MsgBoxQueModal("削除しますか？", False) = MsgBoxResult.No Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After any deletion, the first condition of every result has its joiner cleared.
    ''' </summary>
    Public Sub RowSelGrid_AfterRowsDeleted(ByVal sender As Object, ByVal e As EventArgs) Handles RowSel_UltraGrid.AfterRowsDeleted

        Dim rows As UltraWinGrid.RowsCollection = rowSelGrid.Rows
        Dim row As UltraWinGrid.UltraGridRow
        Dim bandRow As UltraWinGrid.UltraGridRow
        Dim bands As UltraWinGrid.ChildBandsCollection
        Dim i, j As Integer

        Try
            For i = 0 To rows.Count - 1
                row = rows(i)
                bands = row.ChildBands
                For j = 0 To bands.Count - 1
                    If Strings.StrComp(bands(j).Key, "BandCondition") = 0 Then
                        If (bands(j).Rows.Count > 0) Then
                            bandRow = bands(j).Rows(0)
                            Try
                                ' Keeps the rule that the first condition of a result has no
                                ' joiner after a deletion.
                                bandRow.Cells("条件結合").Value = ""
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
