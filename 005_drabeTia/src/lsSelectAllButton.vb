''' <summary>
''' 全選択・全解除ボタンControl
''' </summary>
''' <remarks></remarks>
Public Class lsSelectAllButton

    ''' <summary>
    ''' List whose items are checked or unchecked; while it is Nothing, a click does nothing.
    ''' </summary>
    Private vListView As System.Windows.Forms.ListView
    ''' <summary>
    ''' 対象のリストビューコントロール
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ListView() As System.Windows.Forms.ListView
        Get
            Return vListView
        End Get
        Set(ByVal value As System.Windows.Forms.ListView)
            vListView = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to AllSelect, the enum's zero value, until it is set.
    ''' </summary>
    Private vClickMode As CLICK_MODE
    ''' <summary>
    ''' 全選択・全解除モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClickMode() As CLICK_MODE
        Get
            Return vClickMode
        End Get
        Set(ByVal value As CLICK_MODE)
            vClickMode = value
        End Set
    End Property
    Public Enum CLICK_MODE
        AllSelect
        AllClear
    End Enum

    ''' <summary>
    ''' クリック時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lsSelectAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

        Dim vPfrmParent As System.Windows.Forms.Form = Nothing
        Try
            ' All work is guarded: any exception is swallowed, so a failed select or clear never
            ' reaches the form.
            If vListView Is Nothing = False Then

                If TypeOf vListView Is lsListView Then
                    'lsListViewコントロールの場合
                    Dim vLsListView As lsListView = CType(vListView, lsListView)
                    ' lsListView performs its own bulk change; True is passed for AllSelect and
                    ' False for AllClear.
                    vLsListView.setAllCheck(Me.vClickMode = CLICK_MODE.AllSelect)
                Else
                    ' The wait cursor goes on the top-level form, if the button sits on one, and
                    ' stays for the whole loop.
                    vPfrmParent = getParentForm(Me)
                    If vPfrmParent Is Nothing = False Then
                        vPfrmParent.Cursor = Cursors.WaitCursor
                    End If
                    '通常のListViewコントロールの場合
                    If vListView.CheckBoxes = True Then

                        Try
                            ' A list without check boxes is left untouched. BeginUpdate suspends
                            ' redrawing so a long list repaints once, and EndUpdate sits in
                            ' Finally so drawing resumes even if setting an item fails.
                            vListView.BeginUpdate()

                            ' Every item gets the same state: True in AllSelect mode, False in
                            ' AllClear mode.
                            For Each vSelectitem As System.Windows.Forms.ListViewItem In vListView.Items
                                'チェックマークの設定
                                vSelectitem.Checked = Me.vClickMode = CLICK_MODE.AllSelect
                            Next
                        Catch vLsEx As Exception
                            'システムに影響はないため処理を行わない
                        Finally
                            vListView.EndUpdate()
                        End Try

                    End If

                End If
            End If
        Catch ex As Exception
            'システムへの影響なし
        Finally
            ' The cursor is restored only when a form was found, which also covers the lsListView
            ' path, where no form is looked up.
            If Not vListView Is Nothing AndAlso Not vPfrmParent Is Nothing Then
                vPfrmParent.Cursor = Cursors.Default
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 親フォームを取得する
    ''' </summary>
    ''' <param name="pControl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getParentForm(ByVal pControl As System.Windows.Forms.Control) As System.Windows.Forms.Form
        Dim vFrmControl As System.Windows.Forms.Form = Nothing
        Try
            ' TopLevelControl is Nothing when the control is not yet on any form; the TypeOf test
            ' is then False, so Nothing is returned instead of an exception.
            If TypeOf pControl.TopLevelControl Is System.Windows.Forms.Form Then
                vFrmControl = CType(pControl.TopLevelControl, System.Windows.Forms.Form)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return vFrmControl
    End Function


End Class
