' ListView that adds header-click sorting through a ListViewItemComparer, row moving, per-row
' colour schemes and a single lsSelectedItemsChanged notification for selection and check changes.
' Three flags steer the event overrides. IsBatchRunning mutes selection and check handling
' entirely, and IsProcessing mutes per-row check handling inside setAllCheck. KeepLineStatus, when
' False, makes selection and checks exclusive by clearing one when the other changes. Checked rows
' take precedence over selected rows wherever the control picks a target set. Schemes in
' ColorLineData are reapplied on selection change and when focus leaves.
Option Strict On
Option Explicit On 

Partial Public Class lsListView

    Inherits ListView

    Public Enum ListViewTarget
        Both = 0
        SelectedRow = 1
        CheckedRow = 2
    End Enum

    Public Enum ListViewMoveDirection
        Up = 1
        Down = 2
    End Enum

    Private vlvSorter As ListViewItemComparer = Nothing
    ''' <summary>
    ''' True from the second press of a double click until DoubleClick, and during that span
    ''' OnItemCheck inverts the requested check state.
    ''' </summary>
    Private vIsDoubleClicked As Boolean = False
    Private vIsProcessing As Boolean = False
    ''' <summary>
    ''' True by default; False makes a new selection clear every check and a new check clear the
    ''' selection.
    ''' </summary>
    Private vIsKeepLineStatus As Boolean = True
    ''' <summary>
    ''' While True, OnSelectedIndexChanged and OnItemChecked return at once and raise nothing, not
    ''' even the base SelectedIndexChanged event.
    ''' </summary>
    Private vIsBatchRunning As Boolean = False
    ''' <summary>
    ''' Every entry must be a colorLineItem, because setLineColor casts each one.
    ''' </summary>
    Private vColorLineData As ArrayList = Nothing


    ''' <summary>
    ''' Raised after selection or check changes, once per setAllCheck, never during a batch run.
    ''' </summary>
    Public Event lsSelectedItemsChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property lvSorter() As ListViewItemComparer
        Get
            Return vlvSorter
        End Get
        Set(ByVal value As ListViewItemComparer)
            vlvSorter = value

            ' Assigning ListViewItemSorter makes the control sort with this comparer; Nothing
            ' turns sorting off.
            Me.ListViewItemSorter = vlvSorter
        End Set
    End Property

    Public Property KeepLineStatus() As Boolean
        Get
            Return vIsKeepLineStatus
        End Get
        Set(ByVal value As Boolean)
            vIsKeepLineStatus = value
        End Set
    End Property

    Public Property IsProcessing() As Boolean
        Get
            Return vIsProcessing
        End Get
        Set(ByVal value As Boolean)
            vIsProcessing = value
        End Set
    End Property

    Public Property IsBatchRunning() As Boolean
        Get
            Return vIsBatchRunning
        End Get
        Set(ByVal value As Boolean)
            vIsBatchRunning = value
        End Set
    End Property

    Public Sub setBatchRunning()
        vIsBatchRunning = True
    End Sub

    Public Sub releaseBatchRunning()
        vIsBatchRunning = False
    End Sub

    Public Property ColorLineData() As ArrayList
        Get
            Return vColorLineData
        End Get
        Set(ByVal value As ArrayList)
            vColorLineData = value
        End Set
    End Property

    Public Sub setAllCheck(ByVal pIsChecked As Boolean)

        Dim tIsEndUpdate As Boolean = False

        Try

            ' Without checkboxes nothing changes and no event is raised.
            If Me.CheckBoxes = True Then
                Me.BeginUpdate()
                tIsEndUpdate = True

                ' Keeps OnItemChecked from clearing the selection and raising the event for every
                ' row.
                vIsProcessing = True
                Me.Cursor = Cursors.WaitCursor

                For Each li As ListViewItem In Me.Items
                    ' The flag is cleared before the last row, so only that row's ItemChecked runs
                    ' fully: it raises lsSelectedItemsChanged once and, with KeepLineStatus off,
                    ' clears the selection. Unchecking for a new selection (KeepLineStatus off)
                    ' keeps the flag, as OnSelectedIndexChanged raises the event itself.
                    If li.Index = Me.Items.Count - 1 Then
                        If pIsChecked = True OrElse vIsKeepLineStatus = True OrElse Me.SelectedItems.Count = 0 Then
                            vIsProcessing = False
                        End If

                    End If

                    ' Only rows whose state changes raise ItemChecked, so the event comes from the
                    ' last row only when that row itself changes.
                    If li.Checked <> pIsChecked Then
                        li.Checked = pIsChecked
                    End If
                Next

            End If


        Catch ex As Exception

        Finally
            ' The flag is reset even after an exception, which is swallowed here, so later single
            ' checks are handled normally.
            vIsProcessing = False
            Me.Cursor = Cursors.Default
            If tIsEndUpdate Then
                Me.EndUpdate()
            End If
        End Try

    End Sub

    Public Function getSelectedItems() As ArrayList

        Dim items As ArrayList = Nothing

        ' 送りやすいように、arraylist に格納
        items = New ArrayList

        ' Any checked row makes the selection irrelevant; the result is a new list, empty when
        ' nothing is checked or selected.
        If Me.CheckedItems.Count > 0 Then
            items.AddRange(Me.CheckedItems)
        Else
            items.AddRange(Me.SelectedItems)

        End If

        getSelectedItems = items

    End Function

    Public Function getSelectedItem(Optional ByVal pIsMultiError As Boolean = False) As ListViewItem
        Dim items As ArrayList = Nothing
        Dim item As ListViewItem

        Try
            items = Me.getSelectedItems()

            ' One row returns that row. Several return the first, or throw when pIsMultiError is
            ' True. None returns Nothing.
            If items.Count = 1 Then
                item = CType(items(0), ListViewItem)
            ElseIf items.Count > 1 Then
                If pIsMultiError = True Then
                    Throw New Exception("この操作では複数データの選択はできません。")
                Else
                    item = CType(items(0), ListViewItem)
                End If
            Else
                item = Nothing
            End If

            getSelectedItem = item

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getAllItemsForArraylist() As ArrayList
        Dim items As ArrayList = Nothing

        ' 送りやすいように、arraylist に格納
        items = New ArrayList

        items.AddRange(Me.Items)

        getAllItemsForArraylist = items

    End Function

#Region "イベント"

    '項目の選択が変わったときに発生
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)

        ' Returning before the base call means SelectedIndexChanged handlers are not notified
        ' either.
        If vIsBatchRunning Then
            Return
        End If

        MyBase.OnSelectedIndexChanged(e)

        Try

            ' A deselection leaves the count at 0, skipping check clearing and recolouring, but
            ' lsSelectedItemsChanged is still raised in the Finally.
            If Me.SelectedItems.Count > 0 Then

                If vIsKeepLineStatus = False Then
                    setAllCheck(False)
                End If

                If vColorLineData IsNot Nothing Then
                    setLineColor()
                End If
            End If

        Catch ex As Exception

        Finally
            RaiseEvent lsSelectedItemsChanged(Me, e)
        End Try

    End Sub


    ' コントロールを離れた際、レイアウトを再度設定
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)

        Try
            ' Recolouring on leave puts each row into the scheme that matches its selection at
            ' that moment.
            If vColorLineData IsNot Nothing Then
                setLineColor()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' チェックを自動で解除しない場合、新しいチェックを外す
    Protected Overrides Sub OnItemChecked(ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        MyBase.OnItemChecked(e)

        If vIsProcessing Then
            Return
        End If

        If vIsBatchRunning Then
            Return
        End If

        Try
            '各行のチェックイベント  
            If Me.SelectedItems.Count > 0 Then
                If vIsKeepLineStatus = False Then
                    Me.SelectedItems.Clear()
                End If
            End If

        Catch ex As Exception

        Finally
            RaiseEvent lsSelectedItemsChanged(Me, e)
        End Try

    End Sub

    ' カラムがクリックされた際に整列
    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        MyBase.OnColumnClick(e)

        If vlvSorter IsNot Nothing Then
            ' The same column toggles the direction in the comparer before sorting; without a
            ' sorter a header click does nothing here.
            vlvSorter.Column = e.Column
            Me.Sort()
        End If

    End Sub

    Protected Overrides Sub OnItemCheck(ByVal ice As System.Windows.Forms.ItemCheckEventArgs)
        MyBase.OnItemCheck(ice)

        ' Inverting NewValue turns around the check change that the second press of a double click
        ' would request.
        If vIsDoubleClicked Then
            If ice.NewValue = CheckState.Checked Then
                ice.NewValue = CheckState.Unchecked
            Else
                ice.NewValue = CheckState.Checked
            End If
        End If
    End Sub

    ' ダブルクリックの始まり (2 回目の押下)
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Clicks is 2 on the second press of a double click and 1 otherwise.
        vIsDoubleClicked = e.Clicks > 1
    End Sub

    ' ダブルクリック
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)

        vIsDoubleClicked = False
    End Sub
#End Region

    ' 色情報がある場合は、反映
    Private Sub setLineColor()
        Dim bkItemColor As Color
        Dim itemColor As Color

        Try
            Me.BeginUpdate()

            ' Each row takes the first scheme whose ForeColor or SelectedForeColor equals the
            ' row's current ForeColor, and rows matching none are left alone. With a scheme
            ' Red/White, a selected Red row becomes White on SelectedBackColor. Once deselected,
            ' its White matches again and it returns to Red on BackColor.
            For Each li As ListViewItem In Me.Items

                For Each itemStyle As colorLineItem In vColorLineData

                    bkItemColor = itemStyle.ForeColor
                    itemColor = itemStyle.SelectedForeColor


                    ' 描画済みならとばす
                    If li.ForeColor = bkItemColor OrElse _
                        li.ForeColor = itemColor Then

                        If li.Selected Then
                            If li.ForeColor <> itemStyle.SelectedForeColor Then
                                li.ForeColor = itemStyle.SelectedForeColor
                            End If

                            If li.BackColor <> itemStyle.SelectedBackColor Then
                                li.BackColor = itemStyle.SelectedBackColor
                            End If


                        Else
                            If li.ForeColor <> itemStyle.ForeColor Then
                                li.ForeColor = itemStyle.ForeColor
                            End If

                            If li.BackColor <> itemStyle.BackColor Then
                                li.BackColor = itemStyle.BackColor
                            End If

                        End If

                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception

        Finally
            ' EndUpdate in Finally pairs the BeginUpdate even when an entry fails its cast.
            Me.EndUpdate()
        End Try
    End Sub

    ' 選択されているものから先頭を取得にする
    Private Function getOrderedSelectedItems(Optional ByVal pTarget As ListViewTarget = ListViewTarget.Both) As System.Collections.Specialized.OrderedDictionary

        ' Keys are item indexes in display order, so the first entry is the topmost row. A row
        ' that is both selected and checked is collected in either mode.
        Dim resultList As System.Collections.Specialized.OrderedDictionary = Nothing
        Dim targetType As ListViewTarget = ListViewTarget.Both

        Try

            resultList = New System.Collections.Specialized.OrderedDictionary

            targetType = pTarget

            ' Both resolves to the checked rows when any exist, otherwise to the selected rows.
            If targetType = ListViewTarget.Both Then
                If Me.CheckedItems.Count > 0 Then
                    targetType = ListViewTarget.CheckedRow
                Else
                    targetType = ListViewTarget.SelectedRow

                End If
            End If

            ' それぞれ取得
            For Each li As ListViewItem In Me.Items
                If li.Selected AndAlso targetType = ListViewTarget.SelectedRow Then
                    If targetType = ListViewTarget.SelectedRow Then
                        resultList.Add(li.Index, li)
                    End If
                ElseIf li.Checked Then
                    If targetType = ListViewTarget.CheckedRow Then
                        resultList.Add(li.Index, li)
                    End If
                End If
            Next

            getOrderedSelectedItems = resultList

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Sub moveListViewItem(ByVal pDirection As ListViewMoveDirection, Optional ByVal pTarget As ListViewTarget = ListViewTarget.Both)

        Dim index As Integer = 0
        Dim currentList As System.Collections.Specialized.OrderedDictionary = Nothing
        Dim i As Integer = 0
        Dim li As ListViewItem = Nothing

        Try
            Me.BeginUpdate()

            currentList = Me.getOrderedSelectedItems(pTarget)

            ' Return inside Try still runs Finally, so EndUpdate always pairs the BeginUpdate
            ' above.
            If currentList.Count < 1 Then
                Return
            End If

            If pDirection = ListViewMoveDirection.Up Then
                ' currentList(0) is read by position and gives the topmost target row; when that
                ' row is already at 0, the whole group stays put.
                If CType(currentList(0), ListViewItem).Index = 0 Then
                    Return
                End If

                ' Moving top to bottom keeps a block together: rows 2 and 3 go to 1 and then 2,
                ' each taking the slot its predecessor left.
                For Each li In currentList.Values

                    index = CType(li, ListViewItem).Index - 1

                    Me.Items.Remove(CType(li, ListViewItem))
                    Me.Items.Insert(index, CType(li, ListViewItem))
                Next

                ' Index is read after the move, so the view scrolls to the row's new position.
                Me.EnsureVisible(CType(currentList(0), ListViewItem).Index)
            Else
                ' Down
                If CType(currentList(currentList.Count - 1), ListViewItem).Index >= Me.Items.Count - 1 Then
                    Return
                End If

                ' Bottom to top for the same reason: rows 3 and 4 move to 5 and then 4.
                i = currentList.Count - 1
                While (i >= 0)
                    li = CType(currentList(i), ListViewItem)
                    index = li.Index + 1

                    Me.Items.Remove(li)
                    Me.Items.Insert(index, li)

                    i = i - 1
                End While

                Me.EnsureVisible(CType(currentList(currentList.Count - 1), ListViewItem).Index)
            End If

            Me.Focus()

        Catch ex As Exception
            Throw ex
        Finally
            Me.EndUpdate()
        End Try
    End Sub

    Public Function setUpDownButtonEnabled(ByVal pButton As Button, ByVal pDirection As ListViewMoveDirection) As Button
        Dim currentList As System.Collections.Specialized.OrderedDictionary = Nothing

        Try

            currentList = Me.getOrderedSelectedItems(ListViewTarget.Both)

            If currentList.Count < 1 Then
                pButton.Enabled = False
            Else

                If pDirection = ListViewMoveDirection.Up Then
                    ' Mirrors moveListViewItem's checks for ListViewTarget.Both, so the button is
                    ' enabled exactly when a move would happen; the same button is returned.
                    pButton.Enabled = CType(currentList(0), ListViewItem).Index > 0
                Else
                    pButton.Enabled = CType(currentList(currentList.Count - 1), ListViewItem).Index < Me.Items.Count - 1
                End If
            End If

            setUpDownButtonEnabled = pButton

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Sub AddFromArrayList(ByVal pItems As ArrayList, Optional ByVal isReplace As Boolean = True)

        If isReplace Then
            Me.Items.Clear()
        End If

        ' ToArray throws InvalidCastException if any element is not a ListViewItem; with isReplace
        ' the old rows are already cleared by then.
        Me.Items.AddRange(CType(pItems.ToArray(GetType(ListViewItem)), System.Windows.Forms.ListViewItem()))

    End Sub

    Public Sub resizeColumn()
        ' Widths fit the header text only, not the cell contents.
        Me.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

End Class
