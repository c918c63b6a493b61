''' <summary>
''' A dialog for choosing database tables, moving names between an available-tables list box and a
''' chosen-tables list box. ShowDialog fills both lists from the clsDBScript only on its first call,
''' while dbname is still Nothing. On every call it then snapshots the chosen list into
''' initTableList before showing the form. The move handlers shift items between the two boxes and
''' re-sort the box that receives them. Next confirms the choice, and Cancel rebuilds both lists
''' from the snapshot, so the TableList property reflects only confirmed choices.
''' </summary>
Public Class frmTableSelection

    'DBに存在するテーブル名を属性として持つという思想のクラス
    Private selTableList() As String = Nothing
    Private initTableList() As String = Nothing
    Private m_cancelPushed As Boolean

    Private dbNameLabelHeader As String = "接続データベース名： "
    Private dbname As String = Nothing

    ''' <summary>
    ''' Builds a new array on each read by prefixing every chosen item with the database name and a
    ''' dot, so table orders in database shop becomes shop.orders, the same form that ShowDialog
    ''' strips from selList.
    ''' </summary>
    Public ReadOnly Property TableList()
        Get
            Dim listItems(TblSel_SelTblListBox.Items.Count - 1) As String
            Dim index As Integer
            For index = 0 To listItems.Count - 1
                listItems(index) = dbname & "." & TblSel_SelTblListBox.Items(index)
            Next
            Return listItems
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal dbScript As clsDBScript, ByVal selList As String()) As DialogResult
        Dim index As Integer
        ' Setup runs once per form instance. Later calls keep the lists as the user last left them
        ' and ignore selList.
        If (dbname Is Nothing) Then
            'initialize
            'cod init (最初：DBの接続 ⇒ データをまとめてGridControlに送る）'
            dbname = dbScript.getConnectionDBName()
            ' Returning Nothing from a function typed DialogResult yields DialogResult.None, and
            ' the form is not shown.
            If (dbname Is Nothing) Then
                Return Nothing
            End If

            Dim resultList() As String = Nothing
            If (Not dbScript.getTableNameList(True, False, resultList)) Then
                Return Nothing
            End If

            TblSel_DBNameLabel.Text = dbNameLabelHeader & dbname
            TblSel_SumTblListBox.Items.Clear()
            TblSel_SumTblListBox.Items.AddRange(resultList)
            TblSel_SumTblListBox.Sorted = True

            If (selList IsNot Nothing) Then
                Dim selelements As String
                TblSel_SelTblListBox.Items.Clear()
                For index = 0 To selList.Length - 1
                    ' Drops the database prefix so the name matches the plain names loaded from
                    ' getTableNameList. It is then removed from the available list so the same
                    ' table never appears in both boxes.
                    selelements = Replace(selList(index), dbname & ".", "")
                    TblSel_SelTblListBox.Items.Add(selelements)
                    TblSel_SumTblListBox.Items.Remove(selelements)
                Next
                TblSel_SelTblListBox.Sorted = True
            End If
        End If

        'Set InitTable
        Dim count As Integer = TblSel_SelTblListBox.Items.Count - 1
        ' When nothing is selected, count is -1 and this makes a zero-length array. The Next
        ' handler relies on Length being 0 in that case.
        ReDim initTableList(count)
        ' This snapshot is what Cancel restores and what Next checks for an earlier selection.
        For index = 0 To count
            initTableList(index) = TblSel_SelTblListBox.Items(index)
        Next

        ' Only the owner reaches the base dialog; the other arguments have already been applied to
        ' the lists above.
        Return MyBase.ShowDialog(owner)

    End Function

    Private Sub TblSel_SumTblListBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_SumTblListBox.DoubleClick
        Dim selTable As String = TblSel_SumTblListBox.SelectedItem
        ' Double-clicking empty space leaves SelectedItem as Nothing, so the handler does nothing.
        If selTable Is Nothing Then Exit Sub

        TblSel_SumTblListBox.Items.Remove(selTable)
        TblSel_SelTblListBox.Items.Add(selTable)
        TblSel_SelTblListBox.Sorted = True
    End Sub

    Private Sub TblSel_SelTblListBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_SelTblListBox.DoubleClick

        Dim selInitTable As String = TblSel_SelTblListBox.SelectedItem
        If selInitTable Is Nothing Then Exit Sub

        TblSel_SelTblListBox.Items.Remove(selInitTable)
        TblSel_SumTblListBox.Items.Add(selInitTable)
        TblSel_SumTblListBox.Sorted = True
    End Sub

    Private Sub TblSel_SelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_SelButton.Click

        Dim selTable As String
        ' SelectedItems is copied first because removing items from the list box changes that
        ' collection, which would break the loops below.
        Dim selTableList = New ArrayList(TblSel_SumTblListBox.SelectedItems)

        For Each selTable In selTableList
            TblSel_SumTblListBox.Items.Remove(selTable)
        Next selTable

        For Each selTable In selTableList
            TblSel_SelTblListBox.Items.Add(selTable)
        Next selTable

        TblSel_SelTblListBox.Sorted = True
    End Sub

    Private Sub TblSel_RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_RemoveButton.Click
        Dim selInitTable As String
        Dim selInitTableList = New ArrayList(TblSel_SelTblListBox.SelectedItems)

        For Each selInitTable In selInitTableList
            TblSel_SelTblListBox.Items.Remove(selInitTable)
        Next selInitTable

        For Each selInitTable In selInitTableList
            TblSel_SumTblListBox.Items.Add(selInitTable)
        Next selInitTable

        TblSel_SumTblListBox.Sorted = True
    End Sub

    Private Sub TblSel_SelAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_SelAllButton.Click
        ' The available list is cleared only after the loop, since removing items while
        ' enumerating Items would fail.
        For Each elements In TblSel_SumTblListBox.Items
            TblSel_SelTblListBox.Items.Add(elements)
        Next
        TblSel_SelTblListBox.Sorted = True
        TblSel_SumTblListBox.Items.Clear()
    End Sub


    Private Sub TblSel_RmvAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_RmvAllButton.Click
        For Each elements In TblSel_SelTblListBox.Items
            TblSel_SumTblListBox.Items.Add(elements)
        Next
        TblSel_SumTblListBox.Sorted = True
        TblSel_SelTblListBox.Items.Clear()
    End Sub

    Private Sub TblSel_NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel_NextButton.Click

        '警告メッセージ

        If TblSel_SelTblListBox.Items.Count = 0 Then
            MsgBoxExclaModal("テーブルを 1 つ以上選択してください。")
            Exit Sub
        End If

        ' If tables were already chosen when the dialog opened, the user must confirm discarding
        ' current results. Answering No keeps the dialog open without changing DialogResult.
        If initTableList.Length > 0 AndAlso MsgBoxQueModal("テーブルを再選択すると、現在の結果が消去されます。よろしいですか？", False) = MsgBoxResult.No Then Exit Sub

        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub SelTbl_CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelTbl_CancelButton.Click

        If (initTableList IsNot Nothing) Then
            'Removeall invoke Item Move
            TblSel_RmvAllButton_Click(sender, e)
            For Each elements In initTableList
                ' Removes the snapshot names from the available list so that, after AddRange, each
                ' name sits in only one list box.
                TblSel_SumTblListBox.Items.Remove(elements)
            Next
            TblSel_SelTblListBox.Items.AddRange(initTableList)
            TblSel_SelTblListBox.Sorted = True
        End If

        DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

End Class
