' Loads the info record file and, if that works, makes the first input data active and builds the
' data tree from all input data entries, returning True only when both steps finish without an
' exception.
Option Strict On

Imports System.IO
Imports CallOdbcInfoExe.CallOdbcInfoExe
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports BDMCommon.GeneralUtilities

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

#Region "Read info file"
    Private Function setInfoFromInputFile(Optional tblSelect As Boolean = False) As Boolean
        Dim _ret As Boolean = False
        Try
            ' ------------------------------
            '   情報記録ファイルの読み込み
            '   --> Tableの情報も処理に使用されるので、読み込まないとエラー発生　2010.11.05
            ' ------------------------------
            If Not Me.recordInputFile(tblSelect) Then
                '情報ファイル読み込みが失敗した場合（DBからの情報）
                If Not m_DBCancelPushed Then
                    printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                End If
                ' The implicit function value is never set, so this returns the default False.
                Exit Function
            End If

            ' ------------------------------
            '   Treeビューを形成
            ' ------------------------------
            ' 先頭の入力データをアクティブなデータとする
            modCommon.ActiveDataInfo = CType(name2InputDataInfo(0), DataInfo)

            ' Upper bound is Count - 1, so with a Count of 3 the array holds indexes 0 to 2,
            ' filled in order by position.
            Dim inputDataInfos(name2InputDataInfo.Count - 1) As DataInfo
            For i As Integer = 0 To inputDataInfos.Count - 1
                inputDataInfos(i) = CType(name2InputDataInfo(i), DataInfo)
            Next
            Me.m_dataTree.SetNode(inputDataInfos)

        Catch ex As Exception
            ' An exception skips setting _ret, so the caller gets False and no message.
            GoTo Exit_Function

        End Try

        _ret = True

Exit_Function:
        Return _ret
    End Function

#End Region

End Class
