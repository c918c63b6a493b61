'''=========================================================================
'''<summary>Builds R script snippets.</summary>
'''=========================================================================
Module ModRScript

    ''' <summary>
    ''' item must hold at least one element, and item(0) is always used even when empty. Later empty
    ''' items are skipped. Values are trimmed and placed in double-quoted R strings.
    ''' </summary>
    Public Function getRegularExpScript(ByVal operand As String, ByVal column As String, ByVal item() As String) _
                                                                                    As String

        getRegularExpScript = ""
        Dim i As Integer
        ' An operand matching no case returns an empty string.
        Select Case operand
            Case "次のいずれか"
                getRegularExpScript _
                    = "input[," & quote(column) & "]=="
                getRegularExpScript _
                    = getRegularExpScript & quote(item(0).Trim)

                For i = 1 To item.Length - 1
                    If (item(i) <> "") Then
                        getRegularExpScript _
                            = getRegularExpScript _
                            & " | input[,"
                        getRegularExpScript _
                            = getRegularExpScript _
                            & quote(column)
                        getRegularExpScript _
                            = getRegularExpScript _
                            & "]=="
                        getRegularExpScript _
                            = getRegularExpScript _
                            & quote(item(i).Trim)

                    End If
                Next
                ' Parentheses are added only for more than one item, so the | chain stays grouped
                ' when combined: {"a","b"} on column c gives (input[,"c"]=="a" |
                ' input[,"c"]=="b").
                If (item.Length > 1) Then getRegularExpScript = parentheses(getRegularExpScript)

            Case "次のいずれか以外"
                getRegularExpScript _
                    = "input[," & quote(column) & "]=="
                getRegularExpScript _
                    = getRegularExpScript & quote(item(0).Trim)
                For i = 1 To item.Length - 1
                    If (item(i) <> "") Then
                        getRegularExpScript _
                            = getRegularExpScript _
                            & " | input[,"
                        getRegularExpScript _
                            = getRegularExpScript _
                            & quote(column)
                        getRegularExpScript _
                            = getRegularExpScript _
                            & "]=="
                        getRegularExpScript _
                            = getRegularExpScript _
                            & quote(item(i).Trim)
                    End If
                Next
                ' The whole chain is always wrapped and negated, so a row passes only when it
                ' equals none of the items: !(input[,"c"]=="a").
                getRegularExpScript = "!" & parentheses(getRegularExpScript)

            ' item(0) goes to grep as a pattern in both cases, so regex metacharacters keep their
            ' meaning. is.element turns grep's matched row numbers into one logical per entry of
            ' rIndex, which must hold the row numbers of input.
            Case "次の文字を含む", "正規表現"

                getRegularExpScript = "is.element(rIndex,grep(" _
                        & quote(item(0)) _
                        & ",input[," _
                        & quote(column) _
                        & "]))"

            Case "次の文字を含まない"
                getRegularExpScript _
                    = "!is.element(rIndex,grep(" _
                    & quote(item(0)) _
                    & ",input[," _
                    & quote(column) _
                    & "]))"


            ' ^ and $ are added to the text unescaped, so the rest of item(0) still acts as a
            ' pattern.
            Case "次の文字で始まる"
                getRegularExpScript _
                    = "is.element(rIndex,grep(" _
                    & quote("^" & item(0)) _
                    & ",input[," _
                    & quote(column) _
                    & "]))"

            Case "次の文字で終わる"
                getRegularExpScript _
                    = "is.element(rIndex,grep(" _
                    & quote(item(0) & "$") _
                    & ",input[," _
                    & quote(column) _
                    & "]))"


            ' Missing values count as empty. NA=="" alone yields NA, but the | with is.na makes
            ' those rows TRUE.
            Case "空である"
                getRegularExpScript _
                    = "input[," & quote(column) & "]==" & quote("") _
                    & "| is.na(" _
                    & "input[," & quote(column) & "]" _
                    & ")"
            Case "空でない"
                getRegularExpScript _
                    = "!(" _
                    & "input[," & quote(column) & "]==" & quote("") _
                    & " | is.na(" _
                    & "input[," & quote(column) & "]" _
                    & "))"
        End Select

    End Function

    Public Function getMathScript(ByVal operand As String, ByVal column As String, ByVal value As String) As String

        getMathScript = ""

        ' A column name containing the marker compares the row numbers in rIndex instead of a
        ' column. operand and value are inserted as written, so value must already be valid R:
        ' (">=", "age", "20") gives input[,"age"]>=20.
        If (column.IndexOf("--行番号--") >= 0) Then
            getMathScript = "rIndex " & operand & value
        Else
            getMathScript _
                = "input[," & quote(column) & "]" _
                & operand _
                & value
        End If

    End Function

    Public Function getRunScript(ByVal rObjName As String, ByVal scriptList As ArrayList) As String

        ' Every element must be a String, or ToArray throws InvalidCastException. An empty list
        ' gives an empty script.
        getRunScript _
            = String.Join(vbCrLf, DirectCast(scriptList.ToArray(GetType(String)), String()))

    End Function

    Public Function getMakeRDataFileScript(ByVal rName As String, ByVal rdataPath As String) As String

        ' The object is saved under the name output whatever rName is, so loading the file always
        ' creates a variable called output.
        getMakeRDataFileScript _
            = "output = " & rName & vbCrLf
        getMakeRDataFileScript _
            = getMakeRDataFileScript _
            & "save" _
            & parentheses("output, file=" & quote(rdataPath)) & vbCrLf

    End Function

    Public Function getIsDataFrameScript(ByVal rName As String) As String

        getIsDataFrameScript _
            = "is.data.frame" & parentheses(rName)
    End Function

    Public Function getRemoveVarNameScript(ByVal VarName As String) As String

        ' <<- assigns in an enclosing environment, so the removal reaches past a local({}) block
        ' made by localProcessing.
        getRemoveVarNameScript _
            = VarName & "<<-NULL"

    End Function


    Public Function getRemoveObjScript(ByVal rName As String) As String

        getRemoveObjScript _
            = "remove" & parentheses(rName)

    End Function

    Public Sub localProcessing(ByRef script As String)
        ' Assignments made with <- inside local({}) disappear when the block ends. The caller's
        ' string is replaced with the wrapped script.
        script = "local({" & vbCrLf & script & vbCrLf & "})"

    End Sub

End Module
