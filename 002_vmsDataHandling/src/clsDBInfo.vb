' Builds a script that runs a data query on a database and dumps the result to a temporary file,
' runs it through the host object, then reads column titles, types and the row count back from
' that file. The clsDBScript instance, set up in the constructor, supplies the connection
' definition, the query, the row count and the table list, while m_vmsObj supplies temp file
' names, script execution, file parsing and messages. getDataSheetInfo reports failure by
' returning False.
Imports System.IO
Imports System.Text
Imports System.Xml.Linq

Public Class clsDBInfo

    Private m_dbScript As clsDBScript
    Private SJISencode As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' Index is the numeric column type code, so codes 0 and 1 both give "str"; a code outside 0 to
    ''' 3 throws, which the Catch turns into a False result.
    ''' </summary>
    Private cTypeString As New List(Of String)(New String() {"str", "str", "int", "dbl"})

    Sub New(vmsObj As Object, dsn As String, uid As String, pswd As String, driver As String)
        m_vmsObj = vmsObj

        m_dbScript = New clsDBScript()
        ' Must run before any getDefScript, getDataQuery or getNRow call on m_dbScript.
        m_dbScript.setInitialize(dsn, uid, pswd, driver)
    End Sub

    ''' <summary>
    ''' データシート定義情報取得
    ''' </summary>
    ''' <param name="name">テーブル名</param>
    ''' <param name="rowNum">取得レコード数</param>
    ''' <param name="nRow">登録レコード数</param>
    ''' <param name="nCol">カラム数</param>
    ''' <param name="titles">項目一覧</param>
    ''' <param name="colTypes">項目タイプ一覧</param>
    ''' <returns>True:成功 False:失敗</returns>
    Public Function getDataSheetInfo(name As String, rowNum As Integer, ByRef nRow As Integer, ByRef nCol As Integer, ByRef titles As String(), ByRef colTypes As Int16(), ByRef colTypesStr As String()) As Boolean
        getDataSheetInfo = False
        Try
            'defスクリプトの取得
            Dim defSc As String = m_dbScript.getDefScript(False)

            'データ取得クエリの取得
            Dim query As String = m_dbScript.getDataQuery(name, rowNum)

            'データファイル名の取得
            Dim dataFileName As String = m_vmsObj.getOneTempFile() & ".vdt"
            'スクリプトファイル作成 
            Dim scriptName As String = m_vmsObj.getOneTempFile()

            'スクリプトファイル内容作成
            Dim Sequence As XElement = <VAPScript>
                                           <%= defSc %>
                                           run_sql_on_db(def, "<%= query %>", ?result);
if(not is.null(result)){dump_to_file(result, "<%= dataFileName %>" );}
                                       </VAPScript>
            ' Value joins only the text content, so the VAPScript tags do not appear in the
            ' written script.
            Dim scriptFile As String = Sequence.Value

            'スクリプト作成
            My.Computer.FileSystem.WriteAllText(scriptName, scriptFile, False, SJISencode)

            'スクリプトを実行
            If Not m_vmsObj.runMyScript(scriptName, "") Then
                m_vmsObj.printMsgToVMS("テーブル情報の取得に失敗しました。")
                Exit Function
            End If

            'データが見つからなければError
            If Not IO.File.Exists(dataFileName) Then
                m_vmsObj.printMsgToVMS("空のレコードです。テーブル情報の取得に失敗しました。")
                Exit Function
            End If

            'ファイルの内容を読み込み、変数に代入する
            If Not m_vmsObj.getDataSheetInfoByFileName(dataFileName, nRow, nCol, titles, colTypes) Then
                m_vmsObj.printMsgToVMS("テーブル情報ファイルの読み込みに失敗しました。")
                Exit Function
            End If

            ' Trims the returned arrays to the real column count, e.g. nCol 3 keeps indices 0 to
            ' 2.
            ReDim Preserve titles(nCol - 1) '項目名
            ReDim Preserve colTypes(nCol - 1) '項目タイプ
            ReDim colTypesStr(nCol - 1) '項目タイプ

            '項目のタイプをString化する
            For index As Integer = 0 To colTypes.Length - 1
                ' For example a type code of 2 becomes "int".
                colTypesStr(index) = cTypeString(colTypes(index))
            Next

            'nRowを再取得する（GetDataSheetInfoByFileNameで返されるレコード数は最大値）
            If rowNum > 0 Then
                ' Only a positive rowNum triggers the recount, which replaces nRow with the
                ' table's own count.
                If Not m_dbScript.getNRow(name, nRow) Then
                    m_vmsObj.printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                    Exit Function
                End If
            End If

        Catch ex As Exception
            ' Exceptions return False without printing a message.
            Exit Function
        End Try

        getDataSheetInfo = True
    End Function

    ''' <summary>
    ''' テーブル名の一覧を取得する
    ''' </summary>
    Public Function getTableNameList(ByRef tablelist As String()) As Boolean
        Return m_dbScript.getTableNameList(True, False, tablelist)
    End Function

End Class
