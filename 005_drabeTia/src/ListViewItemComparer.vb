' Orders ListView rows for ListView.Sort by comparing one sub-item column's text, or each item's
' Tag, under a chosen ComparerMode, then applying the sort direction. Compare takes the mode from
' ColumnModes when that array covers the current column. It then parses both texts as string,
' Integer, Long or date, or reads Tag as a FileInfo or an integer, and reduces the difference to
' -1, 0 or 1. Setting Column to the column already in use flips the direction, which is how
' repeated header clicks in lsListView toggle the order. Modes with no case of their own go to the
' overridable specialCompare.
Imports System.IO

Public Class ListViewItemComparer
    Implements IComparer

    ''' <summary>
    ''' Index into SubItems for both rows, so it must be below each compared row's sub-item count.
    ''' </summary>
    Protected _column As Integer ' カラム番号
    Protected _order As SortOrder ' 昇順 ? 降順
    Protected _mode As ComparerMode ' 比較モード
    ''' <summary>
    ''' Optional per-column modes, indexed by column number; when set and long enough, they override
    ''' _mode at every comparison.
    ''' </summary>
    Protected _columnModes As ComparerMode() ' 各カラムの比較モード
    ''' <summary>
    ''' Lies outside the -1..1 range Compare otherwise returns, so a derived Compare can tell "not
    ''' handled" apart from a real result.
    ''' </summary>
    Protected Const NOT_COMPARED As Integer = -2 ' 比較不能を今回 -2 とした

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            ' Setting the same column again toggles direction: column 2 Ascending set to 2 becomes
            ' Descending. SortOrder.None stays None, and a different column keeps the current
            ' direction.
            If _column = value Then
                If _order = SortOrder.Ascending Then
                    _order = SortOrder.Descending
                ElseIf _order = SortOrder.Descending Then
                    _order = SortOrder.Ascending
                End If
            End If
            _column = value
        End Set
    End Property

    Public Property Order() As SortOrder
        Get
            Return _order
        End Get
        Set(ByVal value As SortOrder)
            _order = value
        End Set
    End Property

    Public Property Mode() As ComparerMode
        Get
            Return _mode
        End Get
        Set(ByVal value As ComparerMode)
            _mode = value
        End Set
    End Property

    Public Property ColumnModes() As ComparerMode()
        Get
            Return _columnModes
        End Get
        Set(ByVal value As ComparerMode())
            _columnModes = value
        End Set
    End Property

    ''' <summary>指定されたカラム・昇順降順・比較モードで順位付け変数を初期化</summary>
    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)
        _column = col
        _order = ord
        _mode = cmod
    End Sub

    ''' <summary>デフォルトコンストラクタ</summary>
    Public Sub New()
        ' Defaults are the first column, ascending, plain string comparison.
        _column = 0
        _order = SortOrder.Ascending
        _mode = ComparerMode.String
    End Sub

    ''' <summary>今回の比較内容の主体となる処理</summary>
    ''' <param name="x">Object (ListViewItem)</param>
    ''' <param name="y">Object (ListViewItem)</param>
    ''' <returns>比較してあらわれた大小。
    '''  -1 = x &lt; y ; 0 = x == y ; 1 = x &gt; y </returns>
    Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' 結果
        Dim ret As Integer = 0
        Dim icom As Long = 0

        ' 比較用に ListViewItem にキャスト
        Dim xx, yy As ListViewItem
        ' CType throws if either argument is not a ListViewItem; likewise the Tag modes below need
        ' every Tag to be a FileInfo, or a value CInt accepts.
        xx = CType(x, ListViewItem)
        yy = CType(y, ListViewItem)

        ' カラム毎の比較モードが指定されている場合 (nullでない場合)は、読み込む
        If Not (_columnModes Is Nothing) AndAlso _columnModes.Length > _column Then
            ' _mode itself is overwritten, so Mode reads back the last compared column's mode,
            ' which stays in force for columns beyond the array's end.
            _mode = _columnModes(_column)
        End If

        ' 比較モードによって文字列・数値のどちらかで比較し、結果を収める
        Select Case _mode
            ' 文字列として比較する
            Case ComparerMode.String
                ' Culture-sensitive comparison of the shown texts; only the sign of the result is
                ' used further down.
                icom = String.Compare(xx.SubItems(_column).Text, yy.SubItems(_column).Text)

            ' 数値(Int型)として比較する
            Case ComparerMode.Integer
                ' パース
                Dim vx As Integer = 0, vy As Integer = 0
                ' Text failing IsNumeric counts as 0, so "abc" against "-5" gives 0 - (-5) = 5 and
                ' Compare returns 1.
                If IsNumeric(xx.SubItems(_column).Text) Then
                    vx = CInt(xx.SubItems(_column).Text)
                End If
                If IsNumeric(yy.SubItems(_column).Text) Then
                    vy = CInt(yy.SubItems(_column).Text)
                End If

                ' Widening to Long before subtracting keeps the difference exact; Int32.MaxValue
                ' minus Int32.MinValue is 4294967295, which Integer cannot hold.
                icom = CLng(vx) - vy

            ' 日時として比較する
            Case ComparerMode.DateTime
                ' パース
                Dim vdx As DateTime = DateTime.MinValue
                Dim vdy As DateTime = DateTime.MinValue
                ' An unparseable date stays DateTime.MinValue, so it sorts before every real date
                ' when ascending.
                If IsDate(xx.SubItems(_column).Text) Then
                    vdx = DateTime.Parse(xx.SubItems(_column).Text)
                End If
                If IsDate(yy.SubItems(_column).Text) Then
                    vdy = DateTime.Parse(yy.SubItems(_column).Text)
                End If

                icom = DateTime.Compare(vdx, vdy)

            ' long型として比較する
            Case ComparerMode.Long
                ' パース
                Dim vlx As Long = 0
                Dim vly As Long = 0
                If IsNumeric(xx.SubItems(_column).Text) Then
                    vlx = CLng(xx.SubItems(_column).Text)
                End If
                If IsNumeric(yy.SubItems(_column).Text) Then
                    vly = CLng(yy.SubItems(_column).Text)
                End If

                icom = vlx - vly

            'ファイル最終更新日時として比較する（Tagプロパティに FileInfo を記録しておくこと）
            Case ComparerMode.FileLastWritten
                'Tagプロパティからデータを取り出す
                icom = DateTime.Compare(CType(xx.Tag, FileInfo).LastWriteTime, CType(yy.Tag, FileInfo).LastWriteTime)

            'Tagプロパティを数値として比較する
            Case ComparerMode.TagInteger
                '計算結果をicomに保存
                icom = CLng(CInt(xx.Tag)) - CInt(yy.Tag)

            ' Values 6 to 13 land here. The base specialCompare has no Return, so it yields 0 and
            ' such rows compare equal unless a derived class overrides it. A result of exactly
            ' NOT_COMPARED skips the direction handling.
            Case Else
                '上記以外の比較の場合、ここを呼ぶ
                icom = specialCompare(_mode, x, y)
                ' 比較不能はそのまま返し、派生クラスの Compare が自分で比較する
                If icom = NOT_COMPARED Then Return NOT_COMPARED
        End Select

        ' 結果を比較し、返すべき値を _order (昇順降順) に基づき確定
        If _order = SortOrder.Descending Then
            ' 大小を反転(降順)
            icom = -icom
        ElseIf _order = SortOrder.None Then
            ' 比較不能(揃えない)
            icom = 0
        End If

        ' intに丸め、-1, 0, 1 のどれかにして返す
        If icom > 0 Then
            ' Reducing to a sign is what lets a Long difference such as 4294967295 be returned as
            ' an Integer.
            ret = 1
        ElseIf icom < 0 Then
            ret = -1
        Else
            ret = 0
        End If

        Return ret
    End Function

    ''' <summary>ComparerModeに定義されていない比較を行いたい場合は、このメソッドをoverride</summary>
    ''' <param name="mode">ComparerMode定義済みの比較モード以外</param>
    ''' <param name="x">Object (ListViewItem)</param>
    ''' <param name="y">Object (ListViewItem)</param>
    ''' <returns>比較してあらわれた大小。
    '''  -1 = x &lt; y ; 0 = x == y ; 1 = x &gt; y </returns>
    Public Overridable Function specialCompare(ByVal mode As ComparerMode, ByVal x As Object, ByVal y As Object) As Integer
    End Function

    ''' <summary>比較モードの選択 列挙体</summary>
    Public Enum ComparerMode As Integer
        ''' <summary>
        ''' Names in brackets are VB keywords. The aliases below share these values, so Text, Int32,
        ''' Date and Number take exactly the same branches as String, Integer, DateTime and Long.
        ''' </summary>
        [String] = 0
        [Integer] = 1
        DateTime = 2
        [Long] = 3
        FileLastWritten = 4
        TagInteger = 5
        ' 以下は focus の一覧が使う名前と比較（Text・Int32・Date・Number は上の比較と同じ）
        Text = [String]
        Int32 = [Integer]
        [Date] = DateTime
        Number = [Long]
        ''' <summary>
        ''' No case in Compare handles 6 through 13, so they always go to specialCompare.
        ''' </summary>
        SchoolLevel = 6
        NumberText = 7
        SCHLVL_NAME_STU = 8
        NAME = 9
        TEMPLATEFILE_DATE_TIME = 10
        MODE_PRINT_DATE = 11
        MODE_PRINT_TARGET_SCHLVL = 12
        MODE_PRINT_SUBJDIVSCTQ = 13
    End Enum
End Class
