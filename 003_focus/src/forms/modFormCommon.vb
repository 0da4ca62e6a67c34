' Shared helpers for Windows Forms screens: saving and restoring each form's position, size,
' window state and panel sizes under a per-form registry key, recoloring ListView rows when
' selection or checks change, and filling, clearing and querying common controls. InitializeForm
' and FinalizeForm work as a pair: the first reads the values the second writes, both keyed by the
' form's Name, so renaming a form loses its saved layout. InitializeForm also attaches
' lsSelectedIndexChanged to every ListView anywhere in the form's control tree, so lsSetSelection
' repaints row colors after each change. The other helpers act only on the controls passed in,
' except getSchoolName, which reads the shared conn connection, and clearListViewItems, which
' keeps a running total in clearedListViewItems.
Option Explicit On
Option Strict On

Imports focus.config.clsConfig
Imports Microsoft.Win32


Namespace forms

    ''' <summary>
    ''' Members of a VB Module are shared and promoted into the enclosing namespace, so forms call
    ''' these helpers without qualifying them by the module name.
    ''' </summary>
    Module modFormCommon

#Region "Enum宣言"
        ''' <summary>
        ''' 選択モード
        ''' </summary>
        ''' <remarks></remarks>
        Enum ListViewSelectionMode
            CheckBox = 1
            CursorSelect = 2
            AllItem = 3
        End Enum

        ''' <summary>
        ''' リストビューアイテム上下移動
        ''' </summary>
        ''' <remarks></remarks>
        Enum ListViewMoveDirection
            ''' <summary>
            ''' moveListViewItem and setUpDownButoonEnabled test only for Up, so any value other
            ''' than Up behaves as Down.
            ''' </summary>
            Up = 1
            Down = 2
        End Enum
#End Region


        ''' <summary>
        ''' Call this while a form loads: it restores the saved layout, sets the title, configures
        ''' every ListView and applies oTheme last. The registry key is "General\Forms\" plus the
        ''' form's Name, the same key that FinalizeForm writes on close. When nothing is saved yet,
        ''' each GetValue falls back to the form's current value, so the designer layout is kept.
        ''' </summary>
        Public Sub InitializeForm(ByVal f As System.Windows.Forms.Form, ByVal pName As String, _
                                  ByVal pConn As System.Data.OleDb.OleDbConnection, Optional ByVal isMaxmized As Boolean = False)

            Dim reg As Microsoft.Win32.RegistryKey = Nothing
            Dim rCrnt As System.Windows.Forms.FormWindowState = FormWindowState.Normal

            Try

                '前回のウィンドウサイズでロード
                reg = getUserRegistory("General\Forms\" & f.Name)
                Dim dLeft As Integer = 0
                Dim dTop As Integer = 0
                Dim dState As String = String.Empty
                Dim stMaxmized As FormWindowState = FormWindowState.Normal

                ' Values are stored as strings by FinalizeForm, so CInt converts them back; a
                ' stored value that is not numeric raises an error that is rewrapped as a Critical
                ' et7Exception below.
                dLeft = CInt(reg.GetValue("Left", f.Left))
                dTop = CInt(reg.GetValue("Top", f.Top))

                ' Left is clamped. A negative value such as -8 becomes 0. A value beyond the
                ' working-area width, for example 3000 on a 1920-wide area, is ignored and the
                ' form keeps its current Left. The same rule holds for Top and the height below.
                If dLeft < 0 Then
                    f.Left = 0
                Else
                    If dLeft <= Screen.GetWorkingArea(f).Width Then
                        f.Left = dLeft
                    End If
                End If

                If dTop < 0 Then
                    f.Top = 0
                Else
                    If dTop <= Screen.GetWorkingArea(f).Height Then
                        f.Top = dTop
                    End If
                End If

                ' Width and Height are taken as stored, with no check against the screen size.
                f.Width = CInt(reg.GetValue("Width", f.Width))
                f.Height = CInt(reg.GetValue("Height", f.Height))

                ' isMaxmized only chooses the default for a form with no saved State; a saved
                ' State always takes precedence.
                If isMaxmized Then
                    stMaxmized = FormWindowState.Maximized
                Else
                    stMaxmized = FormWindowState.Normal
                End If

                ' State is saved as the integer of FormWindowState (Normal 0, Maximized 2). Only
                ' Maximized is restored as it is; any other saved value, Minimized included, opens
                ' the form Normal.
                rCrnt = CType(CInt(reg.GetValue("State", stMaxmized)), FormWindowState)
                ' The key is closed before the panel pass, because loadPanel opens its own key on
                ' the same path.
                reg.Close()
                If rCrnt = FormWindowState.Maximized Then
                    f.WindowState = rCrnt
                Else
                    f.WindowState = FormWindowState.Normal
                End If

                'パネルリサイズ
                For Each p As System.Windows.Forms.Panel In getPanel(f)
                    ' Each Panel found anywhere in the tree, nested panels included, gets its
                    ' width and height back from the values savePanel wrote under "<panel name>_w"
                    ' and "<panel name>_h".
                    p = loadPanel(f.Name, p)
                Next

                'フォームタイトル設定
                f.Text = getFormTitle(pName)

                ' getListView does not search inside a ListView, so every top-level ListView in
                ' any container is set up once.
                For Each lView As System.Windows.Forms.ListView In getListView(f)
                    'フォームにあるリストビュー項目の選択色の設定
                    lView.HideSelection = True
                    '選択色を変更イベントを設定
                    AddHandler lView.SelectedIndexChanged, AddressOf lsSelectedIndexChanged
                    ' Check changes go through the same handler, because lsSetSelection also
                    ' colors checked rows that are not selected.
                    AddHandler lView.ItemChecked, AddressOf lsSelectedIndexChanged
                    '方眼設定

                    lView.GridLines = getIsShowGrid(pConn)
                Next


                ' The theme runs last, so anything it sets on the form is applied after the
                ' layout, title and list view settings above.
                If oTheme IsNot Nothing Then
                    oTheme.setTheme(f)
                End If

            Catch ex As et7Exception
                ' An et7Exception raised inside is passed on unchanged; any other exception is
                ' wrapped as Critical code 2 with the original message added.
                Throw ex
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 2, True, _
                                       "フォームロード時にエラーが発生しました。" & vbNewLine & ex.Message, _
                                       MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' Attached by InitializeForm to both SelectedIndexChanged and ItemChecked of every
        ''' ListView, so each event repaints the whole list.
        ''' </summary>
        Public Sub lsSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            lsSetSelection(sender, e)

        End Sub

        ''' <summary>
        ''' Same repaint as lsSelectedIndexChanged, for callers that attach it to a list's Leave
        ''' event themselves.
        ''' </summary>
        Public Sub lsLeave(ByVal sender As Object, ByVal e As System.EventArgs)

            lsSetSelection(sender, e)

        End Sub

        ''' <summary>
        ''' Repaints every row from its current ForeColor, which marks its color family. In each
        ''' family one foreground means unselected and another means selected, so a row stays in its
        ''' family across repaints. Rows whose ForeColor is DarkBlue are never changed. Errors are
        ''' ignored, so a sender that is not a ListView does nothing.
        ''' </summary>
        Public Sub lsSetSelection(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim lsView As ListView = Nothing
            Try
                ' While an lsListViewDritte reports IsBatchRunning, repainting is skipped, so a
                ' bulk change is not recolored on every event it raises.
                If TypeOf sender Is lsListViewDritte.lsListViewDritte Then
                    If CType(sender, lsListViewDritte.lsListViewDritte).IsBatchRunning Then
                        Exit Sub
                    End If
                End If

                lsView = CType(sender, ListView)
                ' BeginUpdate holds drawing until EndUpdate, so the per-row color changes appear
                ' at once.
                lsView.BeginUpdate()

                For Each item As ListViewItem In lsView.Items
                    If item Is Nothing Then
                        Continue For
                    End If

                    ' System.Drawing Color equality also compares the known-color identity, so a
                    ' row only matches these families when its color was set as a known color; an
                    ' equal ARGB value set any other way falls to the default branch.
                    If item.ForeColor = Color.FromKnownColor(KnownColor.MidnightBlue) OrElse _
                       item.ForeColor = Color.FromKnownColor(KnownColor.Yellow) Then
                        ' MidnightBlue/Yellow family. Selected gives Yellow on MediumBlue.
                        ' Unselected gives MidnightBlue on Orange, or on LightSkyBlue when
                        ' checked.
                        If item.Selected Then
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.Yellow) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.Yellow)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue)
                            End If
                        Else
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.MidnightBlue) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.MidnightBlue)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.Orange) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.Orange)
                            End If
                            ' The checked state decides the final background, replacing the Orange
                            ' set just above.
                            If item.Checked = True Then
                                item.BackColor = Color.FromKnownColor(KnownColor.LightSkyBlue)
                            Else
                                item.BackColor = Color.FromKnownColor(KnownColor.Orange)
                            End If
                        End If
                    ElseIf item.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue) OrElse _
                            item.ForeColor = Color.FromKnownColor(KnownColor.AliceBlue) Then
                        If item.Selected Then
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.AliceBlue) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.AliceBlue)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue)
                            End If
                        Else
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.Window) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.Window)
                            End If
                            If item.Checked = True Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.AliceBlue)
                                item.BackColor = Color.FromKnownColor(KnownColor.DarkSlateBlue)
                            Else
                                item.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue)
                                item.BackColor = Color.FromKnownColor(KnownColor.Window)
                            End If
                        End If

                    ElseIf item.ForeColor = Color.FromKnownColor(KnownColor.Red) OrElse _
                    item.ForeColor = Color.FromKnownColor(KnownColor.PeachPuff) Then
                        If item.Selected Then
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.PeachPuff) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.PeachPuff)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue)
                            End If
                        Else
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.Red) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.Red)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.Window) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.Window)
                            End If
                        End If
                    Else
                        ' DarkBlue rows keep their colors whatever their selection or check state.
                        If item.ForeColor = Color.FromKnownColor(KnownColor.DarkBlue) Then
                            Continue For
                        End If

                        ' Default family: selected gives White on MediumBlue; unselected gives
                        ' WindowText on Window, or on LightSkyBlue when checked. White and
                        ' WindowText match no family above, so these rows stay in this branch.
                        If item.Selected Then
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.White) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.White)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.MediumBlue)
                            End If
                        Else
                            If Not item.ForeColor = Color.FromKnownColor(KnownColor.WindowText) Then
                                item.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                            End If
                            If Not item.BackColor = Color.FromKnownColor(KnownColor.Window) Then
                                item.BackColor = Color.FromKnownColor(KnownColor.Window)
                            End If

                            If item.Checked = True Then
                                If Not item.BackColor = Color.FromKnownColor(KnownColor.LightSkyBlue) Then
                                    item.BackColor = Color.FromKnownColor(KnownColor.LightSkyBlue)
                                End If
                            Else
                                If Not item.BackColor = Color.FromKnownColor(KnownColor.Window) Then
                                    item.BackColor = Color.FromKnownColor(KnownColor.Window)
                                End If
                            End If
                        End If
                    End If
                Next

                lsView.EndUpdate()

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Builds the window caption from getAplTitle. A name such as "Setup" gives "【Setup】 "
        ''' followed by the application title. An empty name gives the application title alone, and
        ''' because VB string = treats Nothing as equal to String.Empty, Nothing does the same.
        ''' </summary>
        Public Function getFormTitle(ByVal pName As String) As String

            Try
                If pName = String.Empty Then
                    getFormTitle = getAplTitle()
                Else
                    getFormTitle = "【" & pName & "】 " & getAplTitle()
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' フォームクローズ時の後処理・パネルの大きさのリストア
        ''' </summary>
        ''' <param name="f"></param>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FinalizeForm(ByVal f As System.Windows.Forms.Form, ByVal e As System.Windows.Forms.FormClosingEventArgs) As Boolean

            Dim reg As Microsoft.Win32.RegistryKey = Nothing
            Dim rCrnt As System.Windows.Forms.FormWindowState = FormWindowState.Normal

            Try

                If e.CloseReason = CloseReason.None Then
                    Return True
                End If

                reg = getUserRegistory("General\Forms\" & f.Name)

                ' A form partly off the left or top edge is moved to 0 before saving, so negative
                ' coordinates are never stored.
                If f.Left < 0 Then
                    f.Left = 0
                End If

                If f.Top < 0 Then
                    f.Top = 0
                End If

                ' Bounds are saved only when the form is not maximized, so a maximized form keeps
                ' its previous normal-state bounds in the registry and InitializeForm restores
                ' them under the maximized state. Minimized is saved as Normal.
                If f.WindowState = FormWindowState.Maximized Then
                    rCrnt = f.WindowState
                Else
                    rCrnt = FormWindowState.Normal
                    reg.SetValue("Left", f.Left.ToString, RegistryValueKind.String)
                    reg.SetValue("Top", f.Top.ToString, RegistryValueKind.String)
                    reg.SetValue("Width", f.Width.ToString, RegistryValueKind.String)
                    reg.SetValue("Height", f.Height.ToString, RegistryValueKind.String)

                End If

                ' State is saved as an integer string, for example "2" for Maximized, which
                ' InitializeForm reads back through CInt.
                reg.SetValue("State", CInt(rCrnt).ToString, RegistryValueKind.String)
                reg.Close()

                ' Panel sizes are saved after the form key is closed, because savePanel opens its
                ' own key on the same path.
                For Each p As System.Windows.Forms.Panel In getPanel(f)
                    savePanel(f.Name, p)
                Next

                Return False

            Catch et7ex As et7Exception
                et7ex.showMessage()
            Catch ex As Exception
                oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 1, True, _
                                      "フォームクローズ時にエラーが発生しました。" & vbNewLine & ex.Message, _
                                      MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' Searches the control tree depth first and returns every ListView in order of appearance.
        ''' It does not search inside a ListView it finds; an empty form gives an empty list.
        ''' </summary>
        Private Function getListView(ByVal f As System.Windows.Forms.Control) As ArrayList

            Dim childList As System.Collections.ArrayList = Nothing
            Dim retArr As New ArrayList()

            For Each c As System.Windows.Forms.Control In f.Controls
                If TypeOf c Is System.Windows.Forms.ListView Then
                    retArr.Add(c)
                ElseIf c.HasChildren Then
                    childList = getListView(c)
                    If childList.Count > 0 Then
                        For Each o As Object In childList
                            retArr.Add(o)
                        Next
                    End If
                End If
            Next

            Return retArr

        End Function

        ''' <summary>
        ''' Searches the control tree depth first and returns every Panel, including panels nested
        ''' inside other panels, because it keeps searching inside each match.
        ''' </summary>
        Private Function getPanel(ByVal f As System.Windows.Forms.Control) As ArrayList

            Dim childList As System.Collections.ArrayList = Nothing
            Dim retArr As New ArrayList()

            For Each c As System.Windows.Forms.Control In f.Controls
                If TypeOf c Is System.Windows.Forms.Panel Then
                    retArr.Add(c)
                End If

                If c.HasChildren Then
                    childList = getPanel(c)
                    If childList.Count > 0 Then
                        For Each o As Object In childList
                            retArr.Add(o)
                        Next
                    End If
                End If
            Next

            Return retArr

        End Function

        ''' <summary>
        ''' パネルのリサイズ
        ''' </summary>
        ''' <param name="pPn"></param>
        ''' <remarks></remarks>
        Public Function loadPanel(ByVal pName As String, ByVal pPn As System.Windows.Forms.Panel) As System.Windows.Forms.Panel

            Dim reg As Microsoft.Win32.RegistryKey = Nothing
            reg = getUserRegistory("General\Forms\" & pName)

            pPn.Width = CInt(reg.GetValue(pPn.Name & "_w", pPn.Width))
            pPn.Height = CInt(reg.GetValue(pPn.Name & "_h", pPn.Height))
            reg.Close()

            Return pPn

        End Function

        ''' <summary>
        ''' パネル位置の退避
        ''' </summary>
        ''' <param name="pPn"></param>
        ''' <remarks></remarks>
        Public Sub savePanel(ByVal pName As String, ByVal pPn As System.Windows.Forms.Panel)

            Dim reg As Microsoft.Win32.RegistryKey = Nothing
            reg = getUserRegistory("General\Forms\" & pName)

            reg.SetValue(pPn.Name & "_w", pPn.Width.ToString, RegistryValueKind.String)
            reg.SetValue(pPn.Name & "_h", pPn.Height.ToString, RegistryValueKind.String)
            reg.Close()

        End Sub

        ''' <summary>
        ''' Reads school_name from the first row of m_config through the shared conn, not a
        ''' connection passed in. It returns an empty string when conn is Nothing or not open, or
        ''' when the table has no rows. Any failure becomes a Warning et7Exception code 27.
        ''' </summary>
        Public Function getSchoolName() As String

            Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim rd As System.Data.OleDb.OleDbDataReader = Nothing

            Try

                If conn Is Nothing Then
                    Return String.Empty
                End If
                If conn.State <> ConnectionState.Open Then
                    Return String.Empty
                End If

                cmd = conn.CreateCommand()

                cmd.CommandText = _
                    "SELECT school_name " & _
                    "FROM m_config "

                rd = cmd.ExecuteReader()

                If rd.Read() Then
                    ' The value is trimmed; an empty string is given as the fallback to
                    ' getDataFromDataReader.
                    Return getDataFromDataReader(rd, "school_name", True, String.Empty).Trim()
                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 27, False, "教室名の取得時にエラーが発生しました。", _
                                       MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            Finally
                ' The Finally block runs on the early returns too, so the reader is closed and the
                ' command disposed on every path after they are created.
                If rd IsNot Nothing Then
                    If rd.IsClosed = False Then
                        rd.Close()
                    End If
                    rd = Nothing
                End If
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' Resets input controls throughout the tree: TextBox text becomes empty, ListBox selection
        ''' is removed, and a ComboBox selects its first item, or none when it is empty.
        ''' </summary>
        Public Sub ClearControls(ByVal c As System.Windows.Forms.Control)

            Dim _ctrl As System.Windows.Forms.Control

            Try
                For Each _ctrl In c.Controls
                    If TypeOf (_ctrl) Is System.Windows.Forms.TextBox Then
                        CType(_ctrl, System.Windows.Forms.TextBox).Text = String.Empty
                    ElseIf TypeOf (_ctrl) Is System.Windows.Forms.ListBox Then
                        CType(_ctrl, System.Windows.Forms.ListBox).SelectedIndex = -1
                    ElseIf TypeOf (_ctrl) Is System.Windows.Forms.ComboBox Then
                        If CType(_ctrl, System.Windows.Forms.ComboBox).Items.Count > 0 Then
                            CType(_ctrl, System.Windows.Forms.ComboBox).SelectedIndex = 0
                        Else
                            CType(_ctrl, System.Windows.Forms.ComboBox).SelectedIndex = -1
                        End If
                    End If
                    ' It recurses into every child container except NumericUpDown, so that
                    ' control's inner parts are left untouched and its value stays as it is.
                    If _ctrl.HasChildren = True And TypeOf _ctrl IsNot NumericUpDown Then
                        ClearControls(_ctrl)
                    End If
                Next

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 14, False, "画面クリア時にエラーが発生しました。", _
                                       MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
            End Try

        End Sub

        ''' <summary>
        ''' コンボボックスをリストビューの任意の情報で初期化する
        ''' </summary>
        ''' <param name="cmb">初期化対象のコンボボックス</param>
        ''' <param name="lst">リストビュー</param>
        ''' <param name="idx">リストビュー内の項目インデックス</param>
        ''' <param name="arrowAll">すべてを含むか否か</param>
        ''' <param name="initialIndex">初期表示インデックス</param>
        ''' <param name="defaultValue">初期時に選択するデフォルト値</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function initializeCombo(ByVal cmb As ComboBox, ByVal lst As ListView, ByVal idx As Integer, ByVal arrowAll As Boolean, ByVal initialIndex As Integer, Optional ByVal defaultValue As String = "") As ComboBox

            Dim rItem As ListViewItem = Nothing
            Dim isExists As Boolean = False

            Dim deflIndex As Integer = 0

            Try

                ' Clearing first sets SelectedIndex to -1; if initialIndex is not below the final
                ' count, no item is selected.
                cmb.Items.Clear()
                If arrowAll Then
                    ' With arrowAll, "すべて" sits at index 0, so initialIndex 0 selects it and the
                    ' data values start at index 1.
                    cmb.Items.Add("すべて")
                End If

                For Each rItem In lst.Items
                    If cmb.Items.Contains(rItem.SubItems(idx).Text) = False Then
                        cmb.Items.Add(rItem.SubItems(idx).Text)
                    End If
                Next

                ' The first empty-text entry is replaced by defaultValue. For example, arrowAll on
                ' and rows "A","B","" give "すべて","A","B",""; with defaultValue "X", deflIndex
                ' stops at 3 and that entry becomes "X". Without an empty entry the items are
                ' unchanged.
                If defaultValue <> String.Empty Then
                    'デフォルト値を探す
                    For Each s As String In cmb.Items
                        If s = String.Empty Then
                            isExists = True
                            Exit For
                        End If
                        deflIndex += 1
                    Next

                    If isExists Then
                        cmb.Items(deflIndex) = defaultValue
                    End If
                End If

                ' A value of -1 leaves nothing selected; anything below -1 raises an error from
                ' SelectedIndex that becomes code 56 in the overload below or 32 above.
                If initialIndex < cmb.Items.Count Then
                    cmb.SelectedIndex = initialIndex
                End If

                Return cmb

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 32, False, "コンボボックス初期化時にエラーが発生しました。", _
                                       MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            End Try

        End Function

        ''' <summary>
        ''' Same as the ListView overload, but the values come from an ArrayList, with duplicates
        ''' found by Contains (Equals), and there is no defaultValue handling.
        ''' </summary>
        Public Function initializeCombo(ByVal cmb As ComboBox, ByVal p As ArrayList, ByVal arrowAll As Boolean, ByVal initialIndex As Integer) As ComboBox

            Dim s As Object = Nothing

            Try

                cmb.Items.Clear()
                If arrowAll Then
                    cmb.Items.Add("すべて")
                End If

                For Each s In p
                    If cmb.Items.Contains(s) = False Then
                        cmb.Items.Add(s)
                    End If
                Next

                If initialIndex < cmb.Items.Count Then
                    cmb.SelectedIndex = initialIndex
                End If

                Return cmb

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 56, False, "コンボボックス初期化時にエラーが発生しました。", _
                                       MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            End Try

        End Function

        ''' <summary>
        ''' Returns the single selected row, Nothing when none is selected, and raises Warning code
        ''' 140 when more than one is selected. The two overloads below apply the same rule to the
        ''' other list view types.
        ''' </summary>
        Public Function getSelectedItem(ByVal pList As lsListView.lsListView) As ListViewItem

            Dim a As ArrayList = Nothing

            Try
                a = getSelectedItems(pList)

                If a.Count = 1 Then
                    Return CType(a(0), ListViewItem)
                ElseIf a.Count > 1 Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 140, False, "この操作では複数データの選択はできません。", _
                                           MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If

                Return Nothing

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function getSelectedItem(ByVal pList As lsListViewZweite.lsListViewZweite) As ListViewItem

            Dim a As ArrayList = Nothing

            Try
                a = getSelectedItems(pList)

                If a.Count = 1 Then
                    Return CType(a(0), ListViewItem)
                ElseIf a.Count > 1 Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 140, False, "この操作では複数データの選択はできません。", _
                                           MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If

                Return Nothing

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function getSelectedItem(ByVal pList As lsListViewDritte.lsListViewDritte) As ListViewItem

            Dim a As ArrayList = Nothing

            Try
                a = getSelectedItems(pList)

                If a.Count = 1 Then
                    Return CType(a(0), ListViewItem)
                ElseIf a.Count > 1 Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 140, False, "この操作では複数データの選択はできません。", _
                                           MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If

                Return Nothing

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Passes the request on to the list's own getSelectedItems.
        ''' </summary>
        Public Function getSelectedItems(ByVal pList As lsListView.lsListView) As ArrayList
            Try
                Return pList.getSelectedItems()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Collects rows in display order. On a list with CheckBoxes a row counts when it is
        ''' checked or selected; otherwise only selection counts. It always returns an ArrayList,
        ''' empty when nothing matches.
        ''' </summary>
        Public Function getSelectedItems(ByVal pList As ListView) As ArrayList

            Dim retItems As ArrayList = Nothing

            Try
                retItems = New ArrayList

                For Each lsItem As ListViewItem In pList.Items
                    If lsItem Is Nothing Then
                        Continue For
                    End If
                    If pList.CheckBoxes Then
                        If lsItem.Checked OrElse lsItem.Selected Then
                            retItems.Add(lsItem)
                        End If
                    Else
                        If lsItem.Selected Then
                            retItems.Add(lsItem)
                        End If
                    End If
                Next

                Return retItems

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' リストビュー行の上下移動・ListView
        ''' </summary>
        ''' <param name="pList"></param>
        ''' <param name="pDirection"></param>
        ''' <remarks></remarks>
        Public Sub moveListViewItem(ByVal pList As ListView, ByVal pDirection As ListViewMoveDirection, ByVal pControl As Control)

            Dim indexA As Integer = 0
            Dim indexB As Integer = 0
            Dim wkItem As ListViewItem = Nothing

            Try
                ' The update is begun before the early exits; the Finally block still runs on each
                ' Exit Sub, so EndUpdate is always called.
                pList.BeginUpdate()

                If pList.SelectedItems.Count <> 1 Then
                    Exit Sub
                End If

                indexB = pList.SelectedItems(0).Index

                If pDirection = ListViewMoveDirection.Up Then
                    '上移動
                    If pList.SelectedItems(0).Index = 0 Then
                        Exit Sub
                    Else
                        indexA = indexB - 1
                    End If
                Else
                    '下移動
                    If pList.SelectedItems(0).Index >= pList.Items.Count - 1 Then
                        Exit Sub
                    Else
                        indexA = indexB + 1
                    End If
                End If

                wkItem = pList.Items(indexB)
                pList.Items.Remove(wkItem)
                pList.Items.Insert(indexA, wkItem)
                ' wkItem.Index already holds the new position after Insert, so that row is
                ' scrolled into view and focus returns to the list.
                pList.EnsureVisible(wkItem.Index)
                pList.Focus()

            Catch ex As Exception
                Throw ex
            Finally
                pList.EndUpdate()
            End Try

        End Sub

        ''' <summary>
        ''' Enables a move button only when the move can take place: some row is selected, there are
        ''' at least two rows, and the first selected row is not already at the top (Up) or the
        ''' bottom (Down). It returns the same button.
        ''' </summary>
        Public Function setUpDownButoonEnabled(ByVal pList As ListView, _
                                               ByVal pButton As Button, _
                                               ByVal pDirection As ListViewMoveDirection) As Button
            Try
                If pList.SelectedItems.Count < 1 Then
                    pButton.Enabled = False
                ElseIf pList.Items.Count = 1 Then
                    pButton.Enabled = False
                ElseIf pDirection = ListViewMoveDirection.Up Then
                    'Up
                    pButton.Enabled = pList.SelectedItems(0).Index > 0
                Else
                    'Down
                    pButton.Enabled = pList.SelectedItems(0).Index < pList.Items.Count - 1
                End If

                Return pButton

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Shows the dialog and writes the chosen path into the text box only on OK; a cancel
        ''' leaves the existing text as it was. It returns the same text box.
        ''' </summary>
        Public Function getFileOpenDialogResult(ByVal pDlg As System.Windows.Forms.FileDialog, _
                                                   ByVal pTextBox As lsTextBox.lsTextBox) As lsTextBox.lsTextBox
            Try
                If pDlg.ShowDialog() = DialogResult.OK Then
                    pTextBox.Text = pDlg.FileName
                End If

                Return pTextBox

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Maps the grade to a combo label and selects the first item equal to it. Any grade not
        ''' listed maps to "すべて". When no item matches, the current selection is left unchanged.
        ''' </summary>
        Public Sub setSubjectComboBoxIndex(ByVal pGrade As modConst.GRADE_DIV, ByVal pCmb As System.Windows.Forms.ComboBox)

            Dim idx As Integer = 0
            Dim target As String = String.Empty
            Dim s As Object = Nothing

            Try

                Select Case pGrade
                    Case modConst.GRADE_DIV.Primary
                        target = "小学校"
                    Case modConst.GRADE_DIV.Junior
                        target = "中学校"
                    Case modConst.GRADE_DIV.High
                        target = "高校"
                    Case modConst.GRADE_DIV.Other
                        target = "PLUS"
                    Case Else
                        target = "すべて"
                End Select

                For Each s In pCmb.Items
                    If target = CType(s, String) Then
                        pCmb.SelectedIndex = idx
                        Exit For
                    End If
                    idx += 1
                Next

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Searches depth first, testing c itself, then each child in order before its descendants,
        ''' and returns the first control whose Name equals pName, or Nothing. The = comparison is
        ''' case-sensitive under VB's default binary comparison.
        ''' </summary>
        Public Function getControlByName(ByVal c As Control, ByVal pName As String) As Control

            Dim rtn As Control = Nothing

            Try
                If c.Name = pName Then
                    Return c
                End If

                For Each ctl As Control In c.Controls
                    If ctl.Name = pName Then
                        Return ctl
                    Else
                        If ctl.HasChildren Then
                            rtn = getControlByName(ctl, pName)
                            If rtn IsNot Nothing Then
                                Return rtn
                            End If
                        End If
                    End If
                Next

                Return Nothing

            Catch et7ex As et7Exception
                Throw et7ex
            Catch ex As Exception
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' On Ctrl+F5, opens frmRefreshAcrobat as a modal dialog when either PDF preview or PDF
        ''' print is set to the Standard program. The Using block disposes the dialog once it
        ''' closes. Errors are ignored.
        ''' </summary>
        Public Sub refreshAcrobat(ByVal e As KeyEventArgs)

            Try
                If e.Control AndAlso e.KeyCode = Keys.F5 Then
                    If getUsingProgram(focus.config.clsConfig.PDF_OUTPUT_MODE.Preview, Nothing) = modConst.USING_PROGRAMS.Standard OrElse _
                    getUsingProgram(focus.config.clsConfig.PDF_OUTPUT_MODE.Print, Nothing) = modConst.USING_PROGRAMS.Standard Then
                        Using f As New frmRefreshAcrobat()
                            f.ShowDialog()
                        End Using
                    End If
                End If

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Adds the removed row count to the running total in clearedListViewItems. Once that total
        ''' passes 1000, for example 600 and then 500 for 1100, it waits for pending finalizers and
        ''' resets the total to 0. GC.WaitForPendingFinalizers only blocks until the finalizers
        ''' already queued have run; it does not start a collection.
        ''' </summary>
        Public Sub clearListViewItems(ByVal pList As ListView)
            Try
                clearedListViewItems += pList.Items.Count
                pList.Items.Clear()
                If clearedListViewItems > 1000 Then
                    GC.WaitForPendingFinalizers()
                    clearedListViewItems = 0
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Sub resizeListViewHeader(ByVal pList As ListView)
            ' HeaderSize fits each column to its header text, and WinForms stretches the last
            ' column to fill the remaining width.
            pList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        End Sub

        Public Sub initializeProgressBar(ByVal pBar As System.Windows.Forms.ProgressBar, _
                                         ByVal pMaximum As Integer, _
                                         Optional ByVal pAllowDoEvents As Boolean = True)

            Try
                ' Value is reset before Maximum is changed, so a new maximum below the old value
                ' is accepted. A negative maximum raises an error that is ignored, leaving the bar
                ' at 0 with its old maximum.
                pBar.Value = 0
                pBar.Maximum = pMaximum
                If pAllowDoEvents Then
                    ' DoEvents lets the bar repaint before a long loop on the UI thread starts.
                    Application.DoEvents()
                End If
            Catch ex As Exception

            End Try

        End Sub

        Public Sub incrementProgressBar(ByVal pBar As System.Windows.Forms.ProgressBar, _
                                         Optional ByVal pAllowdoEvents As Boolean = True)

            Try
                ' The value stops at Maximum, so surplus calls are harmless: with Maximum 10 and
                ' Value 10 it stays 10.
                If pBar.Value + 1 > pBar.Maximum Then
                    pBar.Value = pBar.Maximum
                Else
                    pBar.Increment(1)
                End If
                If pAllowdoEvents Then
                    Application.DoEvents()
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Appends pMsg as a new line, then moves the caret to the end and scrolls there so the
        ''' latest line is in view. The whole Text is reassigned on each call. Errors are ignored.
        ''' </summary>
        Public Sub showLog(ByVal pLog As TextBox, ByVal pMsg As String)
            Try
                pLog.Focus()
                pLog.Text = pLog.Text & pMsg & vbNewLine
                pLog.SelectionStart = pLog.Text.Length
                pLog.ScrollToCaret()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the progress bar helpers, DoEvents is off unless asked for, so the new text may
        ''' not be drawn until the UI thread is free.
        ''' </summary>
        Public Sub showStatusMessage(ByVal pMsg As String, _
                                     ByVal pLabel As System.Windows.Forms.ToolStripStatusLabel, _
                                     Optional ByVal pAllowEvents As Boolean = False)
            Try
                pLabel.Text = pMsg
                If pAllowEvents Then
                    Application.DoEvents()
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
