' Builds one date/time processing step: from the user's choices it emits a script that splits a
' date into parts, measures the span between two dates, shifts a date by an offset, or any mix of
' these, and then binds the results into a new named table. setInfo fills the controls from the
' active data's columns and checkParameter validates them. makeScriptFileRData, makeScriptFileBD
' or makeScriptFileVAP then produce the script text through makeScriptAndGUIForR (R) or
' makeScriptAndGUI (the read_file/dump_to_file script). Each generator also writes a "tag=value"
' settings text whose tags setParameter reads back to restore the controls. The start and end date
' formats live in dateFormat and periodDateFormat, which setInfo, setParameter, the two format
' buttons and the generators all share.
Imports System.Runtime.InteropServices
Imports System.Drawing.Bitmap
Imports vmsDataHandling.dataHandling
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.IO
Imports BDMCommon.TableCommon

Public Class clsDateTimeProc : Inherits clsBase

    Private clsName As String = "日時処理"
    Private RClsName As String = "DateTimeProc"
    Private clsNameIdx As Integer = 1

    ''' <summary>
    ''' The format placeholder for non-R data, also used for picker input in the non-R script; R
    ''' data uses the %Y-%m-%d pattern instead.
    ''' </summary>
    Private defaultDateFormat As String = "自動検出"
    Private defaultRDateFormat As String = "%Y-%m-%d"

    ''' <summary>
    ''' Current format of the start date (dateFormat) and of the second date in the period
    ''' calculation (periodDateFormat); setInfo resets them, setParameter and the format buttons
    ''' overwrite them, and the generators pass them quoted into the script.
    ''' </summary>
    Private dateFormat As String
    Private periodDateFormat As String

    ''' <summary>
    ''' Decomposition labels shown in SepItemCheckedListBox. For R data infoRItems is loaded and
    ''' sInfoRItems gives the R item code at the same index, so both arrays must keep the same
    ''' length and order; e.g. checking 年 and 曜日 (indices 0 and 10) yields items &lt;-
    ''' c("Year","WDay"). The non-R list has two holiday items with no R code.
    ''' </summary>
    Private infoItems() As String = {"年", "月", "日", "時", "分", "秒", "午前・午後", "年通算週", "月通算週", "年通算日", "休日フラグ", "休日名", "曜日", "月末", "次月初"}
    Private infoRItems() As String = {"年", "月", "日", "時", "分", "秒", "午前・午後", "年通算週", "月通算週", "年通算日", "曜日", "月末", "次月初"}
    Private sInfoRItems() As String = {"Year", "Month", "Day", "Hour", "Min", "Sec", "AMPM", "YWeek", "MWeek", "YDay", "WDay", "EndMonth", "BeginNextMonth"}
    ''' <summary>
    ''' R codes for the period and offset units, looked up by checked index in
    ''' PeriodCalcUnitCheckedListBox and OffsetUnitCheckedListBox, so those lists' item order must
    ''' match these arrays.
    ''' </summary>
    Private sPeriodRItems() As String = {"NumYears", "NumMonths", "NumWeeks", "NumDays", "NumHours", "NumMins", "NumSecs", "FNumYears", "FNumMonths", "FNumWeeks"}
    Private sOffsetRItems() As String = {"Years", "Months", "Weeks", "Days", "Hours", "Mins", "Secs"}

    ''' <summary>
    ''' Weekday label sets offered in SepItemDowComboBox, each made of seven day labels plus an
    ''' error value, comma-separated; this is why checkParameter demands at least 8 parts. The non-R
    ''' sets start on Monday with -1 as the error code, and the R sets start on Sunday, numbered 0
    ''' to 6.
    ''' </summary>
    Private dowFormats() As String = {"月,火,水,木,金,土,日,Error", "1,2,3,4,5,6,7,-1", "1月,2火,3水,4木,5金,6土,7日,Error", "Mon,Tue,Wed,Thu,Fri,Sat,Sun,Error"}
    Private RDowFormats() As String = {"日,月,火,水,木,金,土,Error", "0,1,2,3,4,5,6,-1", "0日,1月,2火,3水,4木,5金,6土,Error", "Sun,Mon,Tue,Wed,Thu,Fri,Sat,Error"}

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Non-R setup: after the base setup both date formats are seeded with the placeholder;
    ''' TabIndex 4 is set here and in the R overload alike.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, _
        ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord)

        MyBase.setInitialize(dbScript, callPrint, callAllData, callExe, callRevWord)
        dateFormat = defaultDateFormat
        periodDateFormat = defaultDateFormat
        TabIndex = 4

    End Sub

    ''' <summary>
    ''' This overload leaves dateFormat and periodDateFormat as they are; setInfo assigns them
    ''' according to the active data type.
    ''' </summary>
    Public Overrides Sub setInitialize(ByVal dbScript As clsDBScript, ByVal rutils As VRPCore.RUtils, _
        ByVal callPrint As CallPrintMsgToVMS, ByVal callAllData As CallGetAllDataNames, ByVal callExe As CallDoExe, ByVal callRevWord As CallRevWord, ByVal callRRevWord As CallRRevWord)

        MyBase.setInitialize(dbScript, rutils, callPrint, callAllData, callExe, callRevWord, callRRevWord)
        TabIndex = 4

    End Sub


    ''' <summary>
    ''' Resets every control to its default for the active data and fills the column pickers.
    ''' </summary>
    Public Overrides Sub setInfo()
        Dim id As Integer
        Dim numChar As Integer
        Dim numDate As Integer
        Dim autoName As String
        Dim inList() As String
        Dim dateList() As String

        ' Arrays are sized for all columns, filled compactly, then trimmed. Character and date
        ' columns both go to inList (start and end date candidates), while only date columns go to
        ' dateList (offset column candidates). If none qualify, ReDim Preserve to -1 leaves an
        ' empty array and the combos get SelectedIndex -1.
        ReDim inList(ActiveDataInfo.DataSheetInfo.nCol - 1)
        ReDim dateList(ActiveDataInfo.DataSheetInfo.nCol - 1)
        numChar = 0
        numDate = 0

        For id = 0 To ActiveDataInfo.DataSheetInfo.nCol - 1
            If ActiveDataInfo.DataSheetInfo.colTypes(id) = DataSheetCommon.EnumColType.IsCharType Then
                inList(numChar) = ActiveDataInfo.DataSheetInfo.colNames(id)
                numChar += 1
            ElseIf ActiveDataInfo.DataSheetInfo.colTypes(id) = DataSheetCommon.EnumColType.IsDateType Then
                inList(numChar) = ActiveDataInfo.DataSheetInfo.colNames(id)
                numChar += 1
                dateList(numDate) = ActiveDataInfo.DataSheetInfo.colNames(id)
                numDate += 1
            End If
        Next

        ReDim Preserve inList(numChar - 1)
        ReDim Preserve dateList(numDate - 1)

        autoName = clsName
        If isForR = True Then
            autoName = RClsName
        End If

        ' The result name is proposed from the R or non-R base name.
        resultNameText.Text = getAutoName(autoName, clsNameIdx, False)

        SepItemCheckBox.Checked = False

        TgtColRadioButton.Checked = True


        ' R data gets the R pattern, the R item list and Sunday-first weekday sets; other data
        ' gets the placeholder, the full list with holiday items and Monday-first sets. The item
        ' list must be loaded before its checks are cleared below, and for R its order is what
        ' sInfoRItems is indexed by later.
        If ActiveDataInfo.Type = DataType.IsRData Then
            dateFormat = defaultRDateFormat
            periodDateFormat = defaultRDateFormat
            SepItemCheckedListBox.Items.Clear()
            SepItemCheckedListBox.Items.AddRange(infoRItems)
            SepItemDowComboBox.Items.Clear()
            SepItemDowComboBox.Items.AddRange(RDowFormats)
        Else
            dateFormat = defaultDateFormat
            periodDateFormat = defaultDateFormat
            SepItemCheckedListBox.Items.Clear()
            SepItemCheckedListBox.Items.AddRange(infoItems)
            SepItemDowComboBox.Items.Clear()
            SepItemDowComboBox.Items.AddRange(dowFormats)
        End If

        ' The label shows the format that will be used for a column target.
        TgtColLabel.Text = "（日付形式＝" & Trim(dateFormat) & "）"
        TgtColCombobox.Items.Clear()
        TgtColCombobox.Items.AddRange(inList)
        TgtColCombobox.SelectedIndex = If(inList.Length = 0, -1, 0)

        OrgDataOutputCheckBox.Checked = False

        For id = 0 To SepItemCheckedListBox.Items.Count - 1
            SepItemCheckedListBox.SetItemChecked(id, False)
        Next
        ' Index 0 selects the first weekday set loaded above.
        SepItemDowComboBox.SelectedIndex = 0
        SepItemCheckBox.Checked = False

        PeriodTgtColRadioButton.Checked = True
        PeriodTgtColLabel.Text = "（日付形式＝" & Trim(periodDateFormat) & "）"
        PeriodTgtColComboBox.Items.Clear()
        PeriodTgtColComboBox.Items.AddRange(inList)
        PeriodTgtColComboBox.SelectedIndex = If(inList.Length = 0, -1, 0)
        ' Index 0 is the direction that passes the start date first in the period call.
        PeriodCalcDirComboBox.SelectedIndex = 0
        For id = 0 To PeriodCalcUnitCheckedListBox.Items.Count - 1
            PeriodCalcUnitCheckedListBox.SetItemChecked(id, False)
        Next
        PeriodCalcCheckBox.Checked = False

        OffsetColRadioButton.Checked = True
        OffsetColComboBox.Items.Clear()
        OffsetColComboBox.Items.AddRange(dateList)
        OffsetColComboBox.SelectedIndex = If(dateList.Length = 0, -1, 0)
        OffsetValueTextBox.Clear()
        For id = 0 To OffsetUnitCheckedListBox.Items.Count - 1
            OffsetUnitCheckedListBox.SetItemChecked(id, False)
        Next
        OffsetCheckBox.Checked = False

    End Sub

    ''' <summary>
    ''' Validates in order and stops at the first problem with a modal message and False; True only
    ''' when every check passes. checkResultName may return a replacement name, which is then
    ''' written back to the text box.
    ''' </summary>
    Public Overrides Function checkParameter() As Boolean
        Dim resultName As String = ""
        Dim changedName As String = Nothing
        Dim result As Boolean = False
        Dim fmt() As String

        Dim intVal As Integer

        resultName = resultNameText.Text.Trim()
        If checkResultName(resultName, changedName) = False Then
            Return result
        End If
        If changedName IsNot Nothing Then
            resultNameText.Text = changedName
        End If

        ' At least one of decomposition, period or offset must be on, so the final cbind always
        ' has a result to bind.
        If SepItemCheckBox.Checked = False And PeriodCalcCheckBox.Checked = False And OffsetCheckBox.Checked = False Then
            MsgBoxExclaModal("「分解出力」、「期間計算」、「オフセット計算」のいずれかの処理を選択してください。")
            Return result
        End If

        ' This test and the weekday test look at the controls' Enabled state rather than
        ' SepItemCheckBox, so they apply whenever those controls are enabled.
        If SepItemCheckedListBox.Enabled And SepItemCheckedListBox.CheckedItems.Count = 0 Then
            MsgBoxExclaModal("分解出力の出力項目が選択されていません。")
            Return result
        End If
        ' E.g. "Mon,Tue,Wed,Thu,Fri,Sat,Sun" splits into 7 parts and is rejected; the eighth part
        ' is the error value.
        If SepItemDowComboBox.Enabled Then
            fmt = Split(SepItemDowComboBox.Text, ",")
            If fmt.Length < 8 Then
                MsgBoxExclaModal("分解出力の曜日形式が正しくありません。" & vbCrLf & "8 個(曜日+エラー)分の要素が必要ですが、" & fmt.Length & " 個しかありません。")
                Return result
            End If
        End If

        If PeriodCalcCheckBox.Checked And PeriodCalcUnitCheckedListBox.CheckedItems.Count = 0 Then
            MsgBoxExclaModal("期間計算の出力項目が選択されていません。")
            Return result
        End If

        ' A literal offset is written into the script exactly as typed, so it must be a non-blank
        ' integer; with the column option selected the text box is not checked.
        If OffsetCheckBox.Checked = True Then
            If OffsetColRadioButton.Checked = False Then
                If Trim(OffsetValueTextBox.Text) = "" Then
                    MsgBoxExclaModal("オフセット計算の値が空欄です。")
                    Return result
                End If
                If Integer.TryParse(Trim(OffsetValueTextBox.Text), intVal) = False Then
                    MsgBoxExclaModal("オフセット計算の値が整数値ではありません。")
                    Return result
                End If
            End If

            If OffsetUnitCheckedListBox.CheckedItems.Count = 0 Then
                MsgBoxExclaModal("オフセット計算の出力項目が選択されていません。")
                Return result
            End If
        End If

        result = True

        Return result

    End Function

    ''' <summary>
    ''' Restores controls from settings text written by the generators, one "tag=value" line at a
    ''' time split by getBothSides. The patterns have no wildcards, so Like compares whole strings
    ''' and "出力項目" does not catch "期間出力項目" or "offset出力項目"; unrecognised tags are skipped.
    ''' </summary>
    Public Overrides Function setParameter(ByVal param As String) As Boolean
        Dim sp As Integer
        Dim param2() As String
        Dim stReader As System.IO.StringReader
        Dim cmdBuff As String
        Dim tag As String
        Dim value As String

        Dim result As Boolean = False

        Try
            stReader = New System.IO.StringReader(param)
            Do While True
                cmdBuff = stReader.ReadLine()
                ' For a String, comparing with Nothing is also true for "", so parsing stops at
                ' the end of the text or at the first empty line.
                If cmdBuff = Nothing Then
                    Exit Do
                End If
                tag = Nothing
                value = Nothing
                getBothSides(cmdBuff, tag, value, "=")
                If tag Like "結果" Then
                    resultNameText.Text = value
                ElseIf tag Like "元データ出力" Then
                    OrgDataOutputCheckBox.Checked = CBool(value)
                ElseIf tag Like "対象" Then
                    ' The target value holds four fields: mode (列名 means column, anything else
                    ' fixed date), column name, format and picker text. The format is taken
                    ' whatever the mode, so a saved fixed-date setting brings its fixed pattern
                    ' back into dateFormat.
                    param2 = Split(value, ifoJoinDelm)
                    If param2(0) = "列名" Then
                        TgtColRadioButton.Checked = True
                    Else
                        TgtDateRadioButton.Checked = True
                    End If
                    TgtColCombobox.SelectedItem = param2(1)
                    dateFormat = param2(2)
                    TgtColLabel.Text = "（日付形式＝" & Trim(dateFormat) & "）"
                    TgtDateTimePicker.Text = param2(3)
                ElseIf tag Like "分解出力" Then
                    SepItemCheckBox.Checked = CBool(value)
                ElseIf tag Like "出力項目" Then
                    ' Each item is checked only if its label is among the saved labels and
                    ' unchecked otherwise, so the saved list replaces the current selection.
                    param2 = Split(value, ifoJoinDelm)
                    For sp = 0 To SepItemCheckedListBox.Items.Count - 1
                        SepItemCheckedListBox.SetItemChecked(sp, False)
                        If param2.Contains(SepItemCheckedListBox.Items(sp).ToString) Then
                            SepItemCheckedListBox.SetItemChecked(sp, True)
                        End If
                    Next
                ElseIf tag Like "曜日形式" Then
                    SepItemDowComboBox.Text = value
                ElseIf tag Like "期間計算" Then
                    PeriodCalcCheckBox.Checked = CBool(value)
                ElseIf tag Like "終期対象" Then
                    param2 = Split(value, ifoJoinDelm)
                    If param2(0) = "列名" Then
                        PeriodTgtColRadioButton.Checked = True
                    Else
                        PeriodTgtDateRadioButton.Checked = True
                    End If
                    PeriodTgtColComboBox.SelectedItem = param2(1)
                    periodDateFormat = param2(2)
                    PeriodTgtColLabel.Text = "（日付形式＝" & Trim(periodDateFormat) & "）"
                    PeriodTgtDateTimePicker.Text = param2(3)
                ElseIf tag Like "計算方向" Then
                    ' The stored value is the combo index written by the generators, so the
                    ' combo's item order must not change.
                    PeriodCalcDirComboBox.SelectedIndex = CInt(value)
                ElseIf tag Like "期間出力項目" Then
                    param2 = Split(value, ifoJoinDelm)
                    For sp = 0 To PeriodCalcUnitCheckedListBox.Items.Count - 1
                        PeriodCalcUnitCheckedListBox.SetItemChecked(sp, False)
                        If param2.Contains(PeriodCalcUnitCheckedListBox.Items(sp).ToString) Then
                            PeriodCalcUnitCheckedListBox.SetItemChecked(sp, True)
                        End If
                    Next
                ElseIf tag Like "offset計算" Then
                    OffsetCheckBox.Checked = CBool(value)
                ElseIf tag Like "offset対象" Then
                    ' The offset target holds three fields: mode (列名 or value), column name and
                    ' the literal offset text.
                    param2 = Split(value, ifoJoinDelm)
                    If param2(0) = "列名" Then
                        OffsetColRadioButton.Checked = True
                    Else
                        OffsetValueRadioButton.Checked = True
                    End If
                    OffsetColComboBox.SelectedItem = param2(1)
                    OffsetValueTextBox.Text = param2(2)
                ElseIf tag Like "offset出力項目" Then
                    param2 = Split(value, ifoJoinDelm)
                    For sp = 0 To OffsetUnitCheckedListBox.Items.Count - 1
                        OffsetUnitCheckedListBox.SetItemChecked(sp, False)
                        If param2.Contains(OffsetUnitCheckedListBox.Items(sp).ToString) Then
                            OffsetUnitCheckedListBox.SetItemChecked(sp, True)
                        End If
                    Next
                ElseIf tag Like "並列実行数" Then
                    ' These tags set base-class state; of them only 並列実行数 is written by this file,
                    ' in makeScriptFileBD.
                    NParallel = CInt(value)
                ElseIf tag Like "バイナリ出力" Then
                    OutputVdtCheck.Checked = CBool(value)
                ElseIf tag Like "出力形式" Then
                    DBTypeCombo.SelectedIndex = CInt(value)
                End If
            Loop

        Catch ex As Exception
            ' Any failure, such as a value with too few fields or text CBool or CInt cannot
            ' convert, resets all controls through setInfo so no half-restored state remains, and
            ' returns False.
            setInfo()
            Return result
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Appends R code and settings text for R data; it expects a preceding line that binds input to
    ''' the source data. col and cformat for the start date are always bound, and the period and
    ''' offset calls reuse them. Each call is kept only when its check box is on, yet gui records
    ''' every section so setParameter can restore unused ones too.
    ''' </summary>
    Private Sub makeScriptAndGUIForR(ByVal strWork As String, _
            ByRef script As String, ByRef gui As String)
        Dim i As Integer
        Dim inCol As String
        Dim joinFunc As String

        Dim periodScript As String
        Dim offsetScript As String

        Dim cformat As String
        Dim baseScript As String
        Dim wformat() As String
        Dim wform As String

        Dim tjoinFunc As String
        Dim ttgtCol As String
        Dim tjoinFunc2 As String


        gui = gui & "元データ出力=" & Convert.ToInt32(OrgDataOutputCheckBox.Checked) & vbCrLf

        gui = gui & "対象="
        If TgtColRadioButton.Checked = True Then
            script = script & "col <- input[," & quote(TgtColCombobox.Text) & "]" & vbCrLf
            cformat = dateFormat
            gui = gui & "列名"
        Else
            script = script & "col <- " & quote(TgtDateTimePicker.Text) & vbCrLf
            ' Picker text is always paired with this fixed pattern, not with the chosen column
            ' format.
            cformat = "%Y年%m月%d日　%H:%M:%S"
            gui = gui & "日付"
        End If
        ttgtCol = quote(cformat)

        script = script & "cformat <- " & ttgtCol & vbCrLf

        gui = gui & "," & TgtColCombobox.Text & "," & cformat & "," & TgtDateTimePicker.Text & vbCrLf

        baseScript = ""
        gui = gui & "分解出力=" & Convert.ToInt32(SepItemCheckBox.Checked) & vbCrLf

        tjoinFunc = ""
        gui = gui & "出力項目="
        ' CheckedIndices(i) and CheckedItems(i) refer to the same item, keeping the R code and
        ' label in step; e.g. checked 月 and 日 give c("Month","Day") in the script and 出力項目=月,日 in
        ' gui.
        For i = 0 To SepItemCheckedListBox.CheckedItems.Count - 1
            If tjoinFunc = "" Then
                tjoinFunc = "c(""" & Me.sInfoRItems(SepItemCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & SepItemCheckedListBox.CheckedItems(i)
            Else
                tjoinFunc = tjoinFunc & ",""" & Me.sInfoRItems(SepItemCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & "," & SepItemCheckedListBox.CheckedItems(i)
            End If
        Next
        tjoinFunc = tjoinFunc & ")"

        baseScript = baseScript & "items <- " & tjoinFunc & vbCrLf
        gui = gui & vbCrLf

        wform = ""
        ' The weekday set becomes an R vector of its comma-separated parts, each passed through
        ' quote; a disabled combo yields NULL.
        If SepItemDowComboBox.Enabled Then
            wformat = Split(SepItemDowComboBox.Text, ",")
            wform = "c(" & quote(wformat(0))
            For i = 1 To wformat.Length - 1
                wform = wform & "," & quote(wformat(i))
            Next
            wform = wform & ")"
        End If
        If wform = "" Then
            wform = "NULL"
        End If

        baseScript = baseScript & "wformat <- " & wform & vbCrLf

        gui = gui & "曜日形式=" & SepItemDowComboBox.Text & vbCrLf

        ' The items line lives in baseScript, so it is dropped with it; items is reassigned before
        ' each later call, so every call sees its own list.
        If SepItemCheckBox.Checked = True Then
            baseScript = baseScript & "baseAns <- vrp.RDateProcInfo(col,cformat,items,wformat)" & vbCrLf
            script = script & baseScript
        Else
            baseScript = ""
        End If

        periodScript = ""
        gui = gui & "期間計算=" & Convert.ToInt32(PeriodCalcCheckBox.Checked) & vbCrLf
        gui = gui & "終期対象="
        If PeriodTgtColRadioButton.Checked = True Then
            periodScript = periodScript & "tcol <- input[," & quote(PeriodTgtColComboBox.Text) & "]" & vbCrLf
            cformat = periodDateFormat
            gui = gui & "列名"
        Else
            periodScript = periodScript & "tcol <- " & quote(PeriodTgtDateTimePicker.Text) & vbCrLf
            cformat = "%Y年%m月%d日　%H:%M:%S"
            gui = gui & "日付"
        End If

        ttgtCol = quote(cformat)
        periodScript = periodScript & "tcformat <- " & ttgtCol & vbCrLf
        gui = gui & "," & PeriodTgtColComboBox.Text & "," & cformat & "," & PeriodTgtDateTimePicker.Text & vbCrLf

        gui = gui & "計算方向=" & PeriodCalcDirComboBox.SelectedIndex & vbCrLf

        ' Direction 0 passes the start date and format first (col, tcol); any other index swaps
        ' both dates and both formats.
        If PeriodCalcDirComboBox.SelectedIndex = 0 Then
            inCol = "col,tcol,cformat,tcformat"
        Else
            inCol = "tcol,col,tcformat,cformat"
        End If

        joinFunc = ""
        gui = gui & "期間出力項目="
        For i = 0 To PeriodCalcUnitCheckedListBox.CheckedItems.Count - 1
            If joinFunc = "" Then
                joinFunc = "c(""" & Me.sPeriodRItems(PeriodCalcUnitCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & PeriodCalcUnitCheckedListBox.CheckedItems(i)
            Else
                joinFunc = joinFunc & ",""" & Me.sPeriodRItems(PeriodCalcUnitCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & "," & PeriodCalcUnitCheckedListBox.CheckedItems(i)
            End If
        Next
        joinFunc = joinFunc & ")"
        periodScript = periodScript & "items <- " & joinFunc & vbCrLf
        gui = gui & vbCrLf

        If PeriodCalcCheckBox.Checked = True Then
            periodScript = periodScript & "periodAns <- vrp.RDateProcPeriod(" & inCol & ",items)" & vbCrLf
            script = script & periodScript
        Else
            periodScript = ""
        End If


        offsetScript = ""
        gui = gui & "offset計算=" & Convert.ToInt32(OffsetCheckBox.Checked) & vbCrLf
        gui = gui & "offset対象="
        ' A column offset is read from input; a literal offset is inserted unquoted, relying on
        ' checkParameter's integer check.
        If OffsetColRadioButton.Checked = True Then
            offsetScript = offsetScript & "offset <- input[," & quote(OffsetColComboBox.Text) & "]" & vbCrLf
            gui = gui & "列名"
        Else
            offsetScript = offsetScript & "offset <- " & OffsetValueTextBox.Text & vbCrLf
            gui = gui & "値"
        End If
        gui = gui & "," & OffsetColComboBox.Text & "," & OffsetValueTextBox.Text & vbCrLf

        tjoinFunc2 = ""
        gui = gui & "offset出力項目="
        For i = 0 To OffsetUnitCheckedListBox.CheckedItems.Count - 1
            If tjoinFunc2 = "" Then
                tjoinFunc2 = "c(""" & Me.sOffsetRItems(OffsetUnitCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & OffsetUnitCheckedListBox.CheckedItems(i)
            Else
                tjoinFunc2 = tjoinFunc2 & ",""" & Me.sOffsetRItems(OffsetUnitCheckedListBox.CheckedIndices(i)) & """"
                gui = gui & "," & OffsetUnitCheckedListBox.CheckedItems(i)
            End If
        Next
        tjoinFunc2 = tjoinFunc2 & ")"

        offsetScript = offsetScript & "items <- " & tjoinFunc2 & vbCrLf
        gui = gui & vbCrLf

        If OffsetCheckBox.Checked = True Then
            ' The offset is applied to the start date col with cformat; cformat was reassigned in
            ' the period section, so this call receives the end-side format.
            offsetScript = offsetScript & "offsetAns <- vrp.RDateProcOffset(col,cformat,offset,items)" & vbCrLf
            script = script & offsetScript
        Else
            offsetScript = ""
        End If

        ' Results are bound in fixed order baseAns, periodAns, offsetAns, preceded by input when
        ' original data is kept; e.g. decomposition plus offset with original data gives name <-
        ' cbind(input,baseAns,offsetAns). A section is listed only if its script text is
        ' non-empty.
        If OrgDataOutputCheckBox.Checked = True Then
            script = script & strWork & " <- cbind(input,"
        Else
            script = script & strWork & " <- cbind("
        End If

        joinFunc = ""
        If baseScript <> "" Then
            joinFunc = "baseAns"
        End If
        If periodScript <> "" Then
            If joinFunc <> "" Then
                joinFunc = joinFunc & ","
            End If
            joinFunc = joinFunc & "periodAns"
        End If
        If offsetScript <> "" Then
            If joinFunc <> "" Then
                joinFunc = joinFunc & ","
            End If
            joinFunc = joinFunc & "offsetAns"
        End If

        script = script & joinFunc & ")" & vbCrLf

    End Sub


    ''' <summary>
    ''' Same flow as the R version for the read_file/dump_to_file script: columns are read as
    ''' table("name") from the loaded table, lists use braces and carry the labels themselves, and
    ''' each call is emitted only when its check box is on. Instead of shared variables, each call
    ''' receives its date expressions and formats inline.
    ''' </summary>
    Private Sub makeScriptAndGUI(ByVal strWork As String, _
            ByRef script As String, ByRef gui As String)
        Dim i As Integer
        Dim inCol As String
        Dim joinFunc As String
        Dim tgtCol As String

        Dim timeColOrDate As String
        Dim periodColOrDate As String
        Dim periodScript As String
        Dim offsetScript As String

        Dim cformat As String
        Dim baseScript As String
        Dim wformat() As String
        Dim wform As String

        Dim tinCol As String
        Dim ttgtCol As String
        Dim periodTgtCol As String


        gui = gui & "元データ出力=" & Convert.ToInt32(OrgDataOutputCheckBox.Checked) & vbCrLf

        gui = gui & "対象="
        If TgtColRadioButton.Checked = True Then
            timeColOrDate = "table(" & quote(TgtColCombobox.Text) & ")"
            cformat = dateFormat
            gui = gui & "列名"
        Else
            timeColOrDate = quote(TgtDateTimePicker.Text)
            ' A fixed date is paired with the placeholder format.
            cformat = defaultDateFormat
            gui = gui & "日付"
        End If
        ttgtCol = quote(cformat)
        gui = gui & "," & TgtColCombobox.Text & "," & cformat & "," & TgtDateTimePicker.Text & vbCrLf

        baseScript = ""
        gui = gui & "分解出力=" & Convert.ToInt32(SepItemCheckBox.Checked) & vbCrLf

        joinFunc = ""
        gui = gui & "出力項目="
        For i = 0 To SepItemCheckedListBox.CheckedItems.Count - 1
            If joinFunc = "" Then
                joinFunc = "{" & Chr(34) & SepItemCheckedListBox.CheckedItems(i) & Chr(34)
                gui = gui & SepItemCheckedListBox.CheckedItems(i)
            Else
                joinFunc = joinFunc & ",""" & SepItemCheckedListBox.CheckedItems(i) & """"
                gui = gui & "," & SepItemCheckedListBox.CheckedItems(i)
            End If
        Next
        joinFunc = joinFunc & "}"

        inCol = joinFunc
        gui = gui & vbCrLf

        wform = ""
        If SepItemDowComboBox.Enabled Then
            wformat = Split(SepItemDowComboBox.Text, ",")
            wform = "{" & quote(wformat(0))
            For i = 1 To wformat.Length - 1
                wform = wform & "," & quote(wformat(i))
            Next
            wform = wform & "}"
        End If
        gui = gui & "曜日形式=" & SepItemDowComboBox.Text & vbCrLf

        If SepItemCheckBox.Checked = True Then
            baseScript = "baseAns = date_proc_info(" & timeColOrDate & "," & ttgtCol & "," & inCol
            ' When the weekday combo is disabled, the argument is left out rather than passed
            ' empty.
            If wform <> "" Then
                baseScript = baseScript & "," & wform
            End If
            baseScript = baseScript & ");" & vbCrLf
            script = script & baseScript
        End If

        periodScript = ""
        gui = gui & "期間計算=" & Convert.ToInt32(PeriodCalcCheckBox.Checked) & vbCrLf
        gui = gui & "終期対象="
        If PeriodTgtColRadioButton.Checked = True Then
            periodColOrDate = "table(" & quote(PeriodTgtColComboBox.Text) & ")"
            cformat = periodDateFormat
            gui = gui & "列名"
        Else
            periodColOrDate = quote(PeriodTgtDateTimePicker.Text)
            cformat = defaultDateFormat
            gui = gui & "日付"
        End If

        periodTgtCol = quote(cformat)
        gui = gui & "," & PeriodTgtColComboBox.Text & "," & cformat & "," & PeriodTgtDateTimePicker.Text & vbCrLf

        gui = gui & "計算方向=" & PeriodCalcDirComboBox.SelectedIndex & vbCrLf

        ' Dates and formats swap together: at index 1 the call receives the end expression, then
        ' the start, and {end format, start format} in the same order.
        If PeriodCalcDirComboBox.SelectedIndex = 0 Then
            inCol = timeColOrDate & "," & periodColOrDate
            tgtCol = "{" & ttgtCol & "," & periodTgtCol & "}"
        Else
            inCol = periodColOrDate & "," & timeColOrDate
            tgtCol = "{" & periodTgtCol & "," & ttgtCol & "}"
        End If

        joinFunc = ""
        gui = gui & "期間出力項目="
        For i = 0 To PeriodCalcUnitCheckedListBox.CheckedItems.Count - 1
            If joinFunc = "" Then
                joinFunc = "{" & Chr(34) & PeriodCalcUnitCheckedListBox.CheckedItems(i) & Chr(34)
                gui = gui & PeriodCalcUnitCheckedListBox.CheckedItems(i)
            Else
                joinFunc = joinFunc & ",""" & PeriodCalcUnitCheckedListBox.CheckedItems(i) & """"
                gui = gui & "," & PeriodCalcUnitCheckedListBox.CheckedItems(i)
            End If
        Next
        joinFunc = joinFunc & "}"

        gui = gui & vbCrLf

        If PeriodCalcCheckBox.Checked = True Then
            periodScript = "periodAns = date_proc_period(" & inCol & "," & tgtCol & "," & _
                joinFunc & ");" & vbCrLf
            script = script & periodScript
        End If

        offsetScript = ""
        gui = gui & "offset計算=" & Convert.ToInt32(OffsetCheckBox.Checked) & vbCrLf
        gui = gui & "offset対象="
        If OffsetColRadioButton.Checked = True Then
            tinCol = "table(" & quote(OffsetColComboBox.Text) & ")"
            gui = gui & "列名"
        Else
            tinCol = OffsetValueTextBox.Text
            gui = gui & "値"
        End If
        gui = gui & "," & OffsetColComboBox.Text & "," & OffsetValueTextBox.Text & vbCrLf

        joinFunc = ""
        gui = gui & "offset出力項目="
        For i = 0 To OffsetUnitCheckedListBox.CheckedItems.Count - 1
            If joinFunc = "" Then
                joinFunc = "{" & Chr(34) & OffsetUnitCheckedListBox.CheckedItems(i) & Chr(34)
                gui = gui & OffsetUnitCheckedListBox.CheckedItems(i)
            Else
                joinFunc = joinFunc & ",""" & OffsetUnitCheckedListBox.CheckedItems(i) & """"
                gui = gui & "," & OffsetUnitCheckedListBox.CheckedItems(i)
            End If
        Next
        joinFunc = joinFunc & "}"

        gui = gui & vbCrLf

        If OffsetCheckBox.Checked = True Then
            ' The offset is applied to the start expression with its own format; tinCol is either
            ' a column reference or the literal typed value.
            offsetScript = "offsetAns = date_proc_offset(" & timeColOrDate & "," & ttgtCol & "," & tinCol & "," & joinFunc & ");" & vbCrLf
            script = script & offsetScript
        End If

        ' Same binding order as the R version, with statements ending in semicolons.
        If OrgDataOutputCheckBox.Checked = True Then
            script = script & strWork & " = cbind(table,"
        Else
            script = script & strWork & " = cbind("
        End If

        joinFunc = ""
        If baseScript <> "" Then
            joinFunc = "baseAns"
        End If
        If periodScript <> "" Then
            If joinFunc <> "" Then
                joinFunc = joinFunc & ","
            End If
            joinFunc = joinFunc & "periodAns"
        End If
        If offsetScript <> "" Then
            If joinFunc <> "" Then
                joinFunc = joinFunc & ","
            End If
            joinFunc = joinFunc & "offsetAns"
        End If

        script = script & joinFunc & ");" & vbCrLf

    End Sub

    ''' <summary>
    ''' Produces the R script: binds input to the data's R name and builds the result. It then
    ''' stores the result in the list named rObjName with &lt;&lt;- (assignment outside the local
    ''' scope), creating the list when it is empty and otherwise appending under the result name.
    ''' The output table maps the name to "RData", and any exception gives False.
    ''' </summary>
    Public Overrides Function makeScriptFileRData(ByVal rObjName As String, _
        ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, _
        ByRef gui As String, ByRef msg As String) As Boolean

        Dim strWork As String
        Dim script As String

        makeScriptFileRData = False
        Try

            script = ""
            gui = ""

            strWork = resultNameText.Text.Trim()
            gui = gui & "結果=" & strWork & vbCrLf

            script = "input <- " & ActiveDataInfo.RName & vbCrLf

            makeScriptAndGUIForR(strWork, script, gui)

            script = script & _
                "if(length(" & rObjName & ")==0){" & rObjName & " <<- list(" & strWork & "=" & strWork & ")}else{" & _
                        rObjName & " <<- c(" & rObjName & "," & strWork & "=list(" & strWork & "))} #" & vbCrLf

            ' The "## name" and 操作=5 header lines are put before the settings body once it is
            ' complete.
            gui = "## " & strWork & vbCrLf & "操作=5" & vbCrLf & gui

            Call outputTable.Add(strWork, "RData")
            Call scriptList.Add(script)

        Catch ex As Exception
            Return False
        End Try

        makeScriptFileRData = True

    End Function

    ''' <summary>
    ''' Reads the source into table and, when NParallel is 2 or more, adds a file path list and the
    ''' parallel count. getProCondScriptBD runs before the generated step, which assigns to a
    ''' variable named result, and getEndCondScriptBD runs after it. The answer is dumped to a new
    ''' temp .vdt path, which is registered under the result name.
    ''' </summary>
    Public Overrides Function makeScriptFileBD(ByRef outputTable As Collections.Specialized.OrderedDictionary, ByRef scriptList As ArrayList, ByRef gui As String, ByRef msg As String) As Boolean

        Dim ansName As String

        Dim script As String
        Dim vdtPath As String
        Dim tmpPath As String

        makeScriptFileBD = False
        tmpPath = ""
        Try

            script = ""
            gui = ""

            script = "table = read_file(" & quote(ActiveDataInfo.DataPath) & ");" & vbCrLf
            If NParallel >= 2 Then
                script = script & "filePathList = as.list( table );" & vbCrLf
                script = script & "nparallel = " & NParallel & ";" & vbCrLf
            End If

            ansName = resultNameText.Text.Trim()
            gui = gui & "結果=" & ansName & vbCrLf

            vdtPath = m_vmsObj.getOneTempFile() & ".vdt"

            getProCondScriptBD(script)
            makeScriptAndGUI("result", script, gui)

            ' tmpPath holds an output-folder assignment for BigDataProperty.OutputFolder plus the
            ' result name, handed to getEndCondScriptBD.
            tmpPath = "outputFolder1 = " & quote(BigDataProperty.OutputFolder & "\" & ansName) & "; //" & vbCrLf

            getEndCondScriptBD(ansName, tmpPath, script)
            script = script & "dump_to_file(" & ansName & ", " & quote(vdtPath) & "); //" & vbCrLf

            gui = gui & "並列実行数=" & NParallel.ToString() & vbCrLf
            gui = "## " & ansName & vbCrLf & "操作=5" & vbCrLf & gui

            Call outputTable.Add(ansName, vdtPath)
            Call scriptList.Add(script)

        Catch ex As Exception
            Return False
        End Try

        makeScriptFileBD = True

    End Function

    ''' <summary>
    ''' Like makeScriptFileBD but without parallel setup or the surrounding condition calls: the
    ''' step assigns straight to the result name, which is then dumped to a new temp .vdt path.
    ''' </summary>
    Public Overrides Function makeScriptFileVAP(ByRef outputTable As System.Collections.Specialized.OrderedDictionary, ByRef scriptList As System.Collections.ArrayList, ByRef gui As String, ByRef msg As String) As Boolean

        Dim ansName As String
        Dim vdtPath As String
        Dim script As String

        makeScriptFileVAP = False
        Try

            script = ""
            gui = ""

            ansName = resultNameText.Text.Trim()
            gui = gui & "結果=" & ansName & vbCrLf

            vdtPath = m_vmsObj.getOneTempFile() & ".vdt"
            script = script & "table = read_file(" & quote(ActiveDataInfo.DataPath) & ");" & vbCrLf
            makeScriptAndGUI(ansName, script, gui)
            script = script & "dump_to_file(" & ansName & ", " & quote(vdtPath) & "); //" & vbCrLf

            gui = "## " & ansName & vbCrLf & "操作=5" & vbCrLf & gui

            Call outputTable.Add(ansName, vdtPath)
            Call scriptList.Add(script)

        Catch ex As Exception
            Return False
        End Try

        makeScriptFileVAP = True

    End Function

    ''' <summary>
    ''' Opens the format dialog prefilled with the start format; a blank formatStr leaves the format
    ''' unchanged. Dispose is called because a form shown with ShowDialog is not disposed when it
    ''' closes.
    ''' </summary>
    Public Sub TgtColFmtButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date_TgtColFmtButton.Click
        Dim frmFmt As New frmTimeFormat()

        frmFmt.TimeFormatComboBox.Text = dateFormat
        frmFmt.ShowDialog()
        If Trim(frmFmt.formatStr) <> "" Then
            dateFormat = frmFmt.formatStr
            TgtColLabel.Text = "（日付形式＝" & Trim(dateFormat) & "）"
        End If
        frmFmt.Dispose()

    End Sub

    ''' <summary>
    ''' Same as the start-format button, but for periodDateFormat and its label.
    ''' </summary>
    Public Sub PeriodTgtColFmtButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date_PeriodTgtColFmtButton.Click
        Dim frmFmt As New frmTimeFormat()

        frmFmt.TimeFormatComboBox.Text = periodDateFormat
        frmFmt.ShowDialog()
        If Trim(frmFmt.formatStr) <> "" Then
            periodDateFormat = frmFmt.formatStr
            PeriodTgtColLabel.Text = "（日付形式＝" & Trim(periodDateFormat) & "）"
        End If
        frmFmt.Dispose()

    End Sub

#Region "Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Designer-declared controls that the methods above read and set; only the two format buttons
    ''' are WithEvents, wired to the Click handlers.
    ''' </summary>
    Public TgtColRadioButton As System.Windows.Forms.RadioButton
    Public TgtColCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents Date_TgtColFmtButton As System.Windows.Forms.Button
    Public TgtColLabel As System.Windows.Forms.Label
    Public TgtDateRadioButton As System.Windows.Forms.RadioButton
    Public TgtDateTimePicker As System.Windows.Forms.DateTimePicker
    Public OrgDataOutputCheckBox As System.Windows.Forms.CheckBox
    Public SepItemCheckBox As System.Windows.Forms.CheckBox
    Public SepItemCheckedListBox As System.Windows.Forms.CheckedListBox
    Public SepItemDowComboBox As System.Windows.Forms.ComboBox
    Public PeriodCalcCheckBox As System.Windows.Forms.CheckBox
    Public PeriodTgtColRadioButton As System.Windows.Forms.RadioButton
    Public PeriodTgtColComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Date_PeriodTgtColFmtButton As System.Windows.Forms.Button
    Public PeriodTgtColLabel As System.Windows.Forms.Label
    Public PeriodTgtDateRadioButton As System.Windows.Forms.RadioButton
    Public PeriodTgtDateTimePicker As System.Windows.Forms.DateTimePicker
    Public PeriodCalcDirComboBox As System.Windows.Forms.ComboBox
    Public PeriodCalcUnitCheckedListBox As System.Windows.Forms.CheckedListBox
    Public OffsetCheckBox As System.Windows.Forms.CheckBox
    Public OffsetColRadioButton As System.Windows.Forms.RadioButton
    Public OffsetColComboBox As System.Windows.Forms.ComboBox
    Public OffsetValueRadioButton As System.Windows.Forms.RadioButton
    Public OffsetValueTextBox As System.Windows.Forms.TextBox
    Public OffsetUnitCheckedListBox As System.Windows.Forms.CheckedListBox
    Public resultNameText As System.Windows.Forms.TextBox

#End Region

End Class
