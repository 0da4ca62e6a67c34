Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Xunit
Imports drabeTia
Imports drabeTia.dbItems
Imports ComparerMode = drabeTia.ListViewItemComparer.ComparerMode

''' <summary>
''' drabeTia, the library of controls and helpers: its controls on a form under Xvfb, its database
''' helpers on a SQLite file through the stand-ins, its registry, file and message utilities.
''' </summary>
Public Class drabeTiaTests

    ''' <summary>
    ''' Passed as the third argument of each systemInfoItem here and, prefixed with Software\, set
    ''' as the util registry root, so the registry values these tests write share one subkey.
    ''' </summary>
    Private Const PRODUCT As String = "drabeTiaTests"

    ''' <summary>Raises a control's protected On.../Process... method, as its own input does.</summary>
    Private Shared Function raise(ByVal pTarget As Object, ByVal pMethod As String, ByVal pArg As Object) As Object
        ' Finds a non-public instance method by name whose single parameter matches pArg's runtime
        ' type, then invokes it on pTarget; pArg must not be Nothing, because its type chooses the
        ' overload, and a name with no match leaves Nothing to invoke.
        Return pTarget.GetType().GetMethod(pMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {pArg.GetType()}, Nothing).Invoke(pTarget, {pArg})
    End Function

    Private Shared Function rowText(ByVal pList As ListView) As String
        ' Joins the first-column text of each row in the current Items order, so the string shows
        ' exactly how sorting and moving rearranged the rows.
        Return String.Join(" ", pList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    ' 5. 一覧: 列の比較モードで整列、全チェック、バッチ中は通知なし、行の移動、行の色
    <Fact>
    Public Sub ListViewSortsChecksMovesAndColoursRows()
        Using vForm As New Form
            ' CheckBoxes must be on: setAllCheck and the checked-row move below act on checked
            ' items.
            Dim vList As New lsListView With {.CheckBoxes = True, .Dock = DockStyle.Fill}
            Dim vChanged As Integer = 0
            vList.Columns.Add("name")
            vList.Columns.Add("score")
            ' Scores are chosen so text order ("10", "100", "9") differs from number order (9, 10,
            ' 100).
            For Each vRow As String In {"b,10", "a,9", "c,100"}
                vList.Items.Add(New ListViewItem(vRow.Split(","c)))
            Next
            ' One mode per column: column 0 compares as text, column 1 as integers.
            vList.lvSorter = New ListViewItemComparer With {.ColumnModes = {ComparerMode.String, ComparerMode.Integer}}
            ' Counts selection-change notifications; it should reach 1 after setAllCheck and 2
            ' after the batch.
            AddHandler vList.lsSelectedItemsChanged, Sub(s, e) vChanged += 1
            vForm.Controls.Add(vList)
            vForm.Show()

            ' The first click on column 1 sorts ascending by integer: a(9), b(10), c(100).
            raise(vList, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal("a b c", rowText(vList))
            ' A second click on the same column reverses the order to descending.
            raise(vList, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal("c b a", rowText(vList))
            ' The later steps check the order the moves produce, so the sorter is removed before
            ' them.
            vList.lvSorter = Nothing

            ' Checking every row also makes getSelectedItems return all three, and the whole
            ' operation raises the notification only once.
            vList.setAllCheck(True)
            Assert.Equal(3, vList.getSelectedItems().Count)
            Assert.Equal(1, vChanged)
            vList.setAllCheck(False)

            ' While the batch flag is set, selecting a row raises no notification; releasing the
            ' flag raises one, which takes the count from 1 to 2.
            vList.setBatchRunning()
            vList.Items(2).Selected = True
            vList.releaseBatchRunning()
            Assert.Equal(2, vChanged)
            Assert.Same(vList.Items(2), vList.getSelectedItem())

            ' From "c b a" with row 2 ("a") selected, one move up gives "c a b". A second move
            ' puts "a" at the top, so the Up button is returned disabled.
            vList.moveListViewItem(lsListView.ListViewMoveDirection.Up)
            Assert.Equal("c a b", rowText(vList))
            vList.moveListViewItem(lsListView.ListViewMoveDirection.Up)
            Assert.Equal("a c b", rowText(vList))
            Assert.False(vList.setUpDownButtonEnabled(New Button, lsListView.ListViewMoveDirection.Up).Enabled)
            vList.moveListViewItem(lsListView.ListViewMoveDirection.Down)
            Assert.Equal("c a b", rowText(vList))
            ' チェック行が対象のとき、選択もされたチェック行も一緒に動く
            vList.Items(1).Checked = True
            vList.Items(2).Checked = True
            ' Rows "a" (index 1) and "b" (index 2) are checked and each shifts up by one, which
            ' pushes "c" to the bottom: "c a b" becomes "a b c".
            vList.moveListViewItem(lsListView.ListViewMoveDirection.Up)
            Assert.Equal("a b c", rowText(vList))

            ' Each row's ForeColor is set to the entry's first colour before the selection
            ' changes; the asserts then read how selected and unselected rows are painted.
            vList.ColorLineData = colorLineItem.registColorData(Nothing, New colorLineItem(Color.Black, Color.White, Color.Yellow, Color.Navy))
            For Each vItem As ListViewItem In vList.Items
                vItem.ForeColor = Color.Black
            Next
            vList.Items(0).Selected = False
            vList.Items(2).Selected = True
            ' The selected row takes the entry's fourth colour as its background and its third as
            ' its text colour, while an unselected row keeps the second colour as its background.
            Assert.Equal(Color.Navy, vList.Items(2).BackColor)
            Assert.Equal(Color.Yellow, vList.Items(2).ForeColor)
            Assert.Equal(Color.White, vList.Items(0).BackColor)
        End Using
    End Sub

    ' 比較モード (String/Integer/DateTime/Long/TagInteger)、昇順・降順・None、列ごとのモード、同じ列での反転
    <Fact>
    Public Sub ComparerOrdersByModeOrderAndColumn()
        ' Columns: text, number, date, a value beyond the Int32 range, and a number followed by
        ' text; the Tags hold 2 and 10 for TagInteger.
        Dim vX As New ListViewItem({"b", "10", "2024/01/02", "3000000000", "2組"}) With {.Tag = 2}
        Dim vY As New ListViewItem({"a", "9", "2023/12/31", "2", "10組"}) With {.Tag = 10}
        Dim vC As New ListViewItemComparer(0, SortOrder.Ascending, ComparerMode.String)

        ' In String mode on column 0, "b" against "a" gives 1.
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Column = 1
        Assert.Equal(SortOrder.Ascending, vC.Order)
        ' Still in String mode, "10" against "9" compares by the first character, "1" before "9",
        ' so it gives -1.
        Assert.Equal(-1, vC.Compare(vX, vY))
        vC.Mode = ComparerMode.Integer
        ' In Integer mode the same cells compare as 10 > 9, which gives 1.
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Column = 2
        vC.Mode = ComparerMode.DateTime
        ' In DateTime mode the first item holds the later date, which gives 1.
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Column = 3
        vC.Mode = ComparerMode.Long
        ' In Long mode, 3000000000 (too large for Int32) against 2 gives 1.
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Mode = ComparerMode.TagInteger
        ' TagInteger ignores the cell text and compares the Tags: 2 < 10, which gives -1.
        Assert.Equal(-1, vC.Compare(vX, vY))

        vC.Order = SortOrder.Descending
        ' Descending flips the sign of the same comparison, from -1 to 1.
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Column = 3
        ' Setting Column to the column already in use reverses the order, so Descending becomes
        ' Ascending.
        Assert.Equal(SortOrder.Ascending, vC.Order)
        vC.Order = SortOrder.None
        vC.Column = 3
        ' With Order None, choosing the same column again leaves None, and Compare returns 0, so a
        ' sort keeps the rows as they are.
        Assert.Equal(SortOrder.None, vC.Order)
        Assert.Equal(0, vC.Compare(vX, vY))

        ' ColumnModes sets a mode for each column instead of one Mode: column 1 compares 10 > 9
        ' and column 0 compares "b" > "a", and both give 1.
        vC = New ListViewItemComparer With {.ColumnModes = {ComparerMode.String, ComparerMode.Integer}}
        vC.Column = 1
        Assert.Equal(1, vC.Compare(vX, vY))
        vC.Column = 0
        Assert.Equal(1, vC.Compare(vX, vY))

        ' focus の比較 (NumberText) は基底の -2 を受けて自分で比べる
        Dim vFocus As New focus.forms.ListViewItemComparer With {.Mode = ComparerMode.NumberText}
        vFocus.Column = 4
        ' Column 4 holds "2組" and "10組"; comparing the leading numbers 2 < 10 gives -1, whereas
        ' text order would give 1.
        Assert.Equal(-1, vFocus.Compare(vX, vY))
    End Sub

    ' 6. 入力・ボタン: Enter で次へ、必須色、ホバー画像、反転色、全選択・全解除、参照ダイアログ、グリッドの Enter、ツールチップ
    <Fact>
    Public Sub InputAndButtonControlsAnswerKeysMouseAndDialogs()
        ' The dialog is preset to this file name, so accepting it must copy the path into vPath.
        Dim vFile As String = Path.Combine(testEnv.SystemDrive(), "refer.txt")
        File.WriteAllText(vFile, "")
        Using vForm As New Form, vLeave As New Bitmap(8, 8), vOver As New Bitmap(8, 8)
            Dim vText As New lsTextBox With {.Text = "abc", .IsFocusNextByEnter = True, .IsInputRequired = True}
            Dim vNum As New lsNumericUpDown With {.Value = 12, .IsFocusNextByEnter = True}
            Dim vImage As New lsImageButton With {.lsLeavedImage = vLeave, .lsMouseOverImage = vOver}
            Dim vFlat As New lsFlatButton With {.ForeColor = Color.Black}
            Dim vList As New lsListView With {.CheckBoxes = True}
            Dim vAll As New lsSelectAllButton With {.ListView = vList}
            Dim vPath As New TextBox
            Dim vRefer As New lsReferButton With {.TextBox = vPath, .Dialog = New OpenFileDialog With {.FileName = vFile}}
            ' Enter moves one cell right and, past the last column, wraps to the first cell of the
            ' next row.
            Dim vGrid As New lsDataGridView With {.EnterDirection = lsDataGridView.ENTER_DIRECTION.Right, .CursorRoll = lsDataGridView.CURSOR_ROLL.NextLine, .AllowUserToAddRows = False}
            Dim vStatus As New ToolStripStatusLabel
            Dim vTip As New lsToolTip With {.StatusLabel = vStatus}
            ' The flat button's hover text colour asserted below is this colour with each channel
            ' subtracted from 255: 255-30=225, 255-144=111, 255-255=0.
            vFlat.FlatAppearance.MouseOverBackColor = Color.FromArgb(255, 30, 144, 255)
            vList.Items.AddRange({New ListViewItem("1"), New ListViewItem("2")})
            vGrid.Columns.Add("a", "a")
            vGrid.Columns.Add("b", "b")
            ' Two rows, with no new-row line, give the wrap from the last column somewhere to go.
            vGrid.Rows.Add(2)
            vTip.SetToolTip(vAll, "全部選びます")
            vForm.Controls.AddRange({vText, vNum, vImage, vFlat, vList, vAll, vPath, vRefer, vGrid})
            vForm.Show()

            ' A required box shows MistyRose even while it holds text.
            Assert.Equal(Color.MistyRose, vText.BackColor)
            vText.Select()
            Assert.Equal("abc", vText.SelectedText)
            ' Enter moves the focus to the next control in the order they were added: vText, then
            ' vNum, then vImage.
            raise(vText, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Same(vNum, vForm.ActiveControl)
            raise(vNum, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Same(vImage, vForm.ActiveControl)

            ' Once vImage holds the focus it shows the mouse-over image; leaving and entering then
            ' switch between the two images.
            Assert.Same(vOver, vImage.Image)
            raise(vImage, "OnMouseLeave", EventArgs.Empty)
            Assert.Same(vLeave, vImage.Image)
            raise(vImage, "OnMouseEnter", EventArgs.Empty)
            Assert.Same(vOver, vImage.Image)

            raise(vFlat, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal(Color.FromArgb(255, 225, 111, 0), vFlat.ForeColor)
            raise(vFlat, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Color.Black, vFlat.ForeColor)

            ' In its default mode the button checks every row; in AllClear mode it unchecks them.
            vAll.PerformClick()
            Assert.Equal(2, vList.CheckedItems.Count)
            vAll.ClickMode = lsSelectAllButton.CLICK_MODE.AllClear
            vAll.PerformClick()
            Assert.Equal(0, vList.CheckedItems.Count)

            ' ファイル選択ダイアログは既定のボタン (開く) で答える
            Dim vAnswer As EventHandler = Sub(s, e)
                                              ' Idle fires while the modal dialog's loop is
                                              ' running; ToArray copies the open forms first, so
                                              ' closing a dialog does not change the collection
                                              ' during the loop.
                                              For Each vDialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.AcceptButton IsNot Nothing).ToArray()
                                                  vDialog.AcceptButton.PerformClick()
                                              Next
                                          End Sub
            ' The handler is attached only around this click, so no other dialog in the test gets
            ' answered.
            AddHandler Application.Idle, vAnswer
            vRefer.PerformClick()
            RemoveHandler Application.Idle, vAnswer
            Assert.Equal(vFile, vPath.Text)

            vGrid.CurrentCell = vGrid(0, 0)
            ' Starting at column 0, row 0, Enter gives (1,0); a second Enter at the last column
            ' wraps to (0,1). The Point is (column, row).
            raise(vGrid, "ProcessDialogKey", Keys.Enter)
            Assert.Equal(New Point(1, 0), vGrid.CurrentCellAddress)
            raise(vGrid, "ProcessDialogKey", Keys.Enter)
            Assert.Equal(New Point(0, 1), vGrid.CurrentCellAddress)

            vTip.Show("全部選びます", vAll)
            ' The tooltip text is also written to the status label it is given.
            Assert.Equal("全部選びます", vStatus.Text)
        End Using
    End Sub

    ''' <summary>A schema update as a caller hands it to Connect: makes the table it needs.</summary>
    Private Class createItemTable
        Inherits dbModifies.dbModifyBase

        Public Overrides Sub Execute(ByVal pConn As Common.DbConnection)
            ' After Connect runs this update, the m_item table exists for the inserts below.
            dbItem.executeSQL(pConn, "CREATE TABLE m_item (code INTEGER, name TEXT)")
        End Sub
    End Class

    ' 7. データベース: 接続 (スキーマ更新つき)、パラメータつきの読み込み、ロールバック、SQL Server 版も同じ SQLite で
    <Fact>
    Public Sub DatabaseHelpersConnectReadWithParametersAndRollBack()
        Dim vPath As String = Path.Combine(testEnv.SystemDrive(), "drabe.db")
        ' An empty file gives Connect a new database with no tables.
        File.WriteAllBytes(vPath, {})

        Dim vConn = ole.oleDbItem.Connect(Nothing, vPath, "", "drabeTia", New ArrayList From {New createItemTable})
        Dim vDb As New ole.oleDbItem(Nothing, Nothing, Nothing) With {.Conn = vConn}
        For Each vName As String In {"国語", "数学", "理科"}
            ' Each code is the current row count plus 1, so the three names get codes 1, 2 and 3;
            ' the "?" markers are positional, so @code must come before @name in the list.
            Dim vParams As ArrayList = ole.oleDbItem.setDbParameter(New ArrayList, "@code", dbItem.getRecordCount(vConn, "m_item") + 1)
            dbItem.executeSQL(vConn, "INSERT INTO m_item (code, name) VALUES (?, ?)", ole.oleDbItem.setDbParameter(vParams, "@name", vName))
        Next

        Dim vFrom As ArrayList = ole.oleDbItem.setDbParameter(New ArrayList, "@code", 2)
        ' Codes 2 and 3 satisfy code >= 2, which gives two rows.
        Assert.Equal(2, ole.oleDbItem.getAllData(vDb, New ole.oleTableItem, "SELECT code, name FROM m_item WHERE code >= ?", vFrom).Count)
        Dim vDr = vDb.getDataReader(vConn, "SELECT code, name FROM m_item WHERE code = ?", ole.oleDbItem.setDbParameter(New ArrayList, "@code", 2))
        Assert.True(vDr.Read())
        Assert.Equal(2, dbItem.getIntField(vDr, "code", False))
        Assert.Equal("数学", dbItem.getStringField(vDr, "name", False))
        ' 無い列は本物の OleDb と同じくエラー: Null の既定値にはならない
        Assert.Contains("no_column", Assert.Throws(Of Exception)(Function() dbItem.getIntField(vDr, "no_column", True)).Message)
        ' The reader is closed before the connection is used again for the transaction.
        dbItem.DestroyDB(vDr)

        Dim vTr = vConn.BeginTransaction()
        dbItem.executeSQL(vConn, "DELETE FROM m_item WHERE code = ?", ole.oleDbItem.setDbParameter(New ArrayList, "@code", 1), vTr)
        ' A command on a connection with an open transaction must take part in it, so the count
        ' passes vTr and sees 2 rows.
        Assert.Equal(2, dbItem.getRecordCount(vConn, "m_item", pTr:=vTr))
        ole.oleDbItem.rollbackTransaction(vTr)
        ' After the rollback the deleted row is back, giving 3 rows.
        Assert.Equal(3, dbItem.getRecordCount(vConn, "m_item"))
        dbItem.Disconnect(vConn)

        Dim vSql As New sql.sqlDbItem(Nothing, Nothing, Nothing)
        ' The SQL Server helper opens the same file; its queries use named @code markers instead
        ' of "?".
        vSql.Conn = vSql.Connect(Nothing, vPath, "sa", "", "drabe", "drabeTia")
        ' Only code 2 is excluded, which leaves two of the three rows.
        Dim vRows As ArrayList = sql.sqlDbItem.getAllData(vSql, New sql.sqlTableItem, "SELECT name FROM m_item WHERE code <> @code", sql.sqlDbItem.setDbParameter(New ArrayList, "@code", 2))
        Assert.Equal(2, vRows.Count)
        Dim vSqlDr = vSql.getDataReader(vSql.Conn, "SELECT name FROM m_item WHERE code = @code", sql.sqlDbItem.setDbParameter(New ArrayList, "@code", 3))
        Assert.True(vSqlDr.Read())
        Assert.Equal("理科", dbItem.getStringField(vSqlDr, "name", False))
        dbItem.DestroyDB(vSqlDr)
        dbItem.Disconnect(vSql.Conn)
    End Sub

    ' 7. frmUtil: 画面の位置と大きさ・パネルをレジストリに保存して復元、テーマ、画面クリア、状態表示、ログ出力
    <Fact>
    Public Sub FrmUtilKeepsFormBoundsInRegistryAndClearsControls()
        Dim vSys As New systemInfoItem("frmUtil", "drabe", PRODUCT, "1.0", "", "", Nothing, "")
        Dim vTheme As New ole.themeItem(1, "blue", Color.LightBlue.ToArgb, 0, 0, 0, 14, False)
        Dim vUtil As New ole.frmUtil("General", "Forms", Nothing, vTheme, vSys, 1000)
        ' The watcher records any message box; none may appear while the bounds are stored.
        Using vSaved As New Form With {.Name = "frmDrabe", .StartPosition = FormStartPosition.Manual}, vWatcher As New dialogWatcher
            vSaved.Controls.Add(New Panel With {.Name = "pnlLeft", .Width = 120})
            vSaved.Show()
            vSaved.SetBounds(30, 40, 320, 240)
            ' Closing stores the bounds and panel width under the form's Name; the next form with
            ' the same Name reads them back.
            Assert.True(vUtil.FinalizeForm(vSaved, New FormClosingEventArgs(CloseReason.None, False)))
            Assert.False(vUtil.FinalizeForm(vSaved, New FormClosingEventArgs(CloseReason.UserClosing, False)))
            Assert.Empty(vWatcher.Messages)
        End Using

        ' Same Name as the saved form, so InitializeForm finds its stored values.
        Using vForm As New Form With {.Name = "frmDrabe", .StartPosition = FormStartPosition.Manual}
            Dim vPanel As New Panel With {.Name = "pnlLeft", .Width = 50}
            Dim vList As New lsListView
            Dim vText As New lsTextBox With {.Text = "x"}
            Dim vLog As New TextBox With {.Multiline = True}
            Dim vCombo As New ComboBox
            vCombo.Items.AddRange({"a", "b"})
            vCombo.SelectedIndex = 1
            vPanel.Controls.AddRange({vText, vCombo})
            vForm.Controls.AddRange({vPanel, vList, vLog})
            vForm.Show()
            vUtil.InitializeForm(Nothing, "", vForm, "一覧")
            Assert.Equal(New Rectangle(30, 40, 320, 240), vForm.Bounds)
            ' The stored panel width of 120 replaces the 50 set here.
            Assert.Equal(120, vPanel.Width)
            ' The title is built as 【caption】 followed by the product and version given to
            ' systemInfoItem.
            Assert.Equal("【一覧】 drabe 1.0", vForm.Text)
            ' The theme's background colour and font size of 14 are applied to the form and to the
            ' list.
            Assert.Equal(Color.LightBlue.ToArgb, vForm.BackColor.ToArgb)
            Assert.Equal(14, CInt(vList.Font.Size))
            Assert.False(vList.GridLines)

            ' Clearing reaches controls inside the panel: text boxes are emptied and combos go
            ' back to index 0.
            vUtil.ClearControls(vForm)
            Assert.Equal("", vText.Text)
            Assert.Equal(0, vCombo.SelectedIndex)
            frmUtil.outputLogToText(vLog, "一行目")
            frmUtil.outputLogToText(vLog, "二行目")
            ' Lines are joined by CRLF, with none after the last line.
            Assert.Equal("一行目" & vbCrLf & "二行目", vLog.Text)
        End Using

        Using vStrip As New StatusStrip
            Dim vLabel As New ToolStripStatusLabel
            Dim vBar As New ToolStripProgressBar
            vStrip.Items.AddRange({vLabel, vBar})
            frmUtil.showStatusMessage("読込中", vLabel)
            frmUtil.InitialProgress(10, vBar, 4)
            frmUtil.IncrementProgress(vBar)
            frmUtil.IncrementProgress(vBar)
            frmUtil.IncrementProgress(vBar)
            Assert.Equal("読込中", vLabel.Text)
            Assert.Equal(10, vBar.Value)
        End Using
    End Sub

    ''' <summary>A CSV export as a caller writes it: the body hook.</summary>
    Private Class itemCsv
        Inherits csvExportItem

        Protected Overrides Sub ExportBody(ByVal pSw As StreamWriter)
            ' Export writes whatever this hook writes; the file is read back as Shift_JIS.
            pSw.WriteLine("1,国語")
        End Sub
    End Class

    ' 8. ユーティリティ: パス、プロセス、待機画面、文字列、レジストリ、印刷待ち、ログ、CSV、文字置換、コード付きメッセージ
    <Fact>
    Public Sub UtilitiesWriteReadAndShowWhatTheySay()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vFolder As String = Path.Combine(vDrive, "drabeutil")
        Dim vSjis As Encoding = Encoding.GetEncoding("Shift_JIS")
        ' MdbFolder is relative, so reading it back gives the path under the system drive.
        Dim vUtil As New util With {.MdbFolder = "drabeutil", .MdbFileName = "d.mdb", .SoundFolder = "sound", .TempFolder = "work", .RegistoryRoot = "Software\" & PRODUCT}
        Directory.CreateDirectory(Path.Combine(vFolder, "sound"))
        Directory.CreateDirectory(Path.Combine(vFolder, "work"))
        File.WriteAllText(Path.Combine(vFolder, "d.mdb"), "")
        ' A lock file in the sound folder is what makes isSystemLocked return True.
        File.WriteAllText(Path.Combine(vFolder, "sound", util.LOCK_FILE_NAME), "")
        File.WriteAllText(Path.Combine(vFolder, "work", "w.tmp"), "")

        Assert.Equal(vDrive & "\drabeutil", vUtil.MdbFolder)
        Assert.True(File.Exists(vUtil.getMdbPath()))
        ' 絶対パスのデータベースフォルダにはドライブを付けない
        vUtil.MdbFolder = vFolder
        Assert.Equal(Path.Combine(vFolder, "d.mdb"), vUtil.getMdbPath())
        ' 音源・作業フォルダも相対のデータベースフォルダをドライブの下に解く
        Assert.True(vUtil.isSystemLocked())
        vUtil.deleteTemporaryFiles(Nothing)
        Assert.False(File.Exists(Path.Combine(vFolder, "work", "w.tmp")))
        ' /bin/false exits with 1, and a program that does not exist returns -2.
        Assert.Equal(1, util.getProcessExitCode("/bin/false", ""))
        Assert.Equal(-2, util.getProcessExitCode(Path.Combine(vFolder, "none"), ""))
        ' Mono は窓マネージャ (_NET_ACTIVE_WINDOW) なしでは Activated を出さない: 待機画面の有効化はここで起こす
        Dim vActivate As EventHandler = Sub(s, e)
                                            For Each vWait As frmWait In Application.OpenForms.OfType(Of frmWait).ToArray()
                                                ' Every open wait window is activated again on each
                                                ' idle pass until the handler is removed.
                                                raise(vWait, "OnActivated", EventArgs.Empty)
                                            Next
                                        End Sub
        Using vForm As New Form
            vForm.Show()
            AddHandler Application.Idle, vActivate
            ' The exit code comes through the wait window unchanged, and the owner form is still
            ' visible afterwards.
            Assert.Equal(1, vUtil.getProcessExitCodeWithWaitWindow("/bin/false", "", vForm, Nothing))
            RemoveHandler Application.Idle, vActivate
            Assert.True(vForm.Visible)
        End Using
        Assert.True(util.isSingleByteCharacters("abc"))
        Assert.False(util.isSingleByteCharacters("国語"))
        ' Quotes are removed, and a comma inside a quoted field stays part of that field.
        Assert.Equal({"a", "b,c"}, util.SplitByComma("""a"",""b,c""", True))
        ' Keeps the first 5 characters and appends the suffix.
        Assert.Equal("ABCDE...", util.getSubStringText("ABCDEFG", 5, "..."))
        ' 切り捨ては 10 進で: 2 進の誤差で 1 つ下にならない
        Assert.Equal(0.29, util.ToRoundDown(0.29, 2))
        Assert.Equal(4.35, util.ToRoundDown(4.35, 2))
        Using vKey = vUtil.getRegistoryKey("Work")
            vKey.SetValue("Name", "drabe")
        End Using
        ' The key is opened a second time, so the value must have been saved, not just cached.
        Using vKey = vUtil.getRegistoryKey("Work")
            Assert.Equal("drabe", vKey.GetValue("Name"))
        End Using
        vUtil.watchPrintJob("drabe.pdf", 0)

        Dim vSys As New systemInfoItem("util", "drabe", PRODUCT, "1.0", "", "", Nothing, "")
        vSys.setRegistryData("Work", "Count", 5)
        Assert.Equal(5, vSys.getRegistryData("Work", "Count", 0))

        ' YYYYMMDD in the name is replaced by the current date in yyyyMMdd form, as the path below
        ' rebuilds it.
        Using vLog As New logCtrl(vFolder, "drabe_YYYYMMDD.log")
            vLog.Write(logCtrl.LOG_ALIGN.Warning, "書き込み")
        End Using
        Dim vLogFile As String = Path.Combine(vFolder, "drabe_" & Now.ToString("yyyyMMdd") & ".log")
        ' The Warning level writes its ■警告■ mark before the text.
        Assert.Contains("■警告■ 書き込み", File.ReadAllText(vLogFile, vSjis))

        Dim vCsv As New itemCsv With {.FileName = Path.Combine(vFolder, "items.csv")}
        vCsv.Export()
        Assert.Equal("1,国語" & Environment.NewLine, File.ReadAllText(vCsv.FileName, vSjis))

        Dim vTrans As New utils.transCharCtrl
        Dim vCoded As String = vTrans.EncryptoDecrypto(utils.transCharCtrl.ENCRYPTO_MODE.Encrypto, "0A1b")
        Assert.Equal("XCHb", vCoded)
        ' Decrypting the encrypted text gives back the original input.
        Assert.Equal("0A1b", vTrans.EncryptoDecrypto(utils.transCharCtrl.ENCRYPTO_MODE.Decrypto, vCoded))

        ' Message texts are looked up by code in the test assembly's resources.
        Dim vMsg As New appException(vSys, New Resources.ResourceManager("tests.drabeTiaMessages", GetType(drabeTiaTests).Assembly))
        Dim vSupport As New supportItem With {.Name = "サポート窓口", .Tel = "000-0000"}
        Using vLog As New logCtrl(vFolder, "message.log"), vWatcher As New dialogWatcher
            vMsg.LogItem = vLog
            ' E012 appears as <<E-012>>, the replacement text fills the file name into the
            ' message, and the support details are added after the fixed lines.
            Assert.Equal(DialogResult.OK, vMsg.showMessage("E012", MessageBoxIcon.Error, MessageBoxButtons.OK, vMsg, pReplaceMessage:="d.mdb", pSupportInfo:=vSupport))
            Dim vWarning As New appException("W005", MessageBoxIcon.Warning, MessageBoxButtons.OK, vMsg)
            vWarning.showMessage()
            Assert.Equal(2, vWatcher.Messages.Count)
            Assert.StartsWith("<<E-012>>" & vbCrLf & "d.mdb を読めません。" & vbCrLf & "確認してください。" & vbCrLf & "このメッセージの内容を控えたうえ、サポート窓口までご連絡ください。", vWatcher.Messages(0))
            Assert.Contains("000-0000", vWatcher.Messages(0))
            Assert.Equal("<<W-005>>" & vbCrLf & "保存しました。", vWatcher.Messages(1))
        End Using
        ' The error message is also written to the log with the ■障害■ mark and its code.
        Assert.Contains("■障害■ E-012 <<E-012>>", File.ReadAllText(Path.Combine(vFolder, "message.log"), vSjis))
    End Sub

End Class
