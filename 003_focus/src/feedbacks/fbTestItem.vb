' Reads, writes and imports feedback test records held in the fb_test table. Records can be read
' back by division, by month, by school and subject, or by integration codes; new rows are
' inserted through addData; tests can also be imported from comma-separated text or from workbooks
' opened through Excel automation. Each import path parses rows into fbTestItem objects that carry
' fbPeriodItem lists, then writes each test with addData and its periods with
' fbPeriodItem.bulkAddData. The student import paths take the list of created tests, find the
' matching results file or sheet for each test, create or look up each student, and replace that
' student's results through fbResultItem. Every query uses the OleDbConnection the caller passes
' in, commands and readers are released through DestroyDB, and progress is reported to a
' ProgressBar, a status label or a log TextBox.
Imports System.Data.OleDb
Imports System.Text
Imports System.Collections.Specialized
Imports focus.forms.modFormCommon
Imports focus.students.studentCtrl
Imports focus.students.studentItem
Imports focus.students.schoolLevelItem
Imports focus.students
Imports System.IO
Namespace feedbacks
''' <summary>
''' Each instance holds one test row: its code and division, its name and date, a header with school
''' level and subject codes, the integration codes matched by getDataByIntegrate, and, during
''' import, its list of periods. The parsers check minimum field counts kept in constants: 5 fields
''' per test line, 6 per period line and 16 per analysis CSV row. The constant 15 serves twice, as
''' the minimum field count of a results CSV row and as the 1-based Excel column where scores start.
''' </summary>
Public Class fbTestItem

#Region "フィールド"
    ''' <summary>パラメータ数 - 1問</summary>
    Const IMPORT_ITEM_COUNT As Integer = 5
    ''' <summary>パラメータ数 - 1時限</summary>
    Const IMPORT_PERIOD_COUNT As Integer = 6
    ''' <summary>分析・解析データのカンマ区切りファイルのフィールド数</summary>
    Const IMPORT_ANALYZEDATA_FIELDS As Integer = 16
    ''' <summary>分析・解析データにおける得点の開始番号</summary>
    Const IMPORT_RESULTDATA_FIELDS As Integer = 15
#End Region

#Region "フィールド（プロパティ）"
    ''' <summary>テストヘッダ情報</summary>
    Private vTestHeader As fbTestHeaderItem = Nothing
    ''' <summary>フィードバックテストコード</summary>
    Private vTestCode As Integer = 0
    ''' <summary>テストコード1：フィードバック　2：統合</summary>
    Private vTestDiv As TEST_DIV = TEST_DIV.Feedback
    ''' <summary>テスト名称</summary>
    Private vTestName As String = String.Empty
    ''' <summary>被験日</summary>
    Private vTestedDate As Date = Nothing
    ''' <summary>時限情報リスト</summary>
    Private vPeriods As ArrayList = Nothing
    ''' <summary>分析ツール上の校種コード</summary>
    Private vIntSchLevel As Integer = 0
    ''' <summary>分析ツール上の科目区分コード </summary>
    Private vIntDivisionCode As Integer = 0
    ''' <summary>分析ツール上の科目コード</summary>
    Private vIntSectionCode As Integer = 0
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' TestHeader and its SchLvl must be assigned before addData runs, because addData reads
    ''' sch_code, level_code, subject_code and test_subject_code through them. getItem builds a
    ''' fresh header from the row it reads.
    ''' </summary>
    Public Property TestHeader() As fbTestHeaderItem
        '----------------------------------------------------------------
        '機能：TestHeaderプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：TestHeaderプロパティ値（fbTestHeaderItem）
        '----------------------------------------------------------------
        Get
            Return vTestHeader
        End Get
        Set(ByVal value As fbTestHeaderItem)
            vTestHeader = value
        End Set
    End Property ' TestHeaderプロパティ
    ''' <summary>
    ''' Together with TestDiv, TestCode is the value that getTestedStudents and getTestedClasses use
    ''' to select this test's fb_result rows.
    ''' </summary>
    Public Property TestCode() As Integer
        '----------------------------------------------------------------
        '機能：TestCodeプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：TestCodeプロパティ値（Integer）
        '----------------------------------------------------------------
        Get
            Return vTestCode
        End Get
        Set(ByVal value As Integer)
            vTestCode = value
        End Set
    End Property ' TestCodeプロパティ
    ''' <summary>
    ''' Both analysis import paths always set Feedback here, whatever the file contains.
    ''' </summary>
    Public Property TestDiv() As TEST_DIV
        '----------------------------------------------------------------
        '機能：TestDivプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：TestDivプロパティ値（TEST_DIV）
        '----------------------------------------------------------------
        Get
            Return vTestDiv
        End Get
        Set(ByVal value As TEST_DIV)
            vTestDiv = value
        End Set
    End Property ' TestDivプロパティ
    Public Property TestName() As String
        '----------------------------------------------------------------
        '機能：TestNameプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：TestNameプロパティ値（String）
        '----------------------------------------------------------------
        Get
            Return vTestName
        End Get
        Set(ByVal value As String)
            vTestName = value
        End Set
    End Property ' TestNameプロパティ
    ''' <summary>
    ''' addData stores only the date part. The analysis import paths never set this property, so
    ''' tests created there keep the default Date value.
    ''' </summary>
    Public Property TestedDate() As Date
        '----------------------------------------------------------------
        '機能：TestedDateプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：TestedDateプロパティ値（Date）
        '----------------------------------------------------------------
        Get
            Return vTestedDate
        End Get
        Set(ByVal value As Date)
            vTestedDate = value
        End Set
    End Property ' TestedDateプロパティ
    ''' <summary>
    ''' Holds fbPeriodItem objects. Only the import paths fill it, and they hand it to
    ''' fbPeriodItem.bulkAddData; the query methods of this class leave it Nothing.
    ''' </summary>
    Public Property Periods() As ArrayList
        '----------------------------------------------------------------
        '機能：Periodsプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：Periodsプロパティ値（ArrayList）
        '----------------------------------------------------------------
        Get
            Return vPeriods
        End Get
        Set(ByVal value As ArrayList)
            vPeriods = value
        End Set
    End Property ' Periodsプロパティ
    ''' <summary>
    ''' IntSchLevel, IntDivisionCode and IntSectionCode are the columns getDataByIntegrate matches
    ''' on. getItem reads them with 0 as the default, and the import paths in this class never set
    ''' them, so imported tests store 0 in all three.
    ''' </summary>
    Public Property IntSchLevel() As Integer
        '----------------------------------------------------------------
        '機能：IntSchLevelプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：IntSchLevelプロパティ値（Integer）
        '----------------------------------------------------------------
        Get
            Return vIntSchLevel
        End Get
        Set(ByVal value As Integer)
            vIntSchLevel = value
        End Set
    End Property ' IntSchLevelプロパティ
    Public Property IntDivisionCode() As Integer
        '----------------------------------------------------------------
        '機能：IntDivisionCodeプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：IntDivisionCodeプロパティ値（Integer）
        '----------------------------------------------------------------
        Get
            Return vIntDivisionCode
        End Get
        Set(ByVal value As Integer)
            vIntDivisionCode = value
        End Set
    End Property ' IntDivisionCodeプロパティ
    Public Property IntSectionCode() As Integer
        '----------------------------------------------------------------
        '機能：IntSectionCodeプロパティ値取得・設定メソッド
        ' 引数：なし
        ' 戻値：IntSectionCodeプロパティ値（Integer）
        '----------------------------------------------------------------
        Get
            Return vIntSectionCode
        End Get
        Set(ByVal value As Integer)
            vIntSectionCode = value
        End Set
    End Property ' IntSectionCodeプロパティ
#End Region

#Region "列挙体"
    ''' <summary>フィードバックテストコード</summary>
    Public Enum TEST_DIV As Integer
        ''' <summary>
        ''' These integer values are what is stored in fb_test.test_div and compared against
        ''' fb_result.test_div, so existing rows depend on them staying as they are.
        ''' </summary>
        Feedback = 0
        Integration = 1
    End Enum
#End Region

#Region "公開関数（スタティック）"
    ''' <summary>
    ''' Returns one Date for each calendar month that has a test, newest first. Each tested_date is
    ''' cut back to the first of its month by formatting it as year and month and parsing that text
    ''' again with "/01" appended. The Contains check keeps one entry per month, so tests on the 3rd
    ''' and on the 20th of the same month yield a single entry for the 1st of that month.
    ''' </summary>
    Public Shared Function getTestedMonths(ByVal pConn As OleDbConnection) As ArrayList
        '----------------------------------------------------------------
        '機能：テスト月のリストを取得するメソッド
        ' 引数：pConn（IN）：Connection
        ' 戻値：ArrayList：テスト情報リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim lst As ArrayList = Nothing
        Dim vDate As Date = Nothing

        Try
            cmd = pConn.CreateCommand
            cmd.CommandText = "SELECT DISTINCT tested_date FROM fb_test ORDER BY tested_date DESC "
            dr = cmd.ExecuteReader
            lst = New ArrayList
            Do While dr.Read
                vDate = CDate(getDataFromDataReader(dr, "tested_date", False, Date.MinValue).ToString("yyyy/MM") & "/01")
                If lst.Contains(vDate) = False Then
                    lst.Add(vDate)
                End If
            Loop
            Return lst
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getTestedMonths
    ''' <summary>
    ''' Loads every test of one division, newest first, then ordered by school code and subject
    ''' code. Each row becomes an item through getItem; the division goes into the query as the
    ''' enum's integer value. The returned items have no Periods.
    ''' </summary>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, ByVal pTestDiv As TEST_DIV) As ArrayList
        '----------------------------------------------------------------
        '機能：テストを全件取得するメソッド（テスト種別のみ絞り込み）
        ' 引数：pConn（IN）：Connection
        '       pTestDiv（IN）：テスト種別
        ' 戻値：ArrayList：テスト情報リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim list As ArrayList = Nothing
        'ステートメント
        Dim stmt As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            stmt = New StringBuilder
            'SQL文を組み立てる
            stmt.Append("SELECT DISTINCT * FROM fb_test ")
            stmt.Append("WHERE test_div = @p_test_div ")
            stmt.Append("ORDER BY tested_date DESC, sch_code,subject_code ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
            'SQL文を実行する
            dr = cmd.ExecuteReader
            list = New ArrayList
            Do While dr.Read
                list.Add(getItem(dr))
            Loop
            Return list
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getAllData
    ''' <summary>
    ''' Maps one fb_test row to a new item, always creating a new header and school level, so items
    ''' built from different rows never share those objects. The test_subject_code column is not
    ''' read here, so TestHeader.TestSubjectCode is left as fbTestHeaderItem initialises it.
    ''' </summary>
    Private Shared Function getItem(ByVal pDr As OleDbDataReader) As fbTestItem
        '----------------------------------------------------------------
        '機能：データリーダからフィードバックテスト情報を取得するメソッド
        ' 引数：pDr（IN）：データリーダー
        ' 戻値：fbTestItem：テスト情報
        '----------------------------------------------------------------
        Dim item As fbTestItem = Nothing

        Try
            item = New fbTestItem
            item.TestCode = getDataFromDataReader(pDr, "test_code", False, 0)
            ' The integer read from test_div is converted implicitly to TEST_DIV, so 0 becomes
            ' Feedback and 1 becomes Integration.
            item.TestDiv = getDataFromDataReader(pDr, "test_div", False, 0)
            item.TestName = getDataFromDataReader(pDr, "test_name", True, String.Empty)
            item.TestedDate = getDataFromDataReader(pDr, "tested_date", True, Date.MinValue)
            item.TestHeader = New fbTestHeaderItem
            item.TestHeader.SchLvl = New schoolLevelItem
            item.TestHeader.SchLvl.SchCode = getDataFromDataReader(pDr, "sch_code", False, 0)
            item.TestHeader.SchLvl.Level = getDataFromDataReader(pDr, "level_code", False, 0)
            item.TestHeader.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
            item.IntSchLevel = getDataFromDataReader(pDr, "int_sch_level", True, 0)
            item.IntDivisionCode = getDataFromDataReader(pDr, "int_division_code", True, 0)
            item.IntSectionCode = getDataFromDataReader(pDr, "int_section_code", True, 0)
            Return item
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getItem
    ''' <summary>
    ''' Collects the distinct pairs of school code and subject code tested within the calendar month
    ''' of pMonth, keyed by HeaderKey. addData stores tested_date without a time part, so a test on
    ''' the last day of the month still falls inside the range ending at p_to. The Contains check
    ''' keeps the first header when two pairs give the same key, which avoids the ArgumentException
    ''' that Hashtable.Add throws for a duplicate key. Only SchCode and SubjectCode are set, so
    ''' Level keeps schoolLevelItem's default.
    ''' </summary>
    Public Shared Function getSchSubjects(ByVal pConn As OleDbConnection, _
                                          ByVal pMonth As Date) As Hashtable
        '----------------------------------------------------------------
        '機能：教科のリストを取得するメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pMonth（IN）：対象月
        ' 戻値：Hashtable：教科リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim hs As Hashtable = Nothing
        Dim stmt As StringBuilder = Nothing
        Dim vHeader As fbTestHeaderItem = Nothing
        Dim vDate As Date = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを作成
            stmt = New StringBuilder
            stmt.Append("SELECT DISTINCT sch_code,subject_code FROM fb_test ")
            stmt.Append("WHERE tested_date >= @p_from AND tested_date <= @p_to ")
            stmt.Append("ORDER BY sch_code,subject_code ")
            cmd.CommandText = stmt.ToString
            vDate = CDate(pMonth.ToString("yyyy/MM") & "/01")
            cmd = setDbParameter(cmd, "p_from", vDate)
            ' Going one month forward and one day back lands on the last day for any month length.
            ' For a date in a 30-day month, p_from is the 1st and p_to is the 30th; for a 31-day
            ' month, p_to is the 31st.
            cmd = setDbParameter(cmd, "p_to", vDate.AddMonths(1).AddDays(-1))
            dr = cmd.ExecuteReader
            hs = New Hashtable
            Do While dr.Read
                vHeader = New fbTestHeaderItem
                vHeader.SchLvl = New schoolLevelItem
                vHeader.SchLvl.SchCode = getDataFromDataReader(dr, "sch_code", False, 0)
                vHeader.SubjectCode = getDataFromDataReader(dr, "subject_code", False, 0)
                If hs.Contains(vHeader.HeaderKey) = False Then
                    hs.Add(vHeader.HeaderKey, vHeader)
                End If
            Loop
            Return hs
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getSchSubjects
    ''' <summary>
    ''' Returns the tests of one month for the school and subject given in pHeader, newest first,
    ''' using the same range from the first to the last day as getSchSubjects. A header returned by
    ''' getSchSubjects can be passed here with the same month. pHeader.SchLvl must be set, because
    ''' its SchCode is converted to an integer for the parameter.
    ''' </summary>
    Public Shared Function getData(ByVal pConn As OleDbConnection, ByVal pMonth As Date, _
                                    ByVal pHeader As fbTestHeaderItem) As ArrayList
        '----------------------------------------------------------------
        '機能：データリストを取得するメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pMonth（IN）：対象月
        '       pHeader（IN）：テストヘッダ情報
        ' 戻値：ArrayList：テスト情報リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim lst As ArrayList = Nothing
        Dim stmt As StringBuilder = Nothing
        Dim vDate As Date = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを作成
            stmt = New StringBuilder
            stmt.Append("SELECT * FROM fb_test WHERE ")
            stmt.Append("tested_date >= @p_from AND ")
            stmt.Append("tested_date <= @p_to AND ")
            stmt.Append("sch_code = @p_sch_code AND ")
            stmt.Append("subject_code = @p_subject_code ")
            stmt.Append("ORDER BY tested_date DESC ")
            cmd.CommandText = stmt.ToString
            vDate = CDate(pMonth.ToString("yyyy/MM") & "/01")
            cmd = setDbParameter(cmd, "p_from", vDate)
            cmd = setDbParameter(cmd, "p_to", vDate.AddMonths(1).AddDays(-1))
            cmd = setDbParameter(cmd, "p_sch_code", CInt(pHeader.SchLvl.SchCode))
            cmd = setDbParameter(cmd, "p_subject_code", pHeader.SubjectCode)
            dr = cmd.ExecuteReader
            lst = New ArrayList
            Do While dr.Read
                lst.Add(getItem(dr))
            Loop
            Return lst
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getData
    ''' <summary>
    ''' Finds the test whose integration school level, division code and section code, and whose
    ''' subject code, equal the arguments. pSubjectCode is compared with subject_code, not with an
    ''' integration column. Only the first row the reader returns is used, and because there is no
    ''' ORDER BY, the database decides which one that is when several rows match. Returns Nothing
    ''' when no row matches.
    ''' </summary>
    Public Shared Function getDataByIntegrate(ByVal pConn As OleDbConnection, ByVal pSchLevel As Integer, _
                               ByVal pSubjectCode As Integer, ByVal pDivisionCode As Integer, _
                               ByVal pSectionCode As Integer) As fbTestItem
        '----------------------------------------------------------------
        '機能：teacher tool使用科目設定にインポートされた科目に対応するフィードバックテストを返す関数
        ' 引数：pConn（IN）：OleDbConnection
        '       pSchLevel（IN）：分析ツール校種コード
        '       pSubjectCode（IN）：分析ツール科目コード
        '       pDivisionCode（IN）：分析ツール科目区分コード
        '       pSectionCode（IN）：分析ツール科目コード
        ' 戻値：fbTestItem：テスト情報
        '----------------------------------------------------------------
        Dim vItem As fbTestItem = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim stmt As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを組み立て
            stmt = New StringBuilder
            stmt.Append("SELECT * FROM fb_test WHERE ")
            stmt.Append("int_sch_level = @p_int_sch_level AND ")
            stmt.Append("subject_code = @p_subject_code AND ")
            stmt.Append("int_division_code = @p_int_division_code AND ")
            stmt.Append("int_section_code = @p_int_section_code ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_int_sch_level", pSchLevel)
            cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
            cmd = setDbParameter(cmd, "p_int_division_code", pDivisionCode)
            cmd = setDbParameter(cmd, "p_int_section_code", pSectionCode)
            dr = cmd.ExecuteReader
            If dr.Read = True Then
                Return getItem(dr)
            Else
                Return Nothing
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getDataByIntegrate
    ''' <summary>
    ''' Returns the largest test_code within one division.
    ''' </summary>
    Public Shared Function getMaxNo(ByVal pConn As OleDbConnection, ByVal pTestDiv As TEST_DIV) As Integer
        '----------------------------------------------------------------
        '機能：テストコードの最大値を取得するメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pTestDiv（IN）：テストコード
        ' 戻値：Integer：テストコード
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing

        Try
            cmd = pConn.CreateCommand
            cmd.CommandText = "SELECT MAX(test_code) AS maxno FROM fb_test WHERE test_div = @p_test_div "
            cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
            dr = cmd.ExecuteReader
            ' MAX over an empty division still returns one row, whose value is NULL, so this
            ' branch is taken and the reader helper is called with 0 as the default for that case.
            If dr.Read Then
                Return getDataFromDataReader(dr, "maxno", True, 0)
            Else
                Return 0
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getMaxNo
#End Region

#Region "公開関数（インスタンス）"
    ''' <summary>
    ''' Inserts this item as one fb_test row. Periods are not written here; the import paths in this
    ''' class follow each call with fbPeriodItem.bulkAddData for the same test code.
    ''' </summary>
    Public Sub addData(ByVal pConn As OleDbConnection)
        '----------------------------------------------------------------
        '機能：データを追加するメソッド
        ' 引数：pConn（IN）：OleDbConnection
        ' 戻値：なし
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim stmt As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを組み立てる
            stmt = New StringBuilder
            stmt.Append("INSERT INTO fb_test ( ")
            stmt.Append("test_code,test_div,test_name,tested_date,sch_code,level_code,subject_code,")
            stmt.Append("int_sch_level,int_division_code,int_section_code,test_subject_code ")
            stmt.Append(" ) VALUES ( ")
            stmt.Append("@p_test_code,@p_test_div,@p_test_name,@p_tested_date,@p_sch_code,@p_level_code,@p_subject_code,")
            stmt.Append("@p_int_sch_level,@p_int_division_code,@p_int_section_code,@p_test_subject_code ")
            stmt.Append(" ) ")
            cmd.CommandText = stmt.ToString
            'パラメータをセット
            cmd = setDbParameter(cmd, "p_test_code", vTestCode)
            cmd = setDbParameter(cmd, "p_test_div", CInt(TestDiv))
            cmd = setDbParameter(cmd, "p_test_name", vTestName)
            ' Parameters are added in the same order as the placeholders in the VALUES list,
            ' because OleDb binds parameters by position and not by name. Dropping the time part
            ' through .Date keeps month queries that end at midnight of the last day able to find
            ' the row.
            cmd = setDbParameter(cmd, "p_tested_date", vTestedDate.Date)
            cmd = setDbParameter(cmd, "p_sch_code", CInt(vTestHeader.SchLvl.SchCode))
            cmd = setDbParameter(cmd, "p_level_code", vTestHeader.SchLvl.Level)
            cmd = setDbParameter(cmd, "p_subject_code", vTestHeader.SubjectCode)
            cmd = setDbParameter(cmd, "p_int_sch_level", vIntSchLevel)
            cmd = setDbParameter(cmd, "p_int_division_code", vIntDivisionCode)
            cmd = setDbParameter(cmd, "p_int_section_code", vIntSectionCode)
            cmd = setDbParameter(cmd, "p_test_subject_code", vTestHeader.TestSubjectCode)
            'SQL文を実行
            cmd.ExecuteNonQuery()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, cmd, Nothing)
        End Try
    End Sub ' addData
    ''' <summary>
    ''' Empties fb_test, fb_period, fb_result, t_review and t_student inside one transaction: either
    ''' all five tables are cleared, or a failure rolls every delete back. BeginTransaction needs
    ''' the connection to be open already.
    ''' </summary>
    Public Shared Sub deleteAllData(ByVal pConn As OleDbConnection)
        '----------------------------------------------------------------
        '機能：フィードバックに関する過去のデータをすべて削除するメソッド（同区分でインポートする場合）
        ' 引数：pConn（IN）：OleDbConnection
        ' 戻値：なし
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim trn As OleDbTransaction = Nothing

        Try
            trn = pConn.BeginTransaction
            cmd = pConn.CreateCommand
            ' OleDb will not run a command on a connection that has a pending local transaction
            ' unless the command's Transaction property is set to that transaction.
            cmd.Transaction = trn
            'fb_testテーブルのデータを削除
            cmd.CommandText = "DELETE FROM fb_test "
            cmd.ExecuteNonQuery()
            'fb_periodテーブルのデータを削除
            cmd.CommandText = "DELETE FROM fb_period "
            cmd.ExecuteNonQuery()
            'fb_resultテーブルのデータを削除
            cmd.CommandText = "DELETE FROM fb_result "
            cmd.ExecuteNonQuery()
            't_reviewテーブルのデータを削除
            cmd.CommandText = "DELETE FROM t_review "
            cmd.ExecuteNonQuery()
            't_studentテーブルのデータを削除
            cmd.CommandText = "DELETE FROM t_student "
            cmd.ExecuteNonQuery()
            trn.Commit()
        Catch ex As et7Exception
            ' The check guards the case where BeginTransaction itself failed and trn was never
            ' assigned.
            If trn Is Nothing = False Then trn.Rollback()
            Throw ex
        Catch ex As Exception
            If trn Is Nothing = False Then trn.Rollback()
            Throw ex
        Finally
            DestroyDB(Nothing, cmd, trn)
        End Try
    End Sub ' deleteAllData
    ''' <summary>
    ''' Imports tests and their periods from two Shift_JIS text files. Both files are read fully
    ''' into memory first, and the first line of each is skipped as a header. Each test line is then
    ''' parsed by getItemFromString; for a parsed item, the period lines whose first field equals
    ''' its TestCode are picked out, and the test and its periods are inserted. Nothing here runs in
    ''' a transaction, so tests inserted before a failure remain in the database. Both readers are
    ''' closed in Finally, and any error during closing is ignored.
    ''' </summary>
    Public Shared Sub ImportData(ByVal pConn As OleDbConnection, ByVal pFileName As String, _
                                  ByVal pPeriodFileName As String, ByVal pTestDiv As TEST_DIV, _
                                  ByVal pBar As ProgressBar, ByVal pLog As TextBox)
        '----------------------------------------------------------------
        '機能：学力調査ファイル・大問ファイルからデータをインポートするメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pFileName（IN）：ファイル名
        '       pPeriodFileName（IN）：大問ファイル名
        '       pTestDiv（IN）：テスト種別
        '       pBar（IN）：プログレスバー
        '       pLog（IN/OUT）：ログテキストボックス
        ' 戻値：なし
        '----------------------------------------------------------------
        Dim pReader As StreamReader = Nothing
        Dim pPeriodReader As StreamReader = Nothing

        Dim rCount As Integer = 0
        Dim mLine As String = String.Empty
        Dim strLines As ArrayList = Nothing
        Dim lst As ArrayList = Nothing
        Dim vItem As fbTestItem = Nothing

        Dim vData As String
        Try
            '問情報の取得
            showLog(pLog, "大問情報の取得を開始します。")
            pPeriodReader = New StreamReader(pPeriodFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            mLine = pPeriodReader.ReadLine()
            strLines = New ArrayList
            ' The loop stops at the first empty line as well as at end of file. ReadLine returns
            ' Nothing at end of file, and VB string comparison treats Nothing as equal to
            ' String.Empty, so any lines after a blank line are never read.
            Do While mLine <> String.Empty
                If rCount > 0 Then
                    strLines.Add(mLine)
                End If
                rCount += 1
                mLine = pPeriodReader.ReadLine
            Loop
            showLog(pLog, "大問情報の取得が完了しました。")
            '学力調査(fb_test)情報の取得
            showLog(pLog, "学力調査情報の取得を開始します。")
            pReader = New StreamReader(pFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            'レコードが取れる限り読み込む
            mLine = pReader.ReadLine()
            'テスト情報を取得
            lst = New ArrayList
            ' rCount is reset so that the first line of the test file is also skipped as a header.
            rCount = 0
            Do While mLine <> String.Empty
                If rCount > 0 Then
                    lst.Add(mLine)
                End If
                mLine = pReader.ReadLine
                rCount += 1
            Loop
            showLog(pLog, "学力調査情報の取得が完了しました。")
            '教科リストの最大値をセット
            initializeProgressBar(pBar, lst.Count, True)
            showLog(pLog, "学力調査情報の作成を開始します。")
            '教科リストの数だけループ
            For Each vData In lst
                ' A line with fewer than five fields yields Nothing and is skipped. A field that
                ' fails to parse throws instead, which ends the whole import.
                vItem = getItemFromString(vData, pTestDiv)
                If vItem Is Nothing = False Then
                    vItem.Periods = getPeriodFromString(strLines, vItem.TestCode)
                    showLog(pLog, "インポート中：" & vItem.TestName)
                    vItem.addData(pConn)
                    ' bulkAddData receives pTestDiv, the same division that getItemFromString
                    ' stored on the test.
                    fbPeriodItem.bulkAddData(pConn, vItem.TestCode, pTestDiv, vItem.Periods)
                    showLog(pLog, "インポート完了：" & vItem.TestName)
                End If
                incrementProgressBar(pBar, True)
            Next
            If lst.Count > 0 Then
                showLog(pLog, "学力調査情報のインポートが完了しました。")
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            If pPeriodReader Is Nothing = False Then
                Try
                    pPeriodReader.Close()
                    pPeriodReader.Dispose()
                    pPeriodReader = Nothing
                Catch ex As Exception
                End Try
            End If
            If pReader Is Nothing = False Then
                Try
                    pReader.Close()
                    pReader.Dispose()
                    pReader = Nothing
                Catch ex As Exception
                End Try
            End If
        End Try
    End Sub ' ImportData
    ''' <summary>
    ''' Parses one line of the form code, name, date, school level, subject. For the line
    ''' "12,name,date,21,5", TestCode becomes 12, TestName "name", SchLvl comes from
    ''' getSchoolLevelFromInt(21) and SubjectCode becomes 5; the date text goes through Date.Parse
    ''' under the current culture. Fields beyond the fifth are ignored. Returns Nothing when the
    ''' line has fewer than five fields.
    ''' </summary>
    Public Shared Function getItemFromString(ByVal pLine As String, _
                                             ByVal pTestDiv As TEST_DIV) As fbTestItem
        '----------------------------------------------------------------
        '機能：カンマ区切りの1行からテスト情報を作成する関数
        ' 引数：pLine（IN）：1行分の文字列
        '       pTestDiv（IN）：テスト種別
        ' 戻値：fbTestItem：テスト情報
        '----------------------------------------------------------------
        Dim items() As String = Nothing
        Dim vItem As fbTestItem = Nothing

        Try
            ' Split takes every comma as a separator and knows nothing of quotes, so a comma
            ' inside the name shifts all later fields one place.
            items = Split(pLine, ",")
            If items.Count >= IMPORT_ITEM_COUNT Then
                vItem = New fbTestItem
                vItem.TestHeader = New fbTestHeaderItem
                vItem.TestCode = Integer.Parse(items(0))
                vItem.TestDiv = pTestDiv
                vItem.TestName = items(1)
                vItem.TestedDate = Date.Parse(items(2))
                vItem.TestHeader.SchLvl = getSchoolLevelFromInt(Integer.Parse(items(3)))
                vItem.TestHeader.SubjectCode = Integer.Parse(items(4))
            End If
            Return vItem
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getItemFromString
    ''' <summary>
    ''' Picks the period lines that belong to pTestCode, keeping their order in the file. Because
    ''' the whole list is scanned again for each test, the work grows with the number of tests times
    ''' the number of period lines. Read as in the sample comment below, the line gives test 1 a
    ''' period with code 102, the given name, QuestionCount 21, QuestionPoint 3 and QuestionLevel 2.
    ''' </summary>
    Public Shared Function getPeriodFromString(ByVal lines As ArrayList, _
                                               ByVal pTestCode As Integer) As ArrayList
        '----------------------------------------------------------------
        '機能：カンマ区切りの行リストから対象テストの大問情報を作成する関数
        ' 引数：lines（IN）：大問情報の行リスト
        '       pTestCode（IN）：テストコード
        ' 戻値：ArrayList：大問情報リスト
        '----------------------------------------------------------------
        Dim items() As String = Nothing
        Dim vItem As fbPeriodItem = Nothing
        Dim vList As ArrayList = Nothing
        Dim line As String

        Try
            'lines=[1,102,化学,21,3,2]
            vList = New ArrayList
            For Each line In lines
                items = Split(line, ",")
                ' Lines with fewer than six fields, or with a non-numeric first field such as a
                ' stray header, are passed over without error. A matching line with a non-numeric
                ' count, point or level throws.
                If items.Count >= IMPORT_PERIOD_COUNT Then
                    If IsNumeric(items(0)) = True Then
                        If CInt(items(0)) = pTestCode Then
                            vItem = New fbPeriodItem
                            vItem.PeriodCode = Integer.Parse(items(1))
                            vItem.PeriodName = items(2)
                            vItem.QuestionCount = Integer.Parse(items(3))
                            vItem.QuestionPoint = Integer.Parse(items(4))
                            vItem.QuestionLevel = Integer.Parse(items(5))
                            vList.Add(vItem)
                        End If
                    End If
                End If
            Next
            Return vList
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getPeriodFromString
    ''' <summary>
    ''' Maps each test of one division to the highest period_code recorded for it in fb_period.
    ''' Joining with the grouped subquery leaves out tests that have no period rows.
    ''' </summary>
    Public Shared Function getTestPeriodInfo(ByVal pConn As OleDbConnection, ByVal pTestDiv As TEST_DIV) As Hashtable
        '----------------------------------------------------------------
        '機能：フィードバックテストの大問数を取得するメソッド
        '引数：pConn（IN）：OleDbConnection
        '　　　pTestDiv（IN）：テスト種別
        '戻値：Hashtable
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim hs As Hashtable = Nothing
        Dim stmt As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを組み立てる
            stmt = New StringBuilder
            stmt.Append("SELECT test_code,p.maxcode FROM fb_test, ")
            stmt.Append("( SELECT test_code AS pcode, MAX(period_code) AS maxcode FROM fb_period GROUP BY test_code ) p ")
            stmt.Append("WHERE test_code = p.pcode AND ")
            stmt.Append("test_div = @p_test_div ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
            dr = cmd.ExecuteReader
            hs = New Hashtable
            Do While dr.Read
                ' The key is test_code converted to a string, so a caller must look up with the
                ' code's ToString. The Contains check keeps the first value if a code appears
                ' twice.
                If hs.Contains(getDataFromDataReader(dr, "test_code", False, 0).ToString) = False Then
                    hs.Add(getDataFromDataReader(dr, "test_code", False, 0).ToString, getDataFromDataReader(dr, "maxcode", False, 0))
                End If
            Loop
            Return hs
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getTestPeriodInfo
    ''' <summary>
    ''' Lists the students who have any fb_result row for this item's TestCode and TestDiv, so both
    ''' properties must be set first, as getItem sets them. DISTINCT over the joined columns returns
    ''' each student once, ordered by school, level code, class, sex and sheet number, and each row
    ''' becomes a student through getStudentItem.
    ''' </summary>
    Public Function getTestedStudents(ByVal pConn As OleDbConnection, Optional ByVal pLabel As ToolStripStatusLabel = Nothing) As ArrayList
        '----------------------------------------------------------------
        '機能：対象テストの受験生徒を取得するメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pLabel（IN）：処理中件数を表示するラベル
        ' 戻値：ArrayList
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim lst As ArrayList = Nothing
        Dim stmt As StringBuilder = Nothing
        Dim rCount As Integer = 0

        Try
            cmd = pConn.CreateCommand
            'ステートメントの組み立て
            stmt = New StringBuilder
            stmt.Append("SELECT DISTINCT fb_result.unq_code,t_student.name,t_student.sch_code,t_student.level_code, ")
            stmt.Append("t_student.class,t_student.sheet_no,t_student.sex,t_student.room_code,t_student.room_name, ")
            stmt.Append("t_student.school_code,t_student.school_name,t_student.person_code FROM ")
            stmt.Append("fb_result,t_student WHERE ")
            stmt.Append("fb_result.test_code = @p_test_code AND ")
            stmt.Append("fb_result.test_div = @p_test_div AND ")
            stmt.Append("fb_result.unq_code = t_student.unq_code ")
            stmt.Append("ORDER BY ")
            stmt.Append("t_student.sch_code,t_student.level_code,t_student.class,t_student.sex,t_student.sheet_no ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_test_code", vTestCode)
            cmd = setDbParameter(cmd, "p_test_div", CInt(vTestDiv))
            dr = cmd.ExecuteReader
            lst = New ArrayList
            Do While dr.Read
                lst.Add(getStudentItem(dr))
                If pLabel Is Nothing = False Then
                    ' The label shows the count before it is incremented, so the first row
                    ' displays 0. Without a label, rCount stays 0.
                    showStatusMessage("生徒データを取得中...（" & rCount.ToString("#,##0") & "）", _
                                             pLabel, True)
                    rCount += 1
                End If
            Loop
            Return lst
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function ' getTestedStudents
    ''' <summary>
    ''' Returns the distinct combinations of school, level and class among students with results for
    ''' the given test code and division, in that order, as schoolLevelClass items. The list has the
    ''' element type that pClasses of the class-filtered getTestedStudents overload iterates over.
    ''' </summary>
    Public Shared Function getTestedClasses(ByVal pConn As OleDbConnection, ByVal pTestCode As Integer, ByVal pTestDiv As TEST_DIV) As ArrayList
        '----------------------------------------------------------------
        '機能：テスト受験クラスリストを返す関数
        ' 引数：pConn（IN） OleDbConnection
        '       pTestCode（IN） テストコード
        '       pTestDiv（IN） テスト種別
        ' 戻値：ArrayList：schoolLevelClass
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim lst As ArrayList = Nothing
        Dim stmt As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを作成
            stmt = New StringBuilder
            stmt.Append("SELECT DISTINCT  ")
            stmt.Append("t_student.sch_code, ")
            stmt.Append("t_student.level_code, ")
            stmt.Append("t_student.class ")
            stmt.Append("FROM ")
            stmt.Append("t_student,fb_result ")
            stmt.Append("WHERE ")
            stmt.Append("t_student.unq_code = fb_result.unq_code AND  ")
            stmt.Append("fb_result.test_code = @p_test_code AND ")
            stmt.Append("fb_result.test_div = @p_test_div  ")
            stmt.Append("ORDER BY ")
            stmt.Append("sch_code,level_code,class ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_test_code", pTestCode)
            cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
            lst = New ArrayList
            ' The Using block disposes the reader, which is why DestroyDB below is passed only the
            ' command.
            Using dr As OleDbDataReader = cmd.ExecuteReader
                Do While dr.Read
                    lst.Add(getTestedClassItem(dr))
                Loop
                dr.Close()
            End Using
            Return lst
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, cmd, Nothing)
        End Try
    End Function ' getTestedClasses
    ''' <summary>
    ''' Reads the three columns with 0 or an empty string as defaults, so a class stored as NULL
    ''' becomes an empty ClassName.
    ''' </summary>
    Private Shared Function getTestedClassItem(ByVal pDr As OleDbDataReader) As schoolLevelClass
        '----------------------------------------------------------------
        ' 機能：データリーダーからテスト実施クラスを返す関数
        ' 引数：なし
        ' 戻値：schoolLevelClass
        '----------------------------------------------------------------
        Dim item As schoolLevelClass = Nothing

        Try
            item = New schoolLevelClass
            item.SchCode = getDataFromDataReader(pDr, "sch_code", True, 0)
            item.Level = getDataFromDataReader(pDr, "level_code", True, 0)
            item.ClassName = getDataFromDataReader(pDr, "class", True, String.Empty)
            Return item
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getTestedClassItem
    ''' <summary>
    ''' Returns the students with results for pTestCode who belong to one of the listed classes,
    ''' keyed by getStudentKey in the order school, level, class and person code. This overload does
    ''' not filter on test_div, so rows of either division carrying that test code qualify.
    ''' </summary>
    Public Shared Function getTestedStudents(ByVal pConn As OleDbConnection, ByVal pTestCode As Integer, ByVal pClasses As ArrayList, Optional ByVal pLabel As ToolStripStatusLabel = Nothing) As OrderedDictionary
        '----------------------------------------------------------------
        '機能：テストの受験生徒を取得するメソッド
        ' 引数：pConn（IN pByVal）：Connection
        '       pTestCode（IN pByVal）：テストコード
        '       pClasses（IN pByVal）：クラスリスト
        ' 戻値：OrderedDictionary：生徒リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim od As OrderedDictionary = Nothing
        Dim stmt As StringBuilder = Nothing
        Dim c As schoolLevelClass
        Dim i As Integer = 0
        Dim pNo As Integer = 0
        Dim item As studentItem = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを作成
            stmt = New StringBuilder
            stmt.Append("SELECT DISTINCT t_student.* FROM  ")
            stmt.Append("t_student,fb_result ")
            stmt.Append("WHERE ")
            stmt.Append("fb_result.test_code = @p_test_code AND ")
            stmt.Append("fb_result.unq_code = t_student.unq_code AND ")
            stmt.Append("( ")
            For Each c In pClasses
                If i > 0 Then stmt.Append(" OR ")
                stmt.Append("( t_student.sch_code = ")
                stmt.Append(CInt(c.SchCode).ToString())
                stmt.Append(" AND t_student.level_code = ")
                stmt.Append(c.Level.ToString())
                ' School code and level are written into the SQL text as integers taken from the
                ' class object, while the class name goes through a parameter numbered by its
                ' position; with two classes the text holds p_class0 and p_class1.
                stmt.Append(" AND t_student.class = @p_class")
                stmt.Append(i.ToString())
                stmt.Append(" )")
                i += 1
            Next
            stmt.Append(" ) ")
            stmt.Append("ORDER BY ")
            stmt.Append("sch_code,level_code,class,person_code ")
            cmd.CommandText = stmt.ToString
            ' The test code is added first and the classes follow in list order. This matches the
            ' order of the placeholders in the text, which OleDb requires because it binds
            ' parameters by position.
            cmd = setDbParameter(cmd, "p_test_code", pTestCode)
            'クラス名をパラメータとしてセット
            For Each c In pClasses
                cmd = setDbParameter(cmd, "p_class" & pNo.ToString(), If(c.ClassName, String.Empty))
                pNo += 1
            Next
            od = New OrderedDictionary
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                Do While dr.Read
                    item = getStudentItem(dr)
                    ' OrderedDictionary.Add throws an ArgumentException if two rows yield the same
                    ' getStudentKey value. Entries keep the order of the query.
                    od.Add(item.getStudentKey(), item)
                    If pLabel Is Nothing = False Then
                        showStatusMessage("生徒データを取得中...（" & i.ToString("#,##0") & "）", _
                                                 pLabel, True)
                        i += 1
                    End If
                Loop
                dr.Close()
            End Using
            Return od
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, cmd, Nothing)
        End Try
    End Function ' getTestedStudents
    ''' <summary>
    ''' Returns every student with a result for pTestCode, whatever the division or class, keyed by
    ''' getStudentKey and ordered by school, level, class and person code.
    ''' </summary>
    Public Shared Function getTestedStudents(ByVal pConn As OleDbConnection, ByVal pTestCode As Integer, Optional ByVal pLabel As ToolStripStatusLabel = Nothing) As OrderedDictionary
        '----------------------------------------------------------------
        '機能：テストの受験生徒を取得するメソッド
        ' 引数：pConn（IN pByVal）：Connection
        '       pTestCode（IN pByVal）：テストコード
        ' 戻値：OrderedDictionary：生徒リスト
        '----------------------------------------------------------------
        Dim cmd As OleDbCommand = Nothing
        Dim od As OrderedDictionary = Nothing
        Dim stmt As StringBuilder = Nothing
        Dim i As Integer = 0
        Dim item As studentItem = Nothing

        Try
            cmd = pConn.CreateCommand
            'ステートメントを作成
            stmt = New StringBuilder
            stmt.Append("SELECT DISTINCT t_student.* FROM  ")
            stmt.Append("t_student,fb_result ")
            stmt.Append("WHERE ")
            stmt.Append("fb_result.test_code = @p_test_code ")
            stmt.Append("AND fb_result.unq_code = t_student.unq_code ")
            stmt.Append("ORDER BY ")
            stmt.Append("sch_code,level_code,class,person_code ")
            cmd.CommandText = stmt.ToString
            cmd = setDbParameter(cmd, "p_test_code", pTestCode)
            od = New OrderedDictionary
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                Do While dr.Read
                    item = getStudentItem(dr)
                    od.Add(item.getStudentKey(), item)
                    If pLabel Is Nothing = False Then
                        showStatusMessage("生徒データを取得中...（" & i.ToString("#,##0") & "）", _
                                                 pLabel, True)
                        i += 1
                    End If
                Loop
                dr.Close()
            End Using
            Return od
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, cmd, Nothing)
        End Try
    End Function ' getTestedStudents
    ''' <summary>
    ''' Reads a Shift_JIS analysis CSV in which each row after the header describes one question of
    ''' a test. Rows are grouped by the key from getKeyWithoutExcel. While the key stays the same,
    ''' each row adds one period to the current test; when the key changes, the finished test is
    ''' inserted with its periods and a new test starts from that row. The rows of one test must
    ''' therefore be contiguous, since a key that reappears later starts a second item with the same
    ''' TestCode. Returns the inserted tests for ImportStudentDataWithoutExcel.
    ''' </summary>
    Public Shared Function ImportAnalyzedDataWithoutExcel(ByVal pConn As OleDbConnection, _
                                          ByVal pFileName As String, _
                                          ByVal pLabel As ToolStripStatusLabel, _
                                          ByVal pLog As TextBox) As ArrayList
        '----------------------------------------------------------------
        '機能：分析・解析ツールから出力されたカンマ区切りテキストをインポートす
        '　　　るメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pFileName（IN）：ファイル名
        ' 戻値：ArrayList：作成したテスト情報リスト
        '----------------------------------------------------------------
        Dim vFields() As String
        Dim holdKey As String = String.Empty
        Dim vKey As String = String.Empty
        Dim vItem As fbTestItem = Nothing
        Dim vData As String = String.Empty
        Dim vPItem As fbPeriodItem = Nothing
        Dim vName As System.Text.StringBuilder = Nothing
        Dim holdTest As String = String.Empty
        Dim createdList As ArrayList = Nothing
        Dim idx As Integer = 0
        Try
            pLabel.Text = String.Empty
            Using sr As New StreamReader(pFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
                createdList = New ArrayList
                vData = sr.ReadLine()
                '2行目から開始（1行目は見出し）
                While (vData IsNot Nothing)
                    If idx > 0 Then
                        vFields = vData.Split(",")
                        ' At least 16 fields are needed because field 15, the average correct
                        ' rate, is read below. Shorter rows are skipped without any message.
                        If vFields.Count >= IMPORT_ANALYZEDATA_FIELDS Then
                            'カラム数が16COL以上ある場合
                            vKey = getKeyWithoutExcel(vFields)
                            ' On the first data row, holdKey is still empty, so a new test is
                            ' always started there, and vItem is never Nothing when the code below
                            ' uses it.
                            If holdKey <> vKey Then
                                '前に設定されたテスト情報と現在のテスト情報が異なる場合
                                If vItem Is Nothing = False Then
                                    '新しいテスト情報が問題なければインポート
                                    vItem.addData(pConn)
                                    ' getTestProfileWithoutExcel always sets Periods, so every
                                    ' test that is written here also goes into createdList.
                                    If vItem.Periods Is Nothing = False Then
                                        fbPeriodItem.bulkAddData(pConn, vItem.TestCode, TEST_DIV.Feedback, vItem.Periods)
                                        createdList.Add(vItem)
                                    End If
                                    showLog(pLog, "[" & vItem.TestName & "]の小問データをインポートしました。")
                                    showLog(pLog, String.Empty)
                                End If
                                vItem = Nothing
                                vItem = getTestProfileWithoutExcel(vFields, pConn)
                                holdKey = vKey
                            End If
                            ' Logging follows the name rather than the key, so two consecutive
                            ' tests with the same name produce only one "importing" line.
                            If holdTest <> vItem.TestName Then
                                showLog(pLog, "[" & vItem.TestName & "]の小問データをインポート中・・・")
                                holdTest = vItem.TestName
                            End If
                            'テスト情報が取得できている場合
                            vPItem = New fbPeriodItem
                            ' Field 6 is assigned as it stands to PeriodCode. Field 11 gives the
                            ' name, fields 7 and 8 the big and sub names, and field 9 the question
                            ' count, which is also used as the point value; the level is fixed at
                            ' 2. A blank or non-numeric field 9 or 15 throws, which stops the
                            ' import but leaves the tests already inserted in the database.
                            vPItem.PeriodCode = vFields(6)
                            vName = New System.Text.StringBuilder
                            If vFields(11).Trim() <> String.Empty Then
                                vName.Append(vFields(11).Trim())
                            End If
                            vPItem.PeriodName = vName.ToString
                            If vFields(7).Trim() <> String.Empty Then
                                vPItem.PeriodBigName = vFields(7).Trim()
                            End If
                            If vFields(8).Trim() <> String.Empty Then
                                vPItem.PeriodSubName = vFields(8).Trim()
                            End If
                            vPItem.QuestionCount = CInt(vFields(9).Trim())
                            vPItem.QuestionPoint = vPItem.QuestionCount
                            vPItem.QuestionLevel = 2
                            If vItem.Periods Is Nothing Then
                                vItem.Periods = New ArrayList
                            End If
                            vPItem.AverageCorrect = CSng(vFields(IMPORT_RESULTDATA_FIELDS).Trim)
                            vItem.Periods.Add(vPItem)
                            ' idx counts every line after the header, skipped short rows included.
                            ' DoEvents lets the form repaint and process input between rows.
                            pLabel.Text = "小問データのインポート中です。しばらくお待ちください。（" & idx.ToString & "件完了）"
                            Application.DoEvents()
                        End If
                    End If
                    vData = sr.ReadLine()
                    idx += 1
                End While
                sr.Close()
            End Using
            'インポート終了
            If vItem Is Nothing = False Then
                ' The last group has no later key change to trigger its insert, so it is written
                ' here once the file has been read.
                vItem.addData(pConn)
                If vItem.Periods Is Nothing = False Then
                    fbPeriodItem.bulkAddData(pConn, vItem.TestCode, TEST_DIV.Feedback, vItem.Periods)
                    createdList.Add(vItem)
                End If
                showLog(pLog, "[" & vItem.TestName & "]の小問データをインポートしました。")
                showLog(pLog, String.Empty)
            End If
            pLabel.Text = "小問データのインポートが終了しました。"
            Application.DoEvents()
            showLog(pLog, "小問データのインポートが終了しました。")
            showLog(pLog, String.Empty)
            Return createdList
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Joins fields 0, 1, 3, 4 and 5 with hyphens, so fields "2","3",name,"2","1","20" give
    ''' "2-3-2-1-20". These are exactly the fields that getTestProfileWithoutExcel combines into
    ''' TestCode, so all rows with one key get one code. The fields are not trimmed, so " 3" and "3"
    ''' make different keys even though CInt turns both into the same number.
    ''' </summary>
    Private Shared Function getKeyWithoutExcel(ByVal pFields As String()) As String
        Dim sb As StringBuilder
        Try
            sb = New StringBuilder
            sb.Append(pFields(0))
            sb.Append("-")
            sb.Append(pFields(1))
            sb.Append("-")
            sb.Append(pFields(3))
            sb.Append("-")
            sb.Append(pFields(4))
            sb.Append("-")
            sb.Append(pFields(5))
            Return sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds a new test from the first row of a group. TestCode packs the key fields into decimal
    ''' positions: with fields 0=2, 1=3, 3=2, 4=1 and 5=20, the code is 2×1,000,000 + 3×10,000 +
    ''' 2×1,000 + 1×100 + 20 = 2,032,120. Each part keeps its own digits only while field 5 stays
    ''' below 100, fields 4 and 3 below 10, and field 1 below 100. The trimmed field 2 becomes the
    ''' name, fields 3 and 4 build the school level, and field 5 is kept as TestSubjectCode.
    ''' </summary>
    Private Shared Function getTestProfileWithoutExcel(ByVal pFields As String(), ByVal pConn As OleDbConnection) As fbTestItem
        Dim vItem As fbTestItem = Nothing
        Dim vSubject As fbTestSubject = Nothing

        Try
            vItem = New fbTestItem
            vItem.TestHeader = New fbTestHeaderItem
            vItem.TestCode = CInt(pFields(0)) * 1000000
            vItem.TestCode += CInt(pFields(1)) * 10000
            vItem.TestCode += CInt(pFields(3)) * 1000
            vItem.TestCode += CInt(pFields(4)) * 100
            'データを抽出する
            vItem.TestCode += CInt(pFields(5))
            vItem.TestDiv = TEST_DIV.Feedback
            vItem.TestName = pFields(2).Trim()
            vItem.TestHeader.SchLvl = New schoolLevelItem(CInt(pFields(3)), CInt(pFields(4)))
            vItem.TestHeader.TestSubjectCode = CInt(pFields(5))
            vSubject = fbTestSubject.getTestSubject(pConn, CInt(pFields(5)))
            ' The test subject code is translated into SubjectCode according to the school. Code
            ' 10 gives 15, 21 or 31, and codes 20 to 24 give 12, 22 or 32, for Primary, Junior and
            ' High respectively. Any other subject code, or any other school code, leaves
            ' SubjectCode as fbTestHeaderItem initialises it.
            Select Case CInt(pFields(5))
                Case 10
                    Select Case vItem.TestHeader.SchLvl.SchCode
                        Case schoolLevelItem.SCHOOL_CODE.Primary
                            vItem.TestHeader.SubjectCode = 15
                        Case schoolLevelItem.SCHOOL_CODE.Junior
                            vItem.TestHeader.SubjectCode = 21
                        Case schoolLevelItem.SCHOOL_CODE.High
                            vItem.TestHeader.SubjectCode = 31
                    End Select
                Case 20, 21, 22, 23, 24
                    Select Case vItem.TestHeader.SchLvl.SchCode
                        Case schoolLevelItem.SCHOOL_CODE.Primary
                            vItem.TestHeader.SubjectCode = 12
                        Case schoolLevelItem.SCHOOL_CODE.Junior
                            vItem.TestHeader.SubjectCode = 22
                        Case schoolLevelItem.SCHOOL_CODE.High
                            vItem.TestHeader.SubjectCode = 32
                    End Select
            End Select
            ' Periods starts out empty so that the caller can append the group's rows to it.
            vItem.Periods = New ArrayList
            Return vItem
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' For each test created by the analysis import, has its header set NameForImport with the
    ''' "_成績.csv" suffix. It then searches pSrcFolder and every subfolder for files whose name is
    ''' exactly equal to that value. Every match is imported, so if copies of the file sit in two
    ''' subfolders, the second import replaces the first one's results for any student found in
    ''' both. The folder tree is listed again for each test.
    ''' </summary>
    Public Shared Sub ImportStudentDataWithoutExcel(ByVal pConn As OleDbConnection, _
                                     ByVal pSrcFolder As String, _
                                    ByVal pTestItems As ArrayList, _
                                    ByVal pLabel As ToolStripStatusLabel, _
                                    ByVal pLog As TextBox)
        '----------------------------------------------------------------
        '機能：分析・解析ツールから出力されたCSVファイルから生徒・成績データを
        '　　　インポートするメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pSrcFolder（IN）：フォルダ名
        '       pTestItems（IN）：テスト情報リスト
        '       pLabel（IN）：ラベル・オブジェクト
        '       pLog（IN/OUT）：ログテキストボックス
        ' 戻値：なし
        '----------------------------------------------------------------
        Dim item As fbTestItem
        Dim fn As String

        Try
            pLabel.Text = String.Empty
            For Each item In pTestItems
                '成績データのファイル名を作成 
                item.TestHeader.setNameForImport(pConn, "_成績.csv")
                ' Only the file name is compared, not the folder, so where the file sits below
                ' pSrcFolder does not matter.
                For Each fn In Directory.GetFiles(pSrcFolder, "*.*", SearchOption.AllDirectories)
                    If Path.GetFileName(fn) = item.TestHeader.NameForImport Then
                        showLog(pLog, "[" & item.TestName & "]の生徒・成績データをインポート中・・・")
                        '成績データをインポートする
                        If importStudentAndResultWithoutExcel(pConn, fn, item, pLabel, pLog) = True Then
                            showLog(pLog, "[" & item.TestName & "]の生徒・成績データのインポート処理が終了しました。")
                        Else
                            showLog(pLog, "[" & item.TestName & "]にはインポート対象のデータがありませんでした。")
                        End If
                        showLog(pLog, String.Empty)
                    End If
                Next
            Next
            pLabel.Text = "生徒・成績データのインポートが終了しました。"
            Application.DoEvents()
            showLog(pLog, "生徒・成績データのインポートが終了しました。")
            showLog(pLog, String.Empty)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub ' ImportStudentDataWithoutExcel
    ''' <summary>
    ''' Imports one results CSV. The first line is the header, from which getPeriodMapWithoutExcel
    ''' takes the question numbers, and each later line with at least 15 fields is one student.
    ''' Returns True if at least one student row was imported.
    ''' </summary>
    Private Shared Function importStudentAndResultWithoutExcel(ByVal pConn As OleDbConnection, _
                                        ByVal pFilename As String, _
                                        ByVal pTestItem As fbTestItem, _
                                        ByVal pLabel As ToolStripStatusLabel, _
                                        ByVal pLog As TextBox) As Boolean
        '----------------------------------------------------------------
        '機能：CSVファイルから生徒・成績データをインポートする関数
        ' 引数：pConn（IN）：OleDbConnection
        '       pFilename（IN）：ファイル名
        '       pTestItem（IN）：テスト情報
        ' 戻値：true：インポートしたデータあり
        '----------------------------------------------------------------
        Dim idx As Integer = 0
        Dim i As Integer = 0
        Dim mCount As Integer = 0
        Dim rCount As Integer = 0
        Dim vFields() As String
        Dim maps As ArrayList = Nothing
        Dim vItem As studentItem = Nothing
        Dim vResults As ArrayList = Nothing
        Dim vStudent As studentItem = Nothing
        Dim line As String = String.Empty
        Dim lc As Integer = 0

        Try
            Using pReader As New StreamReader(pFilename, System.Text.Encoding.GetEncoding("Shift_JIS"))
                line = pReader.ReadLine()

                Do While line Is Nothing = False
                    '1行目はタイトルフィールドを取得する
                    If lc < 1 Then
                        ' maps is built only from the first line and is shared by every row that
                        ' follows, so its length fixes how many scores are read from each row.
                        maps = getPeriodMapWithoutExcel(line)
                    Else
                        'vFields(14)問1～
                        vFields = line.Split(",")
                        If vFields.Count >= IMPORT_RESULTDATA_FIELDS Then
                            vItem = New studentItem
                            If vFields(11).Trim() <> String.Empty Then
                                vItem.Name = vFields(11).Trim()
                            End If
                            vItem.SchoolLevel = New schoolLevelItem
                            vItem.SchoolLevel.SchCode = pTestItem.TestHeader.SchLvl.SchCode
                            ' Field 7 becomes the level according to the test's school: Primary
                            ' uses it as is, Junior subtracts 10 and High subtracts 20. For
                            ' example, 12 gives level 2 on a Junior test and 23 gives level 3 on a
                            ' High test. Any other school code leaves Level unset.
                            Select Case vItem.SchoolLevel.SchCode
                                Case schoolLevelItem.SCHOOL_CODE.Primary
                                    vItem.SchoolLevel.Level = CInt(vFields(7))
                                Case schoolLevelItem.SCHOOL_CODE.Junior
                                    vItem.SchoolLevel.Level = CInt(vFields(7)) - 10
                                Case schoolLevelItem.SCHOOL_CODE.High
                                    vItem.SchoolLevel.Level = CInt(vFields(7)) - 20
                            End Select
                            If vFields(5).Trim() <> String.Empty Then
                                vItem.SchoolCode = vFields(5).Trim()
                            End If
                            If vFields(6).Trim() <> String.Empty Then
                                vItem.SchoolName = vFields(6).Trim()
                            End If
                            If vFields(8).Trim() <> String.Empty Then
                                vItem.ClassName = vFields(8).Trim()
                            End If
                            If vFields(9).Trim() <> String.Empty Then
                                If IsNumeric(vFields(9).Trim()) Then
                                    vItem.SheetNo = CInt(vFields(9).Trim())
                                End If
                            End If
                            If vFields(10).Trim() <> String.Empty Then
                                If IsNumeric(vFields(10).Trim()) Then
                                    vItem.sex = CInt(vFields(10).Trim())
                                End If
                            End If
                            If vFields(4).Trim() <> String.Empty Then
                                vItem.PersonCode = vFields(4).Trim()
                            End If
                            ' The student is looked up by profile. If none is found, a new student
                            ' gets a code one above studentCtrl.getMaxIdx and is inserted;
                            ' otherwise the existing code is reused, so the results attach to the
                            ' same record.
                            vStudent = studentItem.getDataByProfile(pConn, vItem)
                            If vStudent Is Nothing Then
                                vItem.UnqCode = (studentCtrl.getMaxIdx(pConn) + 1L).ToString()
                                vItem.Add(pConn)
                            Else
                                vItem.UnqCode = vStudent.UnqCode
                            End If
                            If vResults Is Nothing = False Then
                                vResults = Nothing
                            End If
                            vResults = New ArrayList
                            ' Scores come from field 14 onward, one per entry in maps, so each row
                            ' needs at least 14 + maps.Count fields. A blank or non-numeric score
                            ' becomes 0, which keeps vResults the same length as maps.
                            For idx = 0 To maps.Count - 1
                                'result 
                                If vFields(idx + 14).Trim() = String.Empty Then
                                    vResults.Add(0)
                                Else
                                    If IsNumeric(vFields(idx + 14).Trim()) = True Then
                                        vResults.Add(CInt(vFields(idx + 14).Trim()))
                                    Else
                                        vResults.Add(0)
                                    End If
                                End If
                            Next
                            '生徒成績データをインポート
                            fbResultItem.deleteTestResult(pConn, pTestItem, vItem)
                            ' The student's earlier results for this test were deleted just before
                            ' this call, so a repeated import replaces them instead of adding a
                            ' second set.
                            fbResultItem.addFromImportData(pConn, pTestItem, vItem, vResults, maps)
                            mCount += 1
                            'インポート中の生徒を表示
                            rCount += 1
                            i += 1
                            pLabel.Text = "生徒・成績データのインポート中です。しばらくお待ちください。（" & rCount.ToString & "件検索 " & mCount.ToString & "件完了）"
                            Application.DoEvents()
                        End If
                    End If
                    lc += 1
                    line = pReader.ReadLine()
                Loop
                pReader.Close()
            End Using
            ' A file with only a header, or with no row of at least 15 fields, returns False, and
            ' the caller logs that there was nothing to import.
            Return (mCount > 0)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' importStudentAndResultWithoutExcel
    ''' <summary>
    ''' Reads question numbers from the header line, starting at index 14, which is the 15th column.
    ''' It stops at the end of the line or at the first column that does not contain "問". For a
    ''' header ending in "問1,問2,問3", the list is 1, 2, 3.
    ''' </summary>
    Public Shared Function getPeriodMapWithoutExcel(ByVal pLine As String) As ArrayList
        '----------------------------------------------------------------
        '機能：CSVファイルの見出し行から時限・設問数の情報を取得する関数
        ' 引数：pLine（IN）：見出し行
        ' 戻値：ArrayList：設問番号リスト
        '----------------------------------------------------------------
        Dim vList As ArrayList = Nothing
        Dim rCount As Integer = 0
        Dim vColumns() As String = Nothing

        Try
            vList = New ArrayList
            rCount = 14
            vColumns = pLine.Split(",")
            Do
                '15列目からCellを調査する
                If vColumns.Count - 1 < rCount OrElse vColumns(rCount).IndexOf("問") < 0 Then
                    Exit Do
                Else
                    ' Only the character "問" is removed before CInt, so a heading such as "問1a"
                    ' throws. The order of the list is the order in which scores are read from
                    ' each row.
                    vList.Add(CInt(vColumns(rCount).Replace("問", String.Empty)))
                End If
                rCount += 1
            Loop
            Return vList
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getPeriodMapWithoutExcel
    ''' <summary>
    ''' Builds the PDF path by plain concatenation; for test code 2,032,120 the result is pLsdtPath
    ''' followed by \fkpo\fk2032120.pdf. pLsdtPath must not end with a backslash, otherwise the
    ''' separator is doubled.
    ''' </summary>
    Public Shared Function getPointPdfPath(ByVal pLsdtPath As String, pItem As fbTestItem) As String
        '----------------------------------------------------------------
        '機能：得点別正答率表のPDFパスを返す。
        ' 引数：pLsdtPath（IN）：lsDentakuwo
        '　　　pItem（IN）：学力調査情報
        ' 戻値：String
        '----------------------------------------------------------------
        Dim sb As StringBuilder

        '得点別正答率表PDFの場合は\lsdt\fkpo\fk[test_code].pdf
        sb = New StringBuilder
        sb.Append(pLsdtPath)
        sb.Append("\")
        sb.Append("fkpo")
        sb.Append("\")
        sb.Append("fk")
        sb.Append(pItem.TestCode.ToString())
        sb.Append(".pdf")
        Return sb.ToString
    End Function ' getPointPdfPath

#Region "EXCELファイルをインポートする関数"
    Public Shared Function ImportAnalyzedData(ByVal pConn As OleDbConnection, _
                                              ByVal pFileName As String, _
                                              ByVal pLabel As ToolStripStatusLabel, _
                                              ByVal pLog As TextBox) As ArrayList
        '----------------------------------------------------------------
        '機能：作成関数
        ' 引数：pConn（IN）：OleDbConnection
        '      pFileName（IN）：ファイル名
        ' 戻値：ArrayList：作成したテスト情報リスト
        '----------------------------------------------------------------
        Dim rst As Integer = 0
        Dim excel As Object = Nothing
        Dim fs As Object = Nothing
        Dim fb As Object = Nothing
        Dim books As Object = Nothing
        Dim resultSheet As Object = Nothing

        Dim startIdx As Integer = 0
        Dim vKey As String = String.Empty
        Dim holdKey As String = String.Empty
        Dim vItem As fbTestItem = Nothing
        Dim vPItem As fbPeriodItem = Nothing
        Dim vName As System.Text.StringBuilder = Nothing
        Dim holdTest As String = String.Empty
        Dim createdList As ArrayList = Nothing

        Try
            pLabel.Text = String.Empty
            'Excelファイルを開く
            excel = CreateObject("Excel.Application")
            ' Excel runs hidden with alerts turned off, so no dialog stops and waits for input
            ' during the import.
            excel.Visible = False
            excel.DisplayAlerts = False
            books = excel.Workbooks
            fs = books.open(pFileName)
            'レコード内容
            resultSheet = fs.worksheets
            ' Looking up a sheet name that does not exist in the workbook throws, which ends the
            ' import before any row is read.
            fb = resultSheet.item("S_小問マスタ")
            startIdx = 11
            createdList = New ArrayList
            Do
                ' Only column A decides where the data ends; see the note on getKey for the
                ' columns that must also be filled.
                If fb.range("A" & startIdx.ToString()).value Is Nothing Then
                    Exit Do
                Else
                    ' The Excel key joins columns A to F. It includes the test name in C, while
                    ' the CSV key joins fields 0, 1, 3, 4 and 5.
                    vKey = getKey(fb, startIdx)
                    If holdKey <> vKey Then
                        '前に設定されたテスト情報と現在のテスト情報が異なる場合
                        If vItem Is Nothing = False Then
                            '新しいテスト情報が問題なければインポート
                            vItem.addData(pConn)
                            If vItem.Periods Is Nothing = False Then
                                fbPeriodItem.bulkAddData(pConn, vItem.TestCode, TEST_DIV.Feedback, vItem.Periods)
                                createdList.Add(vItem)
                            End If
                            showLog(pLog, "[" & vItem.TestName & "]の小問データをインポートしました。")
                            showLog(pLog, String.Empty)
                        End If
                        vItem = Nothing
                        vItem = getTestProfile(fb, startIdx, pConn)
                        holdKey = vKey
                    End If
                    If holdTest <> vItem.TestName Then
                        showLog(pLog, "[" & vItem.TestName & "]の小問データをインポート中・・・")
                        holdTest = vItem.TestName
                    End If
                    'テスト情報が取得できている場合
                    vPItem = New fbPeriodItem
                    ' Columns G and J are converted without a Nothing check, so both must be
                    ' filled on every data row.
                    vPItem.PeriodCode = CInt(fb.range("G" & startIdx.ToString()).value.ToString())
                    vName = New System.Text.StringBuilder
                    If fb.range("L" & startIdx.ToString()).value Is Nothing = False Then
                        vName.Append(fb.range("L" & startIdx.ToString()).value.ToString().Trim())
                    End If
                    vPItem.PeriodName = vName.ToString
                    If fb.range("H" & startIdx.ToString()).value Is Nothing = False Then
                        vPItem.PeriodBigName = fb.range("H" & startIdx.ToString()).value.ToString().Trim()
                    End If
                    If fb.range("I" & startIdx.ToString()).value Is Nothing = False Then
                        vPItem.PeriodSubName = fb.range("I" & startIdx.ToString()).value.ToString()
                    End If
                    vPItem.QuestionCount = CInt(fb.range("J" & startIdx.ToString()).value.ToString())
                    vPItem.QuestionPoint = vPItem.QuestionCount
                    vPItem.QuestionLevel = 2
                    If vItem.Periods Is Nothing Then
                        vItem.Periods = New ArrayList
                    End If
                    vItem.Periods.Add(vPItem)
                    startIdx = startIdx + 1
                    rst += 1
                    pLabel.Text = "小問データのインポート中です。しばらくお待ちください。（" & rst.ToString & "件完了）"
                    Application.DoEvents()
                End If
            Loop
            'インポート終了
            If vItem Is Nothing = False Then
                vItem.addData(pConn)
                If vItem.Periods Is Nothing = False Then
                    fbPeriodItem.bulkAddData(pConn, vItem.TestCode, TEST_DIV.Feedback, vItem.Periods)
                    createdList.Add(vItem)
                End If
                showLog(pLog, "[" & vItem.TestName & "]の小問データをインポートしました。")
                showLog(pLog, String.Empty)
            End If
            pLabel.Text = "小問データのインポートが終了しました。"
            Application.DoEvents()
            showLog(pLog, "小問データのインポートが終了しました。")
            showLog(pLog, String.Empty)
            Return createdList
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            fb = Nothing
            resultSheet = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            If books Is Nothing = False Then
                books = Nothing
            End If
            If excel Is Nothing = False Then
                excel.Quit()
                excel = Nothing
            End If
            ' Dropping the variables and then running finalizers and a collection twice lets the
            ' runtime release the COM references it holds, so the Excel process can exit after
            ' Quit.
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            Dim vProc As System.Diagnostics.Process
            ' GetProcessesByName returns every process with that name, so this loop also ends
            ' Excel instances that were opened outside this method.
            For Each vProc In System.Diagnostics.Process.GetProcessesByName("EXCEL")
                vProc.Kill()
            Next
        End Try
    End Function ' ImportAnalyzedData
    ''' <summary>
    ''' Each cell is read with value.ToString, and the caller checks only column A. Columns B to F
    ''' must therefore be filled on every data row.
    ''' </summary>
    Private Shared Function getKey(ByVal pSheet As Object, ByVal pIdx As Integer) As String
        Dim sb As StringBuilder
        Try
            sb = New StringBuilder
            sb.Append(pSheet.range("A" & pIdx.ToString()).value.ToString())
            sb.Append("-")
            sb.Append(pSheet.range("B" & pIdx.ToString()).value.ToString())
            sb.Append("-")
            sb.Append(pSheet.range("C" & pIdx.ToString()).value.ToString())
            sb.Append("-")
            sb.Append(pSheet.range("D" & pIdx.ToString()).value.ToString())
            sb.Append("-")
            sb.Append(pSheet.range("E" & pIdx.ToString()).value.ToString())
            sb.Append("-")
            sb.Append(pSheet.range("F" & pIdx.ToString()).value.ToString())
            Return sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getKey
    ''' <summary>
    ''' Builds a test from one sheet row in the same way getTestProfileWithoutExcel does from CSV
    ''' fields. Columns A, B, D, E and F take the places of fields 0, 1, 3, 4 and 5 in TestCode,
    ''' column C holds the name, D and E give the school level, and F is the test subject code.
    ''' Because the Excel key includes the name, two rows with equal codes but different names start
    ''' separate items with the same TestCode.
    ''' </summary>
    Private Shared Function getTestProfile(ByVal pSheet As Object, ByVal pIdx As Integer, ByVal pConn As OleDbConnection) As fbTestItem
        '----------------------------------------------------------------
        '機能：フィードバックテストのヘッダー情報を取得する
        ' 引数：pSheet（IN）Sheetオブジェクト
        '       pIdx（IN）：行インデックス
        '       pConn（IN）：OleDbConnection
        ' 戻値：fbTestItem：生成されたフィードバックテスト情報 
        '----------------------------------------------------------------
        Dim vItem As fbTestItem = Nothing
        Dim vSubject As fbTestSubject = Nothing

        Try
            vItem = New fbTestItem
            vItem.TestHeader = New fbTestHeaderItem
            vItem.TestCode = CInt(pSheet.range("A" & pIdx.ToString()).value.ToString()) * 1000000
            vItem.TestCode += CInt(pSheet.range("B" & pIdx.ToString()).value.ToString()) * 10000
            vItem.TestCode += CInt(pSheet.range("D" & pIdx.ToString()).value.ToString()) * 1000
            vItem.TestCode += CInt(pSheet.range("E" & pIdx.ToString()).value.ToString()) * 100
            'データを抽出する
            vItem.TestCode += CInt(pSheet.range("F" & pIdx.ToString()).value.ToString())
            vItem.TestDiv = TEST_DIV.Feedback
            vItem.TestName = pSheet.range("C" & pIdx.ToString()).value.ToString().Trim()
            vItem.TestHeader.SchLvl = New schoolLevelItem(CInt(pSheet.range("D" & pIdx.ToString()).value.ToString()), _
                                                          CInt(pSheet.range("E" & pIdx.ToString()).value.ToString()))
            vItem.TestHeader.TestSubjectCode = CInt(pSheet.range("F" & pIdx.ToString()).value.ToString())
            vSubject = fbTestSubject.getTestSubject(pConn, CInt(pSheet.range("F" & pIdx.ToString()).value.ToString()))
            ' The translation of the subject code is the same as on the CSV path: 10 gives 15, 21
            ' or 31, and 20 to 24 give 12, 22 or 32, for Primary, Junior and High.
            Select Case CInt(pSheet.range("F" & pIdx.ToString()).value.ToString)
                Case 10
                    Select Case vItem.TestHeader.SchLvl.SchCode
                        Case schoolLevelItem.SCHOOL_CODE.Primary
                            vItem.TestHeader.SubjectCode = 15
                        Case schoolLevelItem.SCHOOL_CODE.Junior
                            vItem.TestHeader.SubjectCode = 21
                        Case schoolLevelItem.SCHOOL_CODE.High
                            vItem.TestHeader.SubjectCode = 31
                    End Select
                Case 20, 21, 22, 23, 24
                    Select Case vItem.TestHeader.SchLvl.SchCode
                        Case schoolLevelItem.SCHOOL_CODE.Primary
                            vItem.TestHeader.SubjectCode = 12
                        Case schoolLevelItem.SCHOOL_CODE.Junior
                            vItem.TestHeader.SubjectCode = 22
                        Case schoolLevelItem.SCHOOL_CODE.High
                            vItem.TestHeader.SubjectCode = 32
                    End Select
            End Select
            vItem.Periods = New ArrayList
            Return vItem
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getTestProfile
#End Region
#Region "生徒・成績データをインポートする関数"
    ''' <summary>
    ''' Opens the workbook once. For each test it has the header set NameForImport with the " 正誤一覧"
    ''' suffix, then scans every sheet for a name equal to that value and imports each match with
    ''' importStudentAndResult. Tests without a matching sheet are passed over without a log line.
    ''' Excel is closed and its processes ended in Finally, as in ImportAnalyzedData.
    ''' </summary>
    Public Shared Sub ImportStudentData(ByVal pConn As OleDbConnection, _
                                    ByVal pFileName As String, _
                                    ByVal pTestItems As ArrayList, _
                                    ByVal pLabel As ToolStripStatusLabel, _
                                    ByVal pLog As TextBox)
        '----------------------------------------------------------------
        '機能：分析・解析ツールから出力されたExcelファイルから生徒・成績データを
        '　　　インポートするメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pFileName（IN）：ファイル名
        '       pTestItems（IN）：テスト情報リスト
        '       pLabel（IN）：ラベル・オブジェクト
        '       pLog（IN/OUT）：ログテキストボックス
        ' 戻値：なし
        '----------------------------------------------------------------
        Dim excel As Object = Nothing
        Dim fs As Object = Nothing
        Dim books As Object = Nothing
        Dim resultSheet As Object = Nothing
        Dim item As fbTestItem
        Dim srcSheet As Object

        Try
            pLabel.Text = String.Empty
            'Excelファイルを開く
            excel = CreateObject("Excel.Application")
            excel.Visible = False
            excel.DisplayAlerts = False
            books = excel.Workbooks
            fs = books.open(pFileName)
            'レコード内容
            resultSheet = fs.worksheets
            ' NameForImport is set again for each test before the sheets are scanned, so the
            ' comparison below always uses the current test's name.
            For Each item In pTestItems
                '成績データのシート名を作成 
                item.TestHeader.setNameForImport(pConn, " 正誤一覧")
                '指定されたシートを検索
                For Each srcSheet In resultSheet
                    ' The sheet name must match exactly, including the space at the start of the
                    ' suffix.
                    If srcSheet.name.ToString() = item.TestHeader.NameForImport Then
                        showLog(pLog, "[" & item.TestName & "]の生徒・成績データをインポート中・・・")
                        '成績データをインポートする
                        If importStudentAndResult(pConn, srcSheet, item, pLabel, pLog) = True Then
                            showLog(pLog, "[" & item.TestName & "]の生徒・成績データのインポート処理が終了しました。")
                        Else
                            showLog(pLog, "[" & item.TestName & "]にはインポート対象のデータがありませんでした。")
                        End If
                        showLog(pLog, String.Empty)
                    End If
                Next
            Next
            pLabel.Text = "生徒・成績データのインポートが終了しました。"
            Application.DoEvents()
            showLog(pLog, "生徒・成績データのインポートが終了しました。")
            showLog(pLog, String.Empty)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            resultSheet = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            If books Is Nothing = False Then
                books = Nothing
            End If
            If excel Is Nothing = False Then
                excel.Quit()
                excel = Nothing
            End If
            ' As in ImportAnalyzedData, collecting twice releases the COM references before every
            ' process named EXCEL is ended.
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            Dim vProc As System.Diagnostics.Process
            For Each vProc In System.Diagnostics.Process.GetProcessesByName("EXCEL")
                vProc.Kill()
            Next
        End Try
    End Sub ' ImportStudentData
    Private Shared Function importStudentAndResult(ByVal pConn As OleDbConnection, _
                                        ByVal pSheet As Object, _
                                        ByVal pTestItem As fbTestItem, _
                                        ByVal pLabel As ToolStripStatusLabel, _
                                        ByVal pLog As TextBox) As Boolean
        '----------------------------------------------------------------
        '機能：エクセルファイルの生徒解答状況データシートから取得間の生徒・結果データを
        '　　　インポートするメソッド
        ' 引数：pConn（IN）：OleDbConnection
        '       pSheet（IN）シートオブジェクト
        '       pTestItem（IN）：テスト情報
        ' 戻値：true：インポートしたデータあり
        '----------------------------------------------------------------
        Dim idx As Integer = 0
        Dim i As Integer = 0
        Dim mCount As Integer = 0
        Dim rCount As Integer = 0
        Dim maps As ArrayList = Nothing
        Dim vItem As studentItem = Nothing
        Dim vResults As ArrayList = Nothing
        Dim vStudent As studentItem = Nothing

        Try
            i = 5
            maps = getPeriodMap(pSheet)
            Do
                If pSheet.range("A" & i.ToString()).value Is Nothing Then
                    Exit Do
                Else
                    vItem = New studentItem
                    If pSheet.range("L" & i.ToString()).value Is Nothing = False Then
                        vItem.Name = pSheet.range("L" & i.ToString()).value.ToString()
                    End If
                    vItem.SchoolLevel = New schoolLevelItem
                    vItem.SchoolLevel.SchCode = pTestItem.TestHeader.SchLvl.SchCode
                    ' Column H becomes the level: Primary as is, Junior minus 10, High minus 20.
                    ' The cell is converted without a Nothing check, so it must be filled on every
                    ' student row.
                    Select Case vItem.SchoolLevel.SchCode
                        Case schoolLevelItem.SCHOOL_CODE.Primary
                            vItem.SchoolLevel.Level = CInt(pSheet.range("H" & i.ToString()).value.ToString())
                        Case schoolLevelItem.SCHOOL_CODE.Junior
                            vItem.SchoolLevel.Level = CInt(pSheet.range("H" & i.ToString()).value.ToString()) - 10
                        Case schoolLevelItem.SCHOOL_CODE.High
                            vItem.SchoolLevel.Level = CInt(pSheet.range("H" & i.ToString()).value.ToString()) - 20
                    End Select
                    If pSheet.range("F" & i.ToString()).value Is Nothing = False Then
                        vItem.SchoolCode = pSheet.range("F" & i.ToString()).value.ToString()
                    End If
                    If pSheet.range("G" & i.ToString()).value Is Nothing = False Then
                        vItem.SchoolName = pSheet.range("G" & i.ToString()).value.ToString()
                    End If
                    If pSheet.range("I" & i.ToString()).value Is Nothing = False Then
                        vItem.ClassName = pSheet.range("I" & i.ToString()).value.ToString()
                    End If
                    If pSheet.range("J" & i.ToString()).value Is Nothing = False Then
                        If IsNumeric(pSheet.range("J" & i.ToString()).value.ToString()) Then
                            vItem.SheetNo = CInt(pSheet.range("J" & i.ToString()).value.ToString())
                        End If
                    End If
                    If pSheet.range("K" & i.ToString()).value Is Nothing = False Then
                        If IsNumeric(pSheet.range("K" & i.ToString()).value.ToString()) Then
                            vItem.sex = CInt(pSheet.range("K" & i.ToString()).value.ToString())
                        End If
                    End If
                    If pSheet.range("E" & i.ToString()).value Is Nothing = False Then
                        vItem.PersonCode = pSheet.range("E" & i.ToString()).value.ToString()
                    End If
                    ' A student matched by profile keeps its existing code. Otherwise a new code
                    ' one above studentCtrl.getMaxIdx is assigned and the student is inserted.
                    vStudent = studentItem.getDataByProfile(pConn, vItem)
                    If vStudent Is Nothing Then
                        vItem.UnqCode = (studentCtrl.getMaxIdx(pConn) + 1L).ToString()
                        vItem.Add(pConn)
                    Else
                        vItem.UnqCode = vStudent.UnqCode
                    End If
                    If vResults Is Nothing = False Then
                        vResults = Nothing
                    End If
                    vResults = New ArrayList
                    ' cells takes a row and a 1-based column, so idx 0 reads column 15, the same
                    ' 15th column that the CSV path reads as field 14. An empty cell adds 0.
                    For idx = 0 To maps.Count - 1
                        'result 
                        If pSheet.cells(i, idx + IMPORT_RESULTDATA_FIELDS).value Is Nothing Then
                            vResults.Add(0)
                        Else
                            If IsNumeric(pSheet.cells(i, idx + IMPORT_RESULTDATA_FIELDS).value.ToString()) Then
                                vResults.Add(CInt(pSheet.cells(i, idx + IMPORT_RESULTDATA_FIELDS).value.ToString()))
                            End If
                        End If
                    Next

                    '生徒成績データをインポート
                    fbResultItem.deleteTestResult(pConn, pTestItem, vItem)
                    ' Deleting the earlier results first means that importing the same sheet again
                    ' replaces this student's results for the test.
                    fbResultItem.addFromImportData(pConn, pTestItem, vItem, vResults, maps)
                    mCount += 1
                    'インポート中の生徒を表示
                    rCount += 1
                    i += 1
                    pLabel.Text = "生徒・成績データのインポート中です。しばらくお待ちください。（" & rCount.ToString & "件検索 " & mCount.ToString & "件完了）"
                    Application.DoEvents()
                End If
            Loop
            Return (mCount > 0)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' importStudentAndResult
    ''' <summary>
    ''' Reads the question numbers from row 4, starting at column 15 and moving right until a cell
    ''' is empty or does not contain "問". Cells reading 問1, 問2 and 問3 followed by an empty cell give
    ''' 1, 2, 3, and this order is the order in which scores are read from each student row.
    ''' </summary>
    Public Shared Function getPeriodMap(ByVal pSheet As Object) As ArrayList
        '----------------------------------------------------------------
        '機能：Excelファイルのヘッダ情報から時限・設問数の情報を取得する関数
        ' 引数：pSheet（IN）：シートオブジェクト
        ' 戻値：ArrayList：設問番号リスト
        '----------------------------------------------------------------
        Dim vList As ArrayList = Nothing
        Dim rCount As Integer = 0

        Try
            vList = New ArrayList
            rCount = IMPORT_RESULTDATA_FIELDS
            Do
                '15列目からCellを調査する
                If pSheet.cells(4, rCount).value Is Nothing Then
                    Exit Do
                ElseIf pSheet.cells(4, rCount).value.ToString.IndexOf("問") < 0 Then
                    Exit Do
                Else
                    ' Only "問" is stripped before CInt, so a heading with any other text left over
                    ' throws and ends the student import for the whole workbook.
                    vList.Add(CInt(pSheet.cells(4, rCount).value.ToString().Replace("問", String.Empty)))
                End If
                rCount += 1
            Loop
            Return vList
        Catch ex As Exception
            Throw ex
        End Try
    End Function ' getPeriodMap
#End Region
#End Region

End Class
End Namespace
