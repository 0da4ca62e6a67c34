Imports System.IO
Imports drabeTia
Imports drabeTia.dbItems
Imports ComparerMode = drabeTia.ListViewItemComparer.ComparerMode

''' <summary>
''' drabeTia used as a caller uses it: the rows of a small SQLite file that the example makes, read
''' through oleDbItem into an lsListView that sorts by the clicked column (ListViewItemComparer), an
''' lsTextBox for the lowest code to read, and lsSelectAllButtons that tick or clear every row.
''' </summary>
Public Class frmExample
    Inherits Form

    ''' <summary>
    ''' Starts at 1, so the read on Load lists codes from 1 up, which is every sample row.
    ''' </summary>
    Private ReadOnly txtFrom As New lsTextBox With {.Location = New Point(90, 12), .Width = 60, .Text = "1", .IsInputRequired = True, .IsFocusNextByEnter = True}
    Private ReadOnly btnRead As New Button With {.Location = New Point(160, 10), .Text = "読込"}
    Private ReadOnly btnAll As New lsSelectAllButton With {.Location = New Point(250, 10), .Text = "全選択"}
    Private ReadOnly btnClear As New lsSelectAllButton With {.Location = New Point(330, 10), .Text = "全解除", .ClickMode = lsSelectAllButton.CLICK_MODE.AllClear}
    Private ReadOnly lvItems As New lsListView With {.Location = New Point(12, 45), .Size = New Size(400, 200), .CheckBoxes = True}
    Private ReadOnly lblStatus As New Label With {.Location = New Point(12, 252), .AutoSize = True}

    Public Sub New()
        Text = "drabeTia example"
        ClientSize = New Size(424, 275)
        lvItems.Columns.Add("コード", 60)
        lvItems.Columns.Add("名前", 160)
        lvItems.Columns.Add("更新日", 120)
        ' 列ごとの比較モード: 見出しのクリックでその列を整列し、同じ列をもう一度で昇順・降順が入れ替わる
        lvItems.lvSorter = New ListViewItemComparer With {.ColumnModes = {ComparerMode.Integer, ComparerMode.String, ComparerMode.DateTime}}
        btnAll.ListView = lvItems
        btnClear.ListView = lvItems
        Controls.AddRange({New Label With {.Location = New Point(12, 15), .Text = "コード以上", .AutoSize = True}, txtFrom, btnRead, btnAll, btnClear, lvItems, lblStatus})
        ' Load and the 読込 button share readItems, so the list is filled when the form opens and
        ' refilled from the current lowest code on each click.
        AddHandler Load, AddressOf readItems
        AddHandler btnRead.Click, AddressOf readItems
        AddHandler lvItems.lsSelectedItemsChanged, AddressOf showStatus
    End Sub

    ' 例のデータベース (空のファイルは空の SQLite データベース) がなければ作り、指定コード以上の行を読む
    Private Sub readItems(ByVal sender As Object, ByVal e As EventArgs)
        Dim vPath As String = Path.Combine(Application.StartupPath, "drabeTiaExample.db")
        ' Taken before the file is written, so only the run that creates the file makes the table
        ' and its rows; later runs read what is already there.
        Dim vIsNew As Boolean = Not File.Exists(vPath)
        If vIsNew Then File.WriteAllBytes(vPath, {})

        Dim vConn = ole.oleDbItem.Connect(Nothing, vPath, "", Text)
        Try
            If vIsNew Then
                dbItem.executeSQL(vConn, "CREATE TABLE m_item (code INTEGER, name TEXT, updated DATETIME)")
                ' The rows go in out of code order (3, 1, 12, 2); a click on the コード header sorts
                ' them as integers to 1, 2, 3, 12, where text order would give 1, 12, 2, 3.
                For Each vRow As Object() In {New Object() {3, "理科", #2024-04-01#}, New Object() {1, "国語", #2024-06-15#}, New Object() {12, "英語", #2023-12-20#}, New Object() {2, "数学", #2024-05-10#}}
                    ' Values for ? placeholders are bound by position, so the setDbParameter calls
                    ' follow the column order of the INSERT; the third call adds @updated and also
                    ' hands the whole list to executeSQL.
                    Dim vParams As ArrayList = ole.oleDbItem.setDbParameter(New ArrayList, "@code", vRow(0))
                    ole.oleDbItem.setDbParameter(vParams, "@name", vRow(1))
                    dbItem.executeSQL(vConn, "INSERT INTO m_item (code, name, updated) VALUES (?, ?, ?)", ole.oleDbItem.setDbParameter(vParams, "@updated", vRow(2)))
                Next
            End If

            Dim vDb As New ole.oleDbItem(Nothing, Nothing, Nothing) With {.Conn = vConn}
            ' Val reads the leading number of the text: empty or non-numeric text gives 0 and
            ' lists every row, and 3.6 becomes 4 after CInt, listing only code 12.
            Dim vDr = vDb.getDataReader(vConn, "SELECT code, name, updated FROM m_item WHERE code >= ?", ole.oleDbItem.setDbParameter(New ArrayList, "@code", CInt(Val(txtFrom.Text))))
            ' Cleared first, so a second read replaces the rows instead of adding to them.
            lvItems.Items.Clear()
            Do While vDr.Read()
                lvItems.Items.Add(New ListViewItem({dbItem.getIntField(vDr, "code", False).ToString(), dbItem.getStringField(vDr, "name", False), dbItem.getDateField(vDr, "updated", False).ToString("yyyy/MM/dd")}))
            Loop
            dbItem.DestroyDB(vDr)
        Finally
            ' In Finally, so the connection is closed even when the table creation, an insert or
            ' the read throws.
            dbItem.Disconnect(vConn)
        End Try
        showStatus(lvItems, EventArgs.Empty)
    End Sub

    Private Sub showStatus(ByVal sender As Object, ByVal e As EventArgs)
        ' New rows are unticked, so the first read shows 4 件 (チェック 0 件).
        lblStatus.Text = lvItems.Items.Count & " 件 (チェック " & lvItems.CheckedItems.Count & " 件)"
    End Sub

End Class
