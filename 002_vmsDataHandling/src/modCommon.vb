Imports System.Text
Imports System.Text.RegularExpressions

'''=========================================================================
'''<summary>Column contents read from a temporary data file.</summary>
'''=========================================================================
Public Class TempInfoColumn

    '''-------------------------------------------------------------------------
    ''' <summary>Path of the data file.</summary>
    '''-------------------------------------------------------------------------
    Public DataPath As String = ""
    ''' <summary>Column name.</summary>
    Public ColName As String = ""
    ''' <summary>Contents of the column.</summary>
    Public Contents As New ArrayList
    ''' <summary>Display index, -1 when not displayed.</summary>
    Public Display As Integer = -1
End Class


'''=========================================================================
'''<summary>Common functions of the data handling module.</summary>
'''=========================================================================
Module modCommon
    ''' <summary>
    ''' Untyped and late-bound. IsDB reads sheet information through this object, so it must be set
    ''' before IsDB runs.
    ''' </summary>
    Public m_vmsObj
    Public BigDataProperty As frmBigDataProperty
    Public commonModalMsgBox As frmModalMsgBox
    Public ActiveDataInfo As DataInfo
    Public AllDataNames() As String
    Public NParallel As Integer = 1

    '''-------------------------------------------------------------------------
    ''' <summary>Returns the part of a full name before the first period.</summary>
    ''' <param name="name">full name</param>
    ''' <returns>DB name, or an empty string</returns>
    '''-------------------------------------------------------------------------
    Public Function getDBName(ByVal name As String) As String
        ' Only the first period splits, so "db.res.v2" gives "db". A name without a period has no
        ' DB part, and the result is empty.
        Dim ptr As Integer
        ptr = name.IndexOf(".")
        If ptr < 0 Then
            getDBName = ""
        Else
            getDBName = name.Substring(0, ptr)
        End If
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Returns the part of a full name after the first period.</summary>
    ''' <param name="name">full name</param>
    ''' <returns>result name</returns>
    '''-------------------------------------------------------------------------
    Public Function getResultName(ByVal name As String) As String
        ' Splits at the first period, so "db.res.v2" gives "res.v2". A name without a period is
        ' returned whole.
        Dim ptr As Integer
        ptr = name.IndexOf(".")
        If ptr < 0 Then
            getResultName = name
        Else
            getResultName = name.Substring(ptr + 1, name.Length - (ptr + 1))
        End If
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Checks whether a data sheet has the columns parameter and value.</summary>
    ''' <param name="vmsObj">object that prints the messages</param>
    ''' <param name="vdtPath">path of the data sheet</param>
    ''' <param name="silent">True to print no message</param>
    ''' <returns>True when the sheet is a DB</returns>
    '''-------------------------------------------------------------------------
    Public Function IsDB(ByVal vmsObj As Object, ByVal vdtPath As String, Optional ByVal silent As Boolean = False) As Boolean
        ' Any exception is swallowed by the empty Catch and leaves the result False. Both column
        ' names must match exactly and in this order.
        Dim nRow As Integer
        Dim nCol As Integer
        Dim colNames() As String
        Dim colTypes() As Short
        IsDB = False
        Try
            ReDim colNames(0)
            ReDim colTypes(0)
            ' Sheet information is read through the module-level m_vmsObj. vmsObj is used only to
            ' print the message.
            If (Not m_vmsObj.getDataSheetInfoByFileName(vdtPath, nRow, nCol, colNames, colTypes)) Then
                If (silent = False) Then vmsObj.printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                Exit Function
            End If
            ' And evaluates both comparisons, so colNames(1) is read even when the first fails. A
            ' sheet with one column throws here and ends as False.
            If (StrComp(colNames(0), "parameter") = 0 And StrComp(colNames(1), "value") = 0) Then
                IsDB = True
            Else
                IsDB = False
            End If
        Catch ex As Exception
        End Try

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Converts a string to a whole number.</summary>
    ''' <param name="a">string to convert</param>
    ''' <param name="ans">result</param>
    ''' <returns>true: converted, false: not a whole number</returns>
    '''-------------------------------------------------------------------------
    Public Function asInteger(ByVal a As String, ByRef ans As Integer) As Boolean

        ' CLng rounds a fractional string ("3.5" gives 4), so the period check below is what
        ' rejects it. In that case ans already holds the rounded value when False comes back. A
        ' value outside the Integer range converts to Long but throws on assignment to ans, which
        ' also gives False.
        Try
            ans = CLng(a)
            Dim arr() As String
            arr = Split(a, ".")
            If UBound(arr) >= 1 Then
                asInteger = False
                Exit Function
            End If

        Catch ex As Exception
            asInteger = False
            Exit Function
        End Try
        asInteger = True
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Converts a string to a floating point number.</summary>
    ''' <param name="a">string to convert</param>
    ''' <param name="ans">result</param>
    ''' <returns>true: converted, false: not a number</returns>
    '''-------------------------------------------------------------------------
    Public Function asDouble(ByVal a As String, ByRef ans As Double) As Boolean

        Try
            ' Any string CDbl rejects, including an empty one, gives False and leaves ans
            ' unchanged.
            ans = CDbl(a)
        Catch ex As Exception
            asDouble = False
            Exit Function
        End Try
        asDouble = True
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Searches a name in a list.</summary>
    ''' <param name="nameList">list</param>
    ''' <param name="name">name to search</param>
    ''' <returns>index of the name, -1 when not found</returns>
    '''-------------------------------------------------------------------------
    Public Function searchIndex(ByRef nameList() As String, ByVal name As String) As Long
        Dim i As Long

        ' The first match wins. An empty array returns -1 without looping.
        For i = LBound(nameList) To UBound(nameList)
            If (nameList(i) = name) Then
                searchIndex = i
                Exit Function
            End If
        Next i
        searchIndex = -1

    End Function

    Public Function quote(ByVal s As String) As String
        quote = """" & s & """"
    End Function
    Public Function squote(ByVal s As String) As String
        squote = "'" & s & "'"
    End Function

    Public Function parentheses(ByVal s As String) As String
        parentheses = "(" & s & ")"
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Writes an array to a text file, one element per line.</summary>
    ''' <param name="array">array to write</param>
    ''' <param name="colName">column name written first</param>
    ''' <param name="textPath">path of the text file</param>
    ''' <param name="ignore0">True to skip element 0</param>
    '''-------------------------------------------------------------------------
    Public Sub writeArrayToText(ByVal array() As String, ByVal colName As String, _
                                 ByVal textPath As String, ByVal ignore0 As Boolean)

        Dim i As Integer
        ' The file is always overwritten and written as Shift-JIS. With ignore0 set, element 0 is
        ' never written.
        Dim st As System.IO.StreamWriter = New System.IO.StreamWriter(textPath, False, System.Text.Encoding.GetEncoding("shift_jis"))
        If (colName Is Nothing = False And colName <> "") Then
            st.WriteLine(colName)
        End If
        If (ignore0 = True) Then
            For i = 1 To array.Length - 1
                st.WriteLine(array(i))
            Next
        Else
            For i = 0 To array.Length - 1
                st.WriteLine(array(i))
            Next
        End If
        st.Close()
    End Sub

    '''-------------------------------------------------------------------------
    ''' <summary>Shows a modal information message.</summary>
    ''' <param name="text">message</param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------
    Public Function MsgBoxInfoModal(ByVal text As String) As MsgBoxResult
        ' commonModalMsgBox must be assigned before any of these three helpers runs, or the call
        ' throws.
        Return commonModalMsgBox.ShowMsgDialog(text, MsgBoxStyle.Information, False)
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Shows a modal warning message.</summary>
    ''' <param name="text">message</param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------
    Public Function MsgBoxExclaModal(ByVal text As String) As MsgBoxResult
        Return commonModalMsgBox.ShowMsgDialog(text, MsgBoxStyle.Exclamation, False)
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Shows a modal question.</summary>
    ''' <param name="text">message</param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------
    Public Function MsgBoxQueModal(ByVal text As String, Optional ByVal check As Boolean = False) As MsgBoxResult
        Return commonModalMsgBox.ShowMsgDialog(text, MsgBoxStyle.Question, check)
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Copies a text file line by line.</summary>
    ''' <param name="sourceFile">source file</param>
    ''' <param name="destFile">destination file</param>
    ''' <param name="append">True to append</param>
    ''' <returns>True: success, False: failure</returns>
    '''-------------------------------------------------------------------------
    Public Function fileCopy(ByVal sourceFile As String, ByRef destFile As String, _
            ByVal append As Boolean) As Boolean
        fileCopy = False
        Dim s As System.IO.StreamReader = Nothing, d As System.IO.StreamWriter = Nothing
        Dim str As String
        Try
            ' Both files are read and written as Shift-JIS. A source in another encoding is read
            ' with wrong characters.
            s = New System.IO.StreamReader(sourceFile, System.Text.Encoding.GetEncoding("shift_jis"))
            d = New System.IO.StreamWriter(destFile, append, System.Text.Encoding.GetEncoding("shift_jis"))


            ' ReadLine accepts CR, LF or CRLF, and WriteLine writes the writer's own newline. Line
            ' breaks are therefore normalised, and the copy always ends with a line break even
            ' when the source did not.
            While s.Peek() >= 0
                str = s.ReadLine()
                d.WriteLine(str)
            End While
            s.Close()
            d.Close()
        Catch ex As Exception
            ' Any failure gives False. By then destFile may already have been created or, without
            ' append, emptied.
            If s IsNot Nothing Then s.Close()
            If d IsNot Nothing Then d.Close()
            Exit Function
        End Try
        fileCopy = True
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Writes two text files one after the other into one file.</summary>
    ''' <param name="outputFile">destination file</param>
    ''' <param name="inputFile1">first file</param>
    ''' <param name="inputFile2">second file</param>
    ''' <returns>True: success, False: failure</returns>
    '''-------------------------------------------------------------------------
    Public Function mergedFile(ByRef outputFile As String, ByVal inputFile1 As String, _
                        ByVal inputFile2 As String)
        Dim s1 As String, s2 As String

        mergedFile = False
        Try

            ' The first write overwrites outputFile and the second appends; swapping the flags
            ' would lose inputFile1. Nothing is inserted between the two texts, so if inputFile1
            ' lacks a final line break, its last line joins the first line of inputFile2.
            s1 = My.Computer.FileSystem.ReadAllText(inputFile1, System.Text.Encoding.GetEncoding("shift_jis"))
            My.Computer.FileSystem.WriteAllText(outputFile, s1, False, System.Text.Encoding.GetEncoding("shift_jis"))


            s2 = My.Computer.FileSystem.ReadAllText(inputFile2, System.Text.Encoding.GetEncoding("shift_jis"))
            My.Computer.FileSystem.WriteAllText(outputFile, s2, True, System.Text.Encoding.GetEncoding("shift_jis"))
        Catch ex As Exception
            ' A failure while reading inputFile2 leaves outputFile holding only inputFile1.
            Exit Function
        End Try

        mergedFile = True
    End Function


    '''-------------------------------------------------------------------------
    ''' <summary>Splits a string at the first delimiter.</summary>
    ''' <param name="source">string to split</param>
    ''' <param name="leftSide">part before the delimiter</param>
    ''' <param name="rightSide">part after the delimiter</param>
    ''' <returns>True when the string holds the delimiter</returns>
    '''-------------------------------------------------------------------------
    Public Function getBothSides(ByVal source As String, ByRef leftSide As String, ByRef rightSide As String, _
                                                        Optional ByVal delm As String = "=") As Boolean
        Dim arr() As String

        ' Both sides are Nothing whenever False is returned.
        getBothSides = False
        leftSide = Nothing
        rightSide = Nothing

        Try
            ' "a=b" gives "a" and "b". Without the delimiter, Split yields one part and the result
            ' is False.
            arr = Split(source, delm)
            If arr.Count() = 2 Then
                leftSide = arr(0)
                rightSide = arr(1)
            ElseIf arr.Count() > 2 Then
                leftSide = arr(0)
                arr(0) = Nothing

                rightSide = String.Join(delm, arr)
                rightSide = Right(rightSide, Len(rightSide) - 1)
            Else
                Exit Function
            End If
        Catch ex As Exception
            Exit Function
        End Try
        getBothSides = True

    End Function


    '''-------------------------------------------------------------------------
    ''' <summary>Returns the index of a key in an ordered dictionary.</summary>
    ''' <param name="key">key to search</param>
    ''' <param name="orderedDict">dictionary</param>
    ''' <returns>index, -1 when not found</returns>
    '''-------------------------------------------------------------------------
    Public Function getIndexKeyOrderedDictionary(ByVal key As String, ByVal orderedDict As System.Collections.Specialized.OrderedDictionary) As Integer
        Dim i As Integer
        getIndexKeyOrderedDictionary = -1
        For i = 0 To orderedDict.Count - 1

            ' An array key matches when any of its elements equals key.
            If (TypeOf (orderedDict.Keys(i)) Is System.Array) Then
                If (Array.IndexOf(orderedDict.Keys(i), key) >= 0) Then
                    getIndexKeyOrderedDictionary = i
                    Exit For
                Else
                    Continue For
                End If
            End If
            If (orderedDict.Keys(i) = key) Then
                getIndexKeyOrderedDictionary = i
                Exit For
            End If
        Next

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Returns the index of a key in an ordered dictionary.</summary>
    ''' <param name="key">key to search, also an array</param>
    ''' <param name="orderedDict">dictionary</param>
    ''' <returns>index, -1 when not found</returns>
    '''-------------------------------------------------------------------------
    Public Function getIndexKeyOrderedDictionary(ByVal key As Object, ByVal orderedDict As System.Collections.Specialized.OrderedDictionary) As Integer
        ' A String argument binds to the overload above; this one takes arrays and other objects.
        Dim i As Integer
        getIndexKeyOrderedDictionary = -1
        For i = 0 To orderedDict.Count - 1

            ' Arrays are compared by their texts joined with spaces, so element order matters:
            ' {"x","y"} matches a stored {"x","y"} but not {"y","x"}.
            If (TypeOf (key) Is System.Array) Then
                If (StrComp(Join(orderedDict.Keys(i)), Join(key)) = 0) Then
                    getIndexKeyOrderedDictionary = i
                    Exit For
                Else
                    Continue For
                End If
            End If
            If (orderedDict.Keys(i) = key) Then
                getIndexKeyOrderedDictionary = i
                Exit For
            End If
        Next

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Returns the index of a value in an ordered dictionary.</summary>
    ''' <param name="value">value to search, also an array</param>
    ''' <param name="orderedDict">dictionary</param>
    ''' <returns>index, -1 when not found</returns>
    '''-------------------------------------------------------------------------
    Public Function getIndexValueOrderedDictionary(ByVal value As Object, ByVal orderedDict As System.Collections.Specialized.OrderedDictionary) As Integer
        Dim i As Integer
        getIndexValueOrderedDictionary = -1
        For i = 0 To orderedDict.Count - 1

            If (TypeOf (value) Is System.Array) Then
                ' An Integer index on OrderedDictionary selects by position, so this reads the
                ' value at position i, not the value stored under key i.
                If (StrComp(Join(orderedDict(i)), Join(value)) = 0) Then
                    getIndexValueOrderedDictionary = i
                    Exit For
                Else
                    Continue For
                End If
            End If
            If (orderedDict(i) = value) Then
                getIndexValueOrderedDictionary = i
                Exit For
            End If
        Next

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Removes a trailing part in angle brackets.</summary>
    ''' <param name="targetStr">string to trim</param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------
    Function trimBrackets(ByVal targetStr As String) As String
        Dim resultStr As String
        Dim reg As Regex

        ' The pattern is greedy and anchored at the end, so everything from the first "<" is
        ' removed. "weight <kg>" gives "weight", and "a <b> c <d>" gives "a". A string not ending
        ' in ">" is only trimmed.
        reg = New Regex("<.*>$")
        resultStr = reg.Replace(targetStr, "").Trim()
        reg = Nothing

        Return resultStr

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Removes a leading and a trailing double quote.</summary>
    ''' <param name="targetStr">string to trim</param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------
    Function trimWQuote(ByVal targetStr As String) As String
        Dim resultStr As String
        Dim reg As Regex

        ' Only one quote is removed at each end, with a trim after each step: "abc" in quotes
        ' gives abc, and ""abc"" gives "abc".
        reg = New Regex("^""")
        resultStr = reg.Replace(targetStr, "").Trim()
        reg = Nothing

        reg = New Regex("""$")
        resultStr = reg.Replace(resultStr, "").Trim()
        reg = Nothing

        trimWQuote = resultStr

    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Removes a trailing delimiter.</summary>
    ''' <param name="str">string</param>
    ''' <param name="delm">delimiter</param>
    ''' <returns>string without the trailing delimiter</returns>
    '''-------------------------------------------------------------------------
    Public Function deleteEndDelm(ByVal str As String, ByVal delm As String) As String
        ' Only one trailing occurrence is removed, so "a,," with "," gives "a,".
        If (str.EndsWith(delm) = False) Then
            deleteEndDelm = str
            Exit Function
        End If
        deleteEndDelm = Left(str, Len(str) - delm.Length)
    End Function

    '''-------------------------------------------------------------------------
    ''' <summary>Checks whether a string holds only half-width letters, digits and signs.</summary>
    ''' <param name="strText">string to check</param>
    ''' <returns>True: only half-width characters, False: otherwise or empty</returns>
    '''-------------------------------------------------------------------------
    Public Function IsHankaku(ByVal strText As String) As Boolean

        ' The ranges !-/, :-@, [-` and {-~ cover all ASCII punctuation, so the class is printable
        ' ASCII without the space. The + makes an empty string return False.
        Dim r As Regex = New Regex("^[a-zA-Z0-9!-/:-@\[-`{-~]+$")

        Return r.IsMatch(strText)
    End Function


    '''-------------------------------------------------------------------------
    ''' <summary>Checks whether a string can be used as a result name.</summary>
    ''' <param name="strName">name to check</param>
    ''' <param name="strErr">error message</param>
    ''' <returns>True: usable, False: not usable</returns>
    '''-------------------------------------------------------------------------
    Public Function isGoodName(ByVal strName As String, ByRef strErr As String) As Boolean
        Dim i As Integer
        Dim s As String
        ' The forbidden characters include the double quote, the ASCII space and the full-width
        ' space ChrW(12288).
        Dim strSign As String = ".+-*/():^{}&?<>=" & Chr(34) & " ;" & ChrW(12288) & ",\!#%@"
        ' The line feed and the tab are named \n and \t in the messages.
        Dim strCautionALL As String = "\n"
        Dim strCautionRside As String = "\t"
        Dim strCautionLNumeric As String = "0123456789"
        Dim strCommon As Object

        strCommon = "結果名「" & strName & "」を入力しなおしてください。"

        Try
            ' An empty name fails with strErr left empty instead of a message.
            If (strName = "") Then
                strErr = ""
                isGoodName = False
                Exit Function
            End If
            ' Checks run in this order and stop at the first hit, so "1.a" is reported for its
            ' period, not for the leading digit.
            For i = 0 To strSign.Length - 1
                s = Mid(strSign, i + 1, 1)
                If (InStr(strName, s) > 0) Then
                    strErr = strCommon & vbCrLf & "記号「" & s & "」は名前に使用できません。"
                    isGoodName = False
                    Exit Function
                End If
            Next
            If (InStr(strName, vbLf) > 0) Then
                strErr = strCommon & vbCrLf & "記号「" & strCautionALL & "」は名前に使用できません。"
                isGoodName = False
                Exit Function
            End If
            If (InStr(strName, vbTab) > 0) Then
                strErr = strCommon & vbCrLf & "記号「" & strCautionRside & "」は名前に使用できません。"
                isGoodName = False
                Exit Function
            End If
            ' Only the first character is checked: "a1" passes and "1a" fails.
            If (InStr(strCautionLNumeric, Mid(strName, 1, 1)) > 0) Then
                strErr = strCommon & vbCrLf & "数字は名前の初めに使用できません。"
                isGoodName = False

                Exit Function
            End If
            isGoodName = True

        Catch ex As Exception
            ' Any exception also gives False, with the exception message placed before the common
            ' text.
            strErr = ex.Message & strCommon
            isGoodName = False
        End Try

    End Function
End Module
