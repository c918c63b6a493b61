' Provides the panel for adding columns. The user types new column names and formulas into a
' two-column grid and picks existing columns from a list, which inserts references into the
' formula cell. checkParameter validates the grid. One of the makeScriptFile methods then turns
' each filled row into script for the kind of active data: an R data frame, a VAP or BD file, or a
' database table. Each builder also writes gui text as key=value lines, and setParameter parses
' those lines back into the grid. setInfo and setInitialize reset the grid to a single blank row,
' and the key handlers keep a blank row at the bottom while the user types.
Imports System.Collections.Specialized
Imports BDMCommon.Instances

Imports VRPCore
Imports Encryption.EncrypterUtility

Public Class clsColAddition
    Inherits clsBase
    ''' <summary>
    ''' Base name passed to getAutoName for the default result name; setInfo uses RClsName instead
    ''' when RModCommon.isForR is set.
    ''' </summary>
    Private clsName As String = "列追加"
    Private RClsName As String = "ColAdd"
    ''' <summary>
    ''' Index passed to getAutoName along with the base name.
    ''' </summary>
    Private clsNameIdx As Integer = 1
    ''' <summary>
    ''' Editing control of the formula cell being edited, or Nothing when the edit is in the name
    ''' column or the current cell has changed; the list box double-click uses it to insert at the
    ''' caret.
    ''' </summary>
    Private currentTextBox As System.Windows.Forms.TextBox = Nothing

    Public colAddGrid As DataGridView
    Friend WithEvents ColAdd_DataGrid As System.Windows.Forms.DataGridView
    Public colNameList As ListBox
    Friend WithEvents ColAdd_ListBox As System.Windows.Forms.ListBox
    Public resultNameText As TextBox

    ''' <summary>
    ''' Appends a blank, left-aligned row only when the current cell is on the grid's last row, and
    ''' returns whether a row was added, so typing in the bottom row leaves an empty row under it.
    ''' </summary>
    Private Function addRow() As Boolean
        Dim ret As Boolean = False
        If colAddGrid.CurrentCell.RowIndex = colAddGrid.Rows.Count - 1 Then
            Dim rowIdx As Integer = colAddGrid.Rows.Add()
            ret = True
            For Each cell As DataGridViewCell In colAddGrid.Rows(rowIdx).Cells
                cell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            Next
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Checks every table("...") reference in a formula against the names in colNameList. Returns
    ''' False on an unclosed reference or an unknown name, and True once no references remain,
    ''' including when there were none. Each pass cuts rest just after the closing quote-parenthesis
    ''' and restarts at position 1. Example: for table("x")+table("y") the name starts at 8 and the
    ''' closing pair at 9, giving "x"; rest becomes +table("y") for the next pass.
    ''' </summary>
    Private Function containsColumnFormula(ByVal formula As String) As Boolean
        Dim colName As String
        Dim idx1 As Integer
        Dim sidx1 As Integer = 1
        Dim startLetter As String = "table("""
        Dim endLetter As String = """)"
        Dim rest As String = formula
        Do
            sidx1 = InStr(sidx1, rest, startLetter)
            If sidx1 = 0 Then
                Exit Do
            End If
            idx1 = InStr(sidx1 + startLetter.Length, rest, endLetter)
            If idx1 = 0 Then
                Return False
            End If
            colName = Mid(rest, sidx1 + startLetter.Length, idx1 - (sidx1 + startLetter.Length))
            If colNameList.Items.Contains(colName) = False Then
                Return False
            End If
            sidx1 = 1
            rest = Mid(rest, idx1 + endLetter.Length)
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Hands the delegates to the base, then leaves the grid with one blank row and an empty column
    ''' list.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal rutils As RUtils, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, _
                                       ByVal callExe As CallDoExe, ByVal callRevW As CallRevWord, ByVal callRRevW As CallRRevWord)
        MyBase.setInitialize(dbScript, rutils, callPrint, callAllData, callExe, callRevW, callRRevW)
        Me.colAddGrid.Rows.Clear()
        colNameList.Items.Clear()
        colAddGrid.Rows.Add()
        Me.TabIndex = 2
    End Sub
    ''' <summary>
    ''' Same reset as the other overload, for the base setup that takes no RUtils.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, _
                                       ByVal callExe As CallDoExe, ByVal callRevW As CallRevWord)
        MyBase.setInitialize(dbScript, callPrint, callAllData, callExe, callRevW)
        Me.colAddGrid.Rows.Clear()
        colNameList.Items.Clear()
        colAddGrid.Rows.Add()
        Me.TabIndex = 2
    End Sub
    Public Overrides Sub setInfo()
        colNameList.SuspendLayout()
        Dim strName As String = clsName
        If RModCommon.isForR = True Then
            strName = RClsName
        End If
        resultNameText.Text = getAutoName(strName, clsNameIdx, False)
        Me.colAddGrid.Rows.Clear()
        colNameList.Items.Clear()
        colAddGrid.Rows.Add()
        For i As Integer = 0 To ActiveDataInfo.DataSheetInfo.nCol - 1
            colNameList.Items.Add(ActiveDataInfo.DataSheetInfo.colNames(i))
        Next i
        colNameList.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Returns True only when the result name passes checkResultName, no entered name repeats an
    ''' existing column of the active sheet, at least one row has both a name and a formula, and no
    ''' row has just one of them. Fully blank rows are ignored.
    ''' </summary>
    Public Overrides Function checkParameter() As Boolean
        Dim ret As Boolean = False
        Dim strName As String = ""
        Dim changedName As String = Nothing
        ret = False
        strName = resultNameText.Text.Trim
        ' checkResultName may supply a replacement name through changedName, which is written back
        ' to the text box.
        If Me.checkResultName(strName, changedName) = False Then
            Return ret
        Else
            If changedName IsNot Nothing Then
                resultNameText.Text = changedName
            End If
        End If
        Dim chk As Boolean = True
        Dim emptyNameFound As Boolean = False
        Dim emptyFormulaFound As Boolean = False
        Dim nameEmpty, formulaEmpty As Boolean
        Dim colName As String
        For row As Integer = 0 To colAddGrid.RowCount - 1
            ' nameEmpty is True when the name cell is empty and formulaEmpty when the formula cell
            ' is empty. chk stays True only while no row has both filled.
            nameEmpty = True
            formulaEmpty = True
            If colAddGrid.Item(0, row).Value IsNot Nothing Then
                nameEmpty = False
                colName = colAddGrid.Item(0, row).Value.ToString.Trim
                ' The trimmed name is compared, so a name that differs only by surrounding spaces
                ' still counts as existing.
                If ActiveDataInfo.DataSheetInfo.colNames.Contains(colName) = True Then
                    MsgBoxExclaModal("同じ名前の列名が既に存在しています。")
                    Return ret
                End If
            End If
            If colAddGrid.Item(1, row).Value IsNot Nothing Then
                formulaEmpty = False
            End If

            ' Rows with both cells blank fall through unchanged.
            If nameEmpty And formulaEmpty Then
            Else
                If nameEmpty = False And formulaEmpty = False Then
                    chk = False
                Else
                    If nameEmpty Then
                        emptyNameFound = True
                    End If
                    If formulaEmpty Then
                        emptyFormulaFound = True
                    End If
                End If
            End If
        Next
        ' Errors are reported in this order: no complete row at all, then a row missing its name,
        ' then a row missing its formula.
        If chk Then
            MsgBoxExclaModal("列名と計算式を1つ以上記入してください。")
        Else
            If emptyNameFound Then
                MsgBoxExclaModal("空欄の列名があります。")
            ElseIf emptyFormulaFound Then
                MsgBoxExclaModal("空欄の計算式があります。")
            Else
                ret = True
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Restores the form from gui text written by the makeScriptFile methods, one key=value line at
    ''' a time, stopping at the first empty line or the end of the text. An unknown column reference
    ''' or a parse error resets the form through setInfo and returns False. Unknown keys are
    ''' ignored.
    ''' </summary>
    Public Overrides Function setParameter(ByVal param As String) As Boolean
        Dim res As Boolean = False
        Dim idx As Integer
        Try
            Dim sr As New System.IO.StringReader(param)
            Dim rLine As String
            Do
                rLine = sr.ReadLine
                If rLine = vbNullString Then
                    Exit Do
                End If

                Dim leftSide As String = Nothing
                Dim rightSide As String = Nothing
                getBothSides(rLine, leftSide, rightSide, "=")
                ' A 列N value is the column name followed by the formula, split on ifoJoinDelm.
                ' Blanking the first piece makes the join start with one delimiter, and the first
                ' character is then dropped, so a formula that itself contains the delimiter is
                ' rebuilt whole.
                If leftSide Like "列*" Then
                    Dim splitData() As String = Split(rightSide, ifoJoinDelm)
                    Dim sName As String = splitData(0)
                    splitData(0) = Nothing
                    Dim formula As String = String.Join(ifoJoinDelm, splitData)
                    formula = Microsoft.VisualBasic.Strings.Right(formula, Len(formula) - 1)
                    ' A formula naming a column not in the current list aborts the whole restore,
                    ' not just this row.
                    If containsColumnFormula(formula) = False Then
                        GoTo setSkip
                    End If

                    ' N is one-based, so 列1 fills grid row 0. Example: 列3 on a one-row grid adds
                    ' rows until there are four, fills row 2 and leaves row 3 blank.
                    idx = CInt(Replace(leftSide, "列", ""))
                    ' Rows are added up to row N, blank rows included where the numbers have a
                    ' gap, so the grid keeps one blank row after the last restored column.
                    Do While colAddGrid.Rows.Count <= idx
                        Dim rowIdx As Integer = colAddGrid.Rows.Add()
                        For Each cell As DataGridViewCell In colAddGrid.Rows(rowIdx).Cells
                            cell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Next
                    Loop
                    colAddGrid.Item(0, idx - 1).Value = sName
                    colAddGrid.Item(1, idx - 1).Value = formula
                ElseIf leftSide Like "結果" Then
                    resultNameText.Text = rightSide
                ElseIf leftSide Like "並列実行数" Then
                    ' The remaining keys restore the parallel count, the binary-output check and
                    ' the output-format combo index recorded by makeScriptFileBD and
                    ' makeScriptFileDB.
                    NParallel = CInt(rightSide)
                ElseIf leftSide Like "バイナリ出力" Then
                    OutputVdtCheck.Checked = CBool(rightSide)
                ElseIf leftSide Like "出力形式" Then
                    DBTypeCombo.SelectedIndex = CInt(rightSide)
                End If
            Loop
            ' idx is the last 列 number read, so the current cell lands on the row just after that
            ' column, or on row 0 when no 列 line was read.
            colAddGrid.CurrentCell = colAddGrid.Item(0, idx)
            colAddGrid.EndEdit()

        Catch ex As Exception
            GoTo setSkip
        End Try
        Return True
setSkip:
        setInfo()
        Return res
    End Function
    ''' <summary>
    ''' Builds R script in four steps. It binds the active data to input and builds acol as a
    ''' data.frame of name=formula pairs. It computes the result with vrp.RColAddition, then appends
    ''' it under its own name to the list held in rObjName, creating the list when it is empty.
    ''' outputTable maps the result name to RData.
    ''' </summary>
    Public Overrides Function makeScriptFileRData(ByVal rObjName As String, ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim flag As Boolean = False
        Try
            Dim scriptStr As String = ""
            gui = ""
            Dim resultName As String = resultNameText.Text.Trim
            gui = gui & "結果=" & resultName & vbCrLf
            Dim newStr As String = ""
            Dim originalColName As String
            Dim formula As String
            For Row As Integer = 0 To colAddGrid.RowCount - 1
                ' Only rows with both cells empty are skipped. Any other row needs both cells set,
                ' as checkParameter enforces, because a missing value raises on ToString and the
                ' method then returns False through the Catch.
                If colAddGrid.Item(0, Row).Value Is Nothing And colAddGrid.Item(1, Row).Value Is Nothing Then
                    Continue For
                End If
                originalColName = colAddGrid.Item(0, Row).Value.ToString.Trim
                formula = colAddGrid.Item(1, Row).Value.ToString.Trim
                newStr = newStr & originalColName & "=" & formula & ifoJoinDelm
                ' The 列N number is the grid row plus one, matching how setParameter places it
                ' back.
                gui = gui & "列" & (Row + 1).ToString & "=" & originalColName & "," & formula & vbCrLf
            Next
            ' deleteEndDelm removes the delimiter left after the last pair before the pairs go
            ' into the data.frame call.
            newStr = deleteEndDelm(newStr, ifoJoinDelm)
            scriptStr = "input <- " & ActiveDataInfo.RName & vbCrLf
            scriptStr = scriptStr & "acol <- data.frame(" & newStr & ")" & vbCrLf
            scriptStr = scriptStr & resultName & " <- vrp.RColAddition(input,acol)" & vbCrLf
            scriptStr = scriptStr & "if(length(" & rObjName & ")==0){" & rObjName & " <<- list(" & resultName & "=" & resultName & ")}else{" & rObjName & " <<- c(" & rObjName & "," & resultName & "=list(" & resultName & "))} #" & vbCrLf
            ' The header line and 操作=3 are put in front only after all the other gui lines are
            ' gathered.
            gui = "## " & resultName & vbCrLf & "操作=3" & vbCrLf & gui
            ' OrderedDictionary.Add raises when the key is already present, so a result name
            ' already in outputTable makes this method return False.
            outputTable.Add(resultName, "RData")
            scriptList.Add(scriptStr)
        Catch ex As Exception
            flag = False
            GoTo setFinish
        End Try
        flag = True
setFinish:
        Return flag
    End Function
    ''' <summary>
    ''' Builds file-based script. It reads the active data file into table and adds the parallel
    ''' settings when NParallel is 2 or more. It appends the pre-processing from getProCondScriptBD,
    ''' defines one buffer column per filled row and binds them to table. Finally it hands the
    ''' output-folder line to getEndCondScriptBD and dumps the result to a fresh temporary .vdt file
    ''' recorded in outputTable.
    ''' </summary>
    Public Overrides Function makeScriptFileBD(ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim vdtPath As String = ""
        Dim flag As Boolean = False
        Try
            Dim scriptStr As String = ""
            gui = ""
            Dim sLine As String

            scriptStr = "table = read_file(" & quote(ActiveDataInfo.DataPath) & ");" & vbCrLf
            If NParallel >= 2 Then
                scriptStr = scriptStr & "filePathList = as.list( table );" & vbCrLf
                scriptStr = scriptStr & "nparallel = " & NParallel & ";" & vbCrLf
            End If

            Dim resultName As String = resultNameText.Text.Trim
            gui = gui & "結果=" & resultName & vbCrLf

            vdtPath = m_vmsObj.getOneTempFile & ".vdt"

            getProCondScriptBD(scriptStr)

            Dim bufColName As String
            Dim originalColName As String
            Dim tmpColName As String = String.Empty
            Dim formula As String
            For Row As Integer = 0 To colAddGrid.RowCount - 1
                If colAddGrid.Item(0, Row).Value Is Nothing And colAddGrid.Item(1, Row).Value Is Nothing Then
                    Continue For
                End If
                originalColName = colAddGrid.Item(0, Row).Value.ToString.Trim
                formula = colAddGrid.Item(1, Row).Value.ToString.Trim
                ' Buffer names follow the grid row, not a running count, so skipped blank rows
                ' leave gaps. Example: rows 0 and 2 filled give a1 and a3, and the bind call
                ' cbind(table,a1,a3).
                bufColName = "a" & (Row + 1).ToString
                scriptStr = scriptStr & bufColName & "(" & quote(originalColName) & ")" & " = " & formula & ";" & vbCrLf
                tmpColName = tmpColName & "," & bufColName
                gui = gui & "列" & (Row + 1).ToString & "=" & originalColName & "," & formula & vbCrLf
            Next

            scriptStr = scriptStr & "   result = cbind(table" & tmpColName & ");" & vbCrLf
            sLine = "outputFolder1 = " & quote(BigDataProperty.OutputFolder & "\" & resultName) & "; //" & vbCrLf

            getEndCondScriptBD(resultName, sLine, scriptStr)

            scriptStr = scriptStr & "dump_to_file(" & resultName & ", " & quote(vdtPath) & "); //" & vbCrLf
            ' Only this builder records 並列実行数, which setParameter reads back into NParallel.
            gui = gui & "並列実行数=" & NParallel.ToString & vbCrLf
            gui = "## " & resultName & vbCrLf & "操作=3" & vbCrLf & gui
            outputTable.Add(resultName, vdtPath)
            scriptList.Add(scriptStr)

        Catch ex As Exception
            flag = False
            GoTo setFinish
        End Try
        flag = True
setFinish:
        Return flag
    End Function

    ''' <summary>
    ''' Builds SQL-backed script. A select over the pre-processed source adds each formula as a
    ''' named column. The result table is then dropped and created, or, for Arrow server output, a
    ''' plain select script is used. With outputVdt the table is also dumped to a temporary .vdt
    ''' file; otherwise outputTable records it as DB. The default DB script goes in front of the
    ''' whole script.
    ''' </summary>
    Public Overrides Function makeScriptFileDB(ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String, ByVal outputDB As Integer, ByVal outputVdt As Boolean) As Boolean
        Dim flag As Boolean = False
        Dim dbName As String = ""
        Dim pswd As String = ""
        Dim dbType As String = ""
        Dim uid As String = ""
        Dim vdtPath As String
        Try
            Dim scriptStr As String = ""
            gui = ""
            m_dbScript.getDBInfo(dbName, uid, pswd, dbType)
            Dim defScript As String
            defScript = m_dbScript.getDefScript(False) & "//" & vbCrLf
            Dim fromTableDBName As String
            Dim resultOfCondBD As String
            fromTableDBName = getDBName(ActiveDataInfo.Name)
            resultOfCondBD = getResultName(ActiveDataInfo.Name)
            Dim resultOfCondDBName As String
            resultOfCondDBName = getDBName(resultOfCondBD)
            If resultOfCondDBName <> "" Then
                resultOfCondDBName = uid
                resultOfCondDBName = resultOfCondDBName.ToUpper
            End If

            Dim resultName As String = resultNameText.Text.Trim
            gui = gui & "結果=" & resultName & vbCrLf
            Dim tableName As String = resultName
            Dim origTBName, newTBName As String
            ' origTBName is the source database name, a dot and the table name; newTBName is the
            ' same with dots turned to underscores, e.g. sch.res becomes sch_res. They serve as
            ' the outputTable key and the script variable name.
            origTBName = fromTableDBName & "." & tableName
            newTBName = origTBName.Replace(".", "_")

            Dim selectScript As String = "select " & resultOfCondBD & ".*"
            Dim originalColName As String
            Dim formula As String
            For Row As Integer = 0 To colAddGrid.RowCount - 1
                If colAddGrid.Item(0, Row).Value Is Nothing And colAddGrid.Item(1, Row).Value Is Nothing Then
                    Continue For
                End If
                originalColName = colAddGrid.Item(0, Row).Value.ToString.Trim
                formula = colAddGrid.Item(1, Row).Value.ToString.Trim
                ' Each formula is parenthesised and aliased, e.g. select X.*, (a+b) as s from X.
                selectScript = selectScript & ", (" & formula & ") as " & originalColName
                gui = gui & "列" & (Row + 1).ToString & "=" & originalColName & "," & formula & vbCrLf
            Next
            selectScript = selectScript & " from " & resultOfCondBD
            Dim deleteScript As String
            If outputDB <> DBOutput.outputArrowServer Then
                ' For Oracle and HDB the table name is upper-cased and both derived names are
                ' rebuilt from it, and the drop runs only when the confirm query returned exactly
                ' one row. Other database types drop unconditionally.
                If dbType.IndexOf("Oracle") >= 0 Then
                    tableName = tableName.ToUpper
                    origTBName = fromTableDBName & "." & tableName
                    newTBName = origTBName.Replace(".", "_")

                    deleteScript = m_dbScript.getConfirmTableScriptForOracle(tableName)
                    scriptStr = m_dbScript.getVAPRunScript(deleteScript, "result") & vbCrLf
                    deleteScript = m_dbScript.getDeleteTableScript(tableName, outputDB)
                    scriptStr = scriptStr & "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(deleteScript, "") & "}" & vbCrLf
                ElseIf dbType.IndexOf("HDB") >= 0 Then
                    tableName = tableName.ToUpper
                    origTBName = fromTableDBName & "." & tableName
                    newTBName = origTBName.Replace(".", "_")

                    deleteScript = m_dbScript.getConfirmTableScriptForHana(tableName)
                    scriptStr = m_dbScript.getVAPRunScript(deleteScript, "result") & vbCrLf
                    deleteScript = m_dbScript.getDeleteTableScript(tableName, outputDB)
                    scriptStr = scriptStr & "if(nrow(result)==1){" & m_dbScript.getVAPRunScript(deleteScript, "") & "}" & vbCrLf
                Else
                    deleteScript = m_dbScript.getDeleteTableScript(tableName, outputDB)
                    scriptStr = m_dbScript.getVAPRunScript(deleteScript, "") & vbCrLf
                End If
                scriptStr = scriptStr & m_dbScript.getCreateTableScript(tableName, selectScript, outputDB, False) & vbCrLf
                If outputVdt = True Then
                    scriptStr = scriptStr & m_dbScript.getResultVAPRunScript(tableName, newTBName) & vbCrLf
                End If
            Else
                ' Arrow server output uses the bare table name for both the key and the variable.
                origTBName = tableName
                newTBName = tableName
                scriptStr = m_dbScript.getSelectTableScript(tableName, selectScript) & vbCrLf
            End If
            If outputVdt = True Then
                vdtPath = m_vmsObj.getOneTempFile & ".vdt"
                ' The dump is guarded so that a null result variable writes no file.
                scriptStr = scriptStr & "if(not is.null(" & newTBName & ")){dump_to_file(" & newTBName & ", " & quote(vdtPath) & ");} //" & vbCrLf
                outputTable.Add(origTBName, vdtPath)
            Else
                outputTable.Add(origTBName, "DB")
            End If

            ' The output flag is written as 0 or 1 and the output type as its integer, which
            ' setParameter turns back into the check box and the combo's selected index.
            gui = gui & "バイナリ出力=" & Convert.ToInt32(outputVdt).ToString & vbCrLf
            gui = gui & "出力形式=" & outputDB.ToString & vbCrLf
            ' Unlike the other builders, the header names the qualified origTBName.
            gui = "## " & origTBName & vbCrLf & "操作=3" & vbCrLf & gui

            scriptList.Add(defScript & scriptStr)

        Catch ex As Exception
            flag = False
            GoTo setFinish
        End Try
        flag = True
setFinish:
        Return flag
    End Function
    ''' <summary>
    ''' Uses the same row handling and buffer naming as makeScriptFileBD, but with no parallel,
    ''' pre-processing or post-processing steps. table is read, the buffer columns are bound onto it
    ''' straight into the result name, and the result is dumped to a new temporary .vdt file.
    ''' </summary>
    Public Overrides Function makeScriptFileVAP(ByRef outputTable As OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean
        Dim vdtPath As String = ""
        Dim flag As Boolean = False
        Try
            Dim scriptStr As String = ""
            gui = ""

            Dim resultName As String = resultNameText.Text.Trim
            gui = gui & "結果=" & resultName & vbCrLf

            vdtPath = m_vmsObj.getOneTempFile & ".vdt"

            scriptStr = scriptStr & "table = read_file(" & quote(ActiveDataInfo.DataPath) & ");" & vbCrLf

            Dim bufColName As String
            Dim originalColName As String
            Dim tmpColName As String = String.Empty
            Dim formula As String
            For Row As Integer = 0 To colAddGrid.RowCount - 1
                If colAddGrid.Item(0, Row).Value Is Nothing And colAddGrid.Item(1, Row).Value Is Nothing Then
                    Continue For
                End If
                originalColName = colAddGrid.Item(0, Row).Value.ToString.Trim
                formula = colAddGrid.Item(1, Row).Value.ToString.Trim
                bufColName = "a" & (Row + 1).ToString
                scriptStr = scriptStr & bufColName & "(" & quote(originalColName) & ")" & " = " & formula & ";" & vbCrLf
                tmpColName = tmpColName & "," & bufColName
                gui = gui & "列" & (Row + 1).ToString & "=" & originalColName & "," & formula & vbCrLf
            Next

            scriptStr = scriptStr & resultName & " = cbind(table" & tmpColName & ");" & vbCrLf
            scriptStr = scriptStr & "dump_to_file(" & resultName & ", " & quote(vdtPath) & "); //" & vbCrLf

            gui = "## " & resultName & vbCrLf & "操作=3" & vbCrLf & gui
            outputTable.Add(resultName, vdtPath)
            scriptList.Add(scriptStr)

        Catch ex As Exception
            flag = False
            GoTo setFinish
        End Try
        flag = True
setFinish:
        Return flag
    End Function
    ''' <summary>
    ''' The grid reuses its editing control between cells, so the handlers are removed before being
    ''' added again, keeping each key event from firing more than once. The control is kept only for
    ''' the formula column, so list double-clicks insert at its caret.
    ''' </summary>
    Public Sub ColAddGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles ColAdd_DataGrid.EditingControlShowing
        Dim dataG As DataGridView = CType(sender, DataGridView)
        Dim textB As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
        RemoveHandler textB.KeyPress, AddressOf ColAddGrid_KeyPress
        RemoveHandler textB.KeyDown, AddressOf ColAddGrid_KeyDown
        RemoveHandler textB.PreviewKeyDown, AddressOf ColAddGrid_PreViewKeyDown
        AddHandler textB.KeyPress, AddressOf ColAddGrid_KeyPress
        AddHandler textB.KeyDown, AddressOf ColAddGrid_KeyDown
        AddHandler textB.PreviewKeyDown, AddressOf ColAddGrid_PreViewKeyDown
        If dataG.CurrentCell.ColumnIndex = 1 Then
            currentTextBox = e.Control
        Else
            currentTextBox = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The kept editing control belongs to the cell it was shown for, so it is let go when another
    ''' cell becomes current.
    ''' </summary>
    Public Sub ColAddGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColAdd_DataGrid.CurrentCellChanged
        currentTextBox = Nothing
    End Sub
    Public Sub ColAddGrid_PreViewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles ColAdd_DataGrid.PreviewKeyDown
        ' Enter triggers CallDoExe.
        If e.KeyValue = Keys.Enter Then
            Me.CallDoExe()
        End If
    End Sub
    ''' <summary>
    ''' Any character typed in the last row adds a new blank row beneath it.
    ''' </summary>
    Public Sub ColAddGrid_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ColAdd_DataGrid.KeyPress
        addRow()
    End Sub
    Public Sub ColAddGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ColAdd_DataGrid.KeyDown
        ' Delete removes the first selected row after confirmation, and never when only one row
        ' remains. Declining marks the key handled so the grid does not act on it.
        If e.KeyValue = Keys.Delete And colAddGrid.SelectedRows.Count > 0 And colAddGrid.Rows.Count > 1 Then
            If MsgBoxQueModal("削除しますか？", False) = MsgBoxResult.Yes Then
                colAddGrid.Rows.Remove(colAddGrid.SelectedRows.Item(0))

            Else
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts a reference to the double-clicked column into the formula cell of the selected row,
    ''' moving from the name cell to the formula cell first. The reference form depends on the
    ''' active data: table(...) for VAP and BD, input[,...] for R data, and a quoted name for
    ''' Oracle, PostgreSQL and HDB databases. Other databases get the bare name.
    ''' </summary>
    Public Sub ColAddListBox_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ColAdd_ListBox.MouseDoubleClick
        Dim selText As String = Nothing
        Dim cellText As String = Nothing
        Dim newStr As String = Nothing
        Dim leftStr As String = Nothing
        Dim rightStr As String = Nothing
        Dim idx As Integer
        If colAddGrid.SelectedCells Is Nothing Then
            Return
        End If
        If colAddGrid.SelectedCells(0).ColumnIndex = 0 Then
            colAddGrid.CurrentCell = colAddGrid.Item(1, colAddGrid.SelectedCells(0).RowIndex)
        End If
        If colAddGrid.SelectedCells(0).ColumnIndex <> 1 Then
            Return
        End If

        If colNameList.SelectedItem Is Nothing Then
            Return
        End If
        newStr = colNameList.SelectedItem.ToString
        If ActiveDataInfo.Type = DataType.IsVAP Or ActiveDataInfo.Type = DataType.IsBD Then
            newStr = "table(" & quote(newStr) & ")"
        ElseIf ActiveDataInfo.Type = DataType.IsRData Then
            newStr = "input[," & quote(newStr) & "]"
        Else
            Dim dbName As String = ""
            Dim pswd As String = ""
            Dim dbType As String = ""
            Dim uid As String = ""
            m_dbScript.getDBInfo(dbName, uid, pswd, dbType)
            If dbType.IndexOf("Oracle") >= 0 Or dbType.IndexOf("PostgreSQL") >= 0 Or dbType.IndexOf("HDB") >= 0 Then
                newStr = quote(newStr)
            End If
        End If

        ' Without an active editor the reference is appended to the cell's current value; with
        ' one, the text is split at the caret.
        If currentTextBox Is Nothing Then
            If colAddGrid.CurrentCell.Value IsNot Nothing Then
                leftStr = colAddGrid.CurrentCell.Value.ToString
            End If
        Else
            cellText = currentTextBox.Text
            If currentTextBox.SelectedText = "" Then
                selText = Nothing
            Else
                selText = currentTextBox.SelectedText
            End If
            idx = currentTextBox.SelectionStart
            leftStr = Microsoft.VisualBasic.Strings.Left(cellText, idx)
            rightStr = Microsoft.VisualBasic.Strings.Right(cellText, Len(cellText) - idx)
        End If

        ' Example: in a+b with b selected, the caret is at 2, so left is a+ and right is b. Mid
        ' drops the one selected character, giving a+X.
        If selText IsNot Nothing Then
            ' Only the selected span, which starts at the caret, is replaced.
            cellText = leftStr & newStr & Mid(rightStr, Len(selText) + 1)
        Else
            cellText = leftStr & newStr & rightStr
        End If
        colAddGrid.CurrentCell.Value = cellText

        colAddGrid.Focus()
        If currentTextBox IsNot Nothing Then
            ' selText is Nothing when nothing was selected, and VB treats Nothing as equal to an
            ' empty string. This branch therefore puts the caret after the inserted text;
            ' otherwise the inserted text is left selected.
            If selText = "" Then
                currentTextBox.SelectionStart = idx + Len(newStr)
                currentTextBox.SelectionLength = 0
            Else
                currentTextBox.SelectionStart = idx
                currentTextBox.SelectionLength = Len(newStr)
            End If
        End If
        ' A new trailing row is added if this was the last row, and EndEdit commits the value.
        addRow()
        colAddGrid.EndEdit()
    End Sub
End Class
