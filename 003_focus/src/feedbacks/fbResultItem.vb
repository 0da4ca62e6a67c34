' Reads, writes and summarises rows of the fb_result table, where each row holds one score for one
' student (unq_code) on one test code, test division and period code. getAllData and getResultItem
' run parameterised OleDb queries on the caller's connection and turn each row into an
' fbResultItem through getItem. getItem either looks the student up or reuses the student it is
' given. importData parses a Shift_JIS CSV in two passes: the first keeps lines naming a known
' student and test, and the second builds a period-to-score map per line that the
' transaction-taking addFromImportData overload inserts. Each method that creates a command,
' reader or transaction hands it to DestroyDB in a Finally block and rethrows any exception.
Imports focus.forms
Imports focus.students

Namespace feedbacks

    ''' <summary>
    ''' Holds one student's score from an fb_result row; the row's test, division and period codes
    ''' are not kept on the item, so callers must remember which ones they asked for.
    ''' </summary>
    Public Class fbResultItem
        ''' <summary>
        ''' Stays Nothing until set; getItem assigns it either from a lookup by the row's unq_code
        ''' or from the student passed in.
        ''' </summary>
        Private vStudent As focus.students.studentItem = Nothing
        ''' <summary>
        ''' Defaults to 0, so an item built outside getItem reads as a zero score until Score is
        ''' set.
        ''' </summary>
        Private vScore As Integer = 0

        Public Property Student As focus.students.studentItem
            Get
                Return vStudent
            End Get
            Set(value As focus.students.studentItem)
                vStudent = value
            End Set
        End Property
        Public Property Score As Integer
            Get
                Return vScore
            End Get
            Set(value As Integer)
                vScore = value
            End Set
        End Property

        ''' <summary>
        ''' Get all test result.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pTestCode">Test Code</param>
        ''' <param name="pPeriodCode">Period Code</param>
        ''' <returns>ArrayList</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection, _
                            ByVal pTestCode As Integer, _
                            ByVal pTestDiv As fbTestItem.TEST_DIV, _
                            ByVal pPeriodCode As Integer) As ArrayList
            ' Returns one fbResultItem per row for one test code, division and period, in unq_code
            ' order; when no row matches, the result is an empty ArrayList, not Nothing.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim Reader As OleDb.OleDbDataReader = Nothing
            Dim RtnItems As ArrayList = Nothing

            Try
                Cmd = pConn.CreateCommand

                Cmd.CommandText = "SELECT * " & _
                        "FROM fb_result " & _
                        "WHERE test_code = @p_test_code " & _
                        "AND test_div = @p_test_div " & _
                        "AND period_code = @p_period_code " & _
                        "ORDER BY unq_code "

                ' Parameters are added in the same order as the placeholders in the SQL; OleDb
                ' binds them by position, so reordering either side would swap the values.
                Cmd = setDbParameter(Cmd, "p_test_code", pTestCode)
                Cmd = setDbParameter(Cmd, "p_test_div", pTestDiv)
                Cmd = setDbParameter(Cmd, "p_period_code", pPeriodCode)

                Reader = Cmd.ExecuteReader

                RtnItems = New ArrayList

                Do While Reader.Read
                    ' Passing Nothing makes getItem look up each row's student by unq_code, so
                    ' every row costs one extra student query while this reader is still open.
                    RtnItems.Add(getItem(pConn, Reader, Nothing))
                Loop

                Return RtnItems

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on success and failure alike; Reader or Cmd may still be Nothing here if
                ' the failure came before they were assigned.
                DestroyDB(Reader, Cmd)
            End Try
        End Function

        ''' <summary>
        ''' Get item from data reader.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pDr">Data reader.</param>
        ''' <param name="pStudent">Student item.</param>
        ''' <remarks></remarks>
        Private Shared Function getItem(ByVal pConn As OleDb.OleDbConnection, _
                                ByVal pDr As OleDb.OleDbDataReader, _
                                Optional ByVal pStudent As studentItem = Nothing) As fbResultItem
            ' Builds one item from the reader's current row, so the caller must already have
            ' positioned the reader with Read; the student argument decides whether a database
            ' lookup happens.
            Dim RtnItem As fbResultItem = Nothing

            Try
                RtnItem = New fbResultItem

                ' getAllData passes Nothing and pays for a lookup per row, while getResultItem
                ' passes the student it already holds and skips the lookup.
                If pStudent Is Nothing Then
                    RtnItem.Student = focus.students.studentItem.getData(pConn, getDataFromDataReader(pDr, "unq_code", False, String.Empty))
                Else
                    RtnItem.Student = pStudent
                End If

                RtnItem.Score = getDataFromDataReader(pDr, "score", True, 0)

                Return RtnItem

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Get result rate.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pTestCode">Test code.</param>
        ''' <param name="pPeriodCode">period code.</param>
        ''' <param name="pPoints">Test points.</param>
        ''' <returns>Test Rate.</returns>
        ''' <remarks></remarks>
        Public Shared Function getResultRate(ByVal pConn As OleDb.OleDbConnection, _
                                            ByVal pTestCode As Integer, _
                                            ByVal pTestDiv As fbTestItem.TEST_DIV, _
                                            ByVal pPeriodCode As Integer, _
                                            ByVal pPoints As Integer, _
                                            ByVal pStudents As Specialized.OrderedDictionary) As Single

            ' Returns the listed students' average score as a percentage of pPoints, -1 when no
            ' student list is given, and 0 when none of them has a row.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim Reader As OleDb.OleDbDataReader = Nothing
            Dim SQL As Text.StringBuilder = Nothing

            Dim RtnRate As Single
            Dim TotalScore As Long = 0

            Dim Cnt As Integer = 0
            Dim TmpStudent As studentItem = Nothing

            Try
                ' Nothing and an empty dictionary both give -1, which keeps "no students" distinct
                ' from a real rate of 0.
                If pStudents Is Nothing Then
                    Return -1
                End If

                If pStudents.Count < 1 Then
                    Return -1
                End If

                Cmd = pConn.CreateCommand
                SQL = New Text.StringBuilder

                ' The query has no student filter; every row of this test, division and period is
                ' read and matched against pStudents in memory below.
                SQL.Append("SELECT * FROM fb_result WHERE ")
                SQL.Append("test_code = @p_test_code AND ")
                SQL.Append("test_div = @p_test_div AND ")
                SQL.Append("period_code = @p_period_code ")

                Cmd.CommandText = SQL.ToString

                Cmd = setDbParameter(Cmd, "p_test_code", pTestCode)
                Cmd = setDbParameter(Cmd, "p_test_div", pTestDiv)
                Cmd = setDbParameter(Cmd, "p_period_code", pPeriodCode)

                Reader = Cmd.ExecuteReader

                Do While Reader.Read

                    ' Each row is compared with the students in dictionary order; Exit For stops
                    ' at the first match, so a row is counted at most once even if two entries
                    ' share a code.
                    For Each k As String In pStudents.Keys
                        ' The OrderedDictionary indexer returns an Object that is converted on
                        ' assignment, so every value in pStudents must be a studentItem.
                        TmpStudent = pStudents(k)

                        If TmpStudent.UnqCode = getDataFromDataReader(Reader, "unq_code", False, String.Empty) Then
                            '対象生徒にてヒットした場合
                            TotalScore = TotalScore + getDataFromDataReader(Reader, "score", True, 0)
                            ' Cnt counts matched rows, not students, so a student with two rows
                            ' for this period adds two scores and two shares of pPoints.
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next

                Loop

                ' Without this guard the division below would be 0 / 0; returning 0 makes a group
                ' with no recorded results read as a 0 percent rate.
                If Cnt < 1 Then
                    Return 0
                End If

                ' The / operator works in Double, so nothing is truncated: scores 17, 18 and 20
                ' with pPoints 20 give 55 / 60 = 0.9167, which becomes 91.67 and rounds to 91.7.
                ' Math.Round uses banker's rounding at exact midpoints, and a pPoints of 0 yields
                ' infinity or NaN instead of an exception.
                RtnRate = Math.Round(((TotalScore / (Cnt * pPoints)) * 100), 1)

                Return RtnRate

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Reader, Cmd)
            End Try

        End Function

        ''' <summary>
        ''' Get test result by specified condition.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pTestCode">Test code.</param>
        ''' <param name="pTestDiv">Test division.</param>
        ''' <param name="pPeriodCode">Test period code.</param>
        ''' <param name="pStudent">Student item.</param>
        ''' <returns>ResultItem.</returns>
        ''' <remarks></remarks>
        Public Shared Function getResultItem(ByVal pConn As OleDb.OleDbConnection, _
                                          ByVal pTestCode As Integer, _
                                          ByVal pTestDiv As fbTestItem.TEST_DIV, _
                                          ByVal pPeriodCode As Integer, _
                                          ByVal pStudent As studentItem _
                                          ) As fbResultItem

            ' Fetches one student's score for a single test, division and period, or returns
            ' Nothing when that student has no such row.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim Reader As OleDb.OleDbDataReader = Nothing
            Dim SQL As Text.StringBuilder = Nothing

            Try
                Cmd = pConn.CreateCommand
                SQL = New Text.StringBuilder

                SQL.Append("SELECT * FROM fb_result WHERE ")
                SQL.Append("test_code = @p_test_code AND ")
                SQL.Append("test_div = @p_test_div AND ")
                SQL.Append("period_code = @p_period_code AND ")
                SQL.Append("unq_code = @p_unq_code ")

                Cmd.CommandText = SQL.ToString

                Cmd = setDbParameter(Cmd, "p_test_code", pTestCode)
                Cmd = setDbParameter(Cmd, "p_test_div", pTestDiv)
                Cmd = setDbParameter(Cmd, "p_period_code", pPeriodCode)
                ' pStudent must not be Nothing, or reading UnqCode throws before the query runs.
                Cmd = setDbParameter(Cmd, "p_unq_code", pStudent.UnqCode)

                Reader = Cmd.ExecuteReader

                ' Only the first row is read; any further rows for the same key are ignored.
                If Reader.Read Then
                    ' The caller's student object is attached to the item as is, so no second
                    ' lookup is made.
                    Return getItem(pConn, Reader, pStudent)
                Else
                    Return Nothing
                End If

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Reader, Cmd)
            End Try
        End Function

        ''' <summary>
        ''' Import from CSV.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pFileName">File name.</param>
        ''' <remarks></remarks>
        Public Shared Sub importData(ByVal pConn As OleDb.OleDbConnection, _
                                  ByVal pFileName As String, _
                                  ByVal pBar As ProgressBar, _
                                  ByVal pLog As TextBox)
            ' Imports feedback scores from a CSV file with a header line; all accepted rows are
            ' written in one transaction, and a failure part-way rolls back every insert made so
            ' far.
            Dim Arr() As String
            Dim Data As String = String.Empty
            Dim Results As ArrayList = Nothing
            Dim TestPeriods As Hashtable = Nothing
            Dim ValueMap As Hashtable = Nothing
            Dim Reader As IO.StreamReader = Nothing
            Dim Students As ArrayList = Nothing
            Dim Cnt As Integer = 0
            Dim UnqCode As String = String.Empty
            Dim TestCode As Integer = 0
            Dim Periods As Integer = 0
            Dim Tr As OleDb.OleDbTransaction = Nothing

            Try
                showLog(pLog, "成績情報インポートの準備中・・・")
                '生徒情報のロード
                Students = focus.students.studentCtrl.getAllUnqCode(pConn)
                'テスト回数のロード
                TestPeriods = fbTestItem.getTestPeriodInfo(pConn, fbTestItem.TEST_DIV.Feedback)

                showLog(pLog, "成績情報の読み取りを開始します。")
                ' The whole file is read and filtered before any database write, so Results holds
                ' only lines already known to name a student and a test.
                Reader = New IO.StreamReader(pFileName, Text.Encoding.GetEncoding("Shift_JIS"))

                Results = New ArrayList

                'Read Line
                Data = Reader.ReadLine

                ' ReadLine returns Nothing at end of file, and VB treats Nothing as equal to an
                ' empty string, so the loop stops at end of file or at the first blank line,
                ' whichever comes first.
                Do While Not Data = String.Empty

                    ' Cnt is zero only for the first line, which is skipped as a header.
                    If Cnt > 0 Then
                        Arr = Split(Data, ",")

                        '列に過不足がある場合はスキップ
                        If Arr.Count >= 4 Then

                            '学生がマスタに存在しない場合はスキップ
                            If Students.Contains(Arr(0)) Then

                                'テスト情報にない場合はスキップ
                                If TestPeriods.ContainsKey(Arr(1)) Then

                                    'インポートデータストック
                                    Results.Add(Data)

                                End If
                            End If
                        End If

                    End If

                    Cnt = Cnt + 1

                    Data = Reader.ReadLine
                Loop

                If Results.Count > 0 Then
                    showLog(pLog, "成績情報のインポートを開始します。")
                    ' The bar is sized to the filtered line count and advanced once per line
                    ' below, including lines that end up inserting nothing, so it finishes full.
                    initializeProgressBar(pBar, Results.Count, True)

                    ' Reused for every line and cleared before each one; it maps a period number,
                    ' as a string, to that period's parsed score.
                    ValueMap = New Hashtable

                    For Each Line As String In Results
                        Arr = Split(Line, ",")

                        '主キーチェック・・・1列目を学年コードと仮定
                        If Students.Contains(Arr(0)) Then
                            ' These checks repeat the first pass and so hold for every stored
                            ' line; column 0 is the student's unique code and column 1 is the test
                            ' code.
                            UnqCode = Arr(0)

                            'テスト回数
                            If TestPeriods.Contains(Arr(1)) Then
                                ' Integer.Parse throws on a non-numeric test code, which sends
                                ' control to the Catch blocks and rolls back everything inserted
                                ' so far.
                                TestCode = Integer.Parse(Arr(1))
                                ' The stored period count for this test decides how many score
                                ' columns are looked for on the line.
                                Periods = CType(TestPeriods(Arr(1)), Integer)

                                ValueMap.Clear()
                                'テスト回数回ループ
                                For Cnt = 1 To Periods
                                    'チェック列数
                                    '列数：学年+テスト番号(opt_id)+得点 で１セット
                                    If Arr.Count >= ((Cnt * 2) + 2) Then

                                        '実態がある箇所のみ
                                        If Not ValueMap.ContainsKey(Cnt.ToString) Then
                                            ' Period Cnt takes its score from column Cnt*2+1, and
                                            ' the length check above ensures that column exists.
                                            ' For a line S1,5,x,80,y,75 with 3 periods, period 1
                                            ' reads 80 from column 3, period 2 reads 75 from
                                            ' column 5, and period 3 is dropped because the line
                                            ' has 6 columns, not 8. The even columns between the
                                            ' scores are not read.
                                            ValueMap.Add(Cnt.ToString, Integer.Parse(Arr((Cnt * 2) + 1)))
                                        End If

                                    End If
                                Next

                                ' The first pass kept only lines with four or more columns, so the
                                ' map can be empty here only when the test's period count is below
                                ' 1.
                                If ValueMap.Count > 0 Then
                                    '成績がある場合のみ
                                    If Tr Is Nothing Then
                                        'トランザクションが未開始な場合開始
                                        Tr = pConn.BeginTransaction
                                    End If

                                    ' The transaction is begun at the first line that has scores,
                                    ' so a file with nothing usable never opens one; every insert
                                    ' shares it, and the Commit below makes them visible together.
                                    addFromImportData(pConn, UnqCode, TestCode, fbTestItem.TEST_DIV.Feedback, ValueMap, Tr)
                                End If
                            End If

                        End If

                        incrementProgressBar(pBar, True)
                    Next

                    showLog(pLog, "成績情報のインポートが完了しました。")
                Else
                    showLog(pLog, "インポート対象の成績情報はありませんでした。")
                End If

                ' Tr stays Nothing when nothing was inserted, and in that case there is nothing to
                ' commit.
                If Not Tr Is Nothing Then
                    Tr.Commit()
                End If

            Catch ex As et7Exception
                ' Rollback undoes the inserts from all earlier lines, so the import is all or
                ' nothing.
                If Not Tr Is Nothing Then
                    Tr.Rollback()
                End If
                Throw ex
            Catch ex As Exception
                If Not Tr Is Nothing Then
                    Tr.Rollback()
                End If
                Throw ex
            Finally
                ' The file is closed whether the import succeeded or not; the transaction reaches
                ' DestroyDB only after its Commit or Rollback has run.
                If Not Reader Is Nothing Then
                    Reader.Close()
                End If
                DestroyDB(Nothing, Nothing, Tr)
            End Try
        End Sub

        ''' <summary>
        ''' Add from import data.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pUnqCode">Unique Code.</param>
        ''' <param name="pTestCode">Test Code.</param>
        ''' <param name="pTestDiv">Test Division.</param>
        ''' <param name="pScores">Test Scores.</param>
        ''' <param name="pTr">Transaction</param>
        ''' <remarks></remarks>
        Public Shared Sub addFromImportData(ByVal pConn As OleDb.OleDbConnection, _
                                        ByVal pUnqCode As String, _
                                        ByVal pTestCode As Integer, _
                                        ByVal pTestDiv As fbTestItem.TEST_DIV, _
                                        ByVal pScores As Hashtable, _
                                        ByVal pTr As OleDb.OleDbTransaction _
                                      )

            ' Inserts one fb_result row per entry in pScores for one student and test inside the
            ' caller's transaction; it neither commits nor rolls back, and leaves both to the
            ' caller, as importData does.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim SQL As Text.StringBuilder = Nothing
            Dim Key As String

            Try
                Cmd = pConn.CreateCommand
                ' The command must carry the caller's transaction, because OleDb refuses to
                ' execute a command on a connection with a pending transaction unless that
                ' transaction is assigned to it.
                Cmd.Transaction = pTr

                SQL = New Text.StringBuilder

                SQL.Append("INSERT INTO fb_result ")
                SQL.Append(" ( unq_code,test_code,test_div,period_code,score ) ")
                SQL.Append(" VALUES ")
                SQL.Append(" ( @p_unq_code,@p_test_code,@p_test_div,@p_period_code,@p_score ) ")

                Cmd.CommandText = SQL.ToString

                ' Hashtable enumeration order is unspecified, so rows go in no particular period
                ' order; each key must be a numeric string, and each value must convert to
                ' Integer.
                For Each Key In pScores.Keys
                    ' The same command is reused for every row, so the previous row's parameters
                    ' are cleared before the new ones are added.
                    Cmd.Parameters.Clear()

                    Cmd = setDbParameter(Cmd, "p_unq_code", pUnqCode)
                    Cmd = setDbParameter(Cmd, "p_test_code", pTestCode)
                    Cmd = setDbParameter(Cmd, "p_test_div", pTestDiv)
                    Cmd = setDbParameter(Cmd, "p_period_code", CType(Key, Integer))
                    Cmd = setDbParameter(Cmd, "p_score", CType(pScores(Key), Integer))
                    ' If any row fails, the rows already inserted for this student stay pending in
                    ' the transaction until the caller rolls back.
                    Cmd.ExecuteNonQuery()
                Next

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                ' Only the command is handed over; the transaction belongs to the caller and is
                ' left open.
                DestroyDB(Nothing, Cmd)
            End Try
        End Sub

        ''' <summary>
        ''' Delete test result by specific test and student.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pTestItem">Test Item</param>
        ''' <param name="pStudentItem">Student Item</param>
        ''' <remarks></remarks>
        Public Shared Sub deleteTestResult(ByVal pConn As OleDb.OleDbConnection, _
                                    ByVal pTestItem As fbTestItem, _
                                    ByVal pStudentItem As focus.students.studentItem)
            ' Removes all of a student's rows for one test in a single statement, with no
            ' transaction attached to the command.
            Dim Cmd As OleDb.OleDbCommand = Nothing

            Try
                Cmd = pConn.CreateCommand

                ' Removes this pupil's rows for every period of this test code and test division.
                Cmd.CommandText = "DELETE FROM fb_result " & _
                                    "WHERE unq_code = @p_unq_code " & _
                                    "AND test_code = @p_test_code " & _
                                    "AND test_div = @p_test_div "

                Cmd = setDbParameter(Cmd, "p_unq_code", pStudentItem.UnqCode)
                Cmd = setDbParameter(Cmd, "p_test_code", pTestItem.TestCode)
                Cmd = setDbParameter(Cmd, "p_test_div", pTestItem.TestDiv)

                ' Deleting rows that do not exist is not an error; the statement simply affects no
                ' rows.
                Cmd.ExecuteNonQuery()

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Nothing, Cmd)
            End Try
        End Sub

        ''' <summary>
        ''' Add from import data 2.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <param name="pTestItem">Test Item.</param>
        ''' <param name="pStudentItem">Student Item.</param>
        ''' <param name="pResults">Test Scores.</param>
        ''' <param name="pPeriodMap">Test Period Map.</param>
        ''' <remarks>テスト回対応版</remarks>
        Public Shared Sub addFromImportData(ByVal pConn As OleDb.OleDbConnection, _
                                        ByVal pTestItem As fbTestItem, _
                                        ByVal pStudentItem As focus.students.studentItem, _
                                        ByVal pResults As ArrayList, _
                                        ByVal pPeriodMap As ArrayList)
            ' Inserts one student's scores for one test in its own transaction, pairing pResults
            ' and pPeriodMap by position so that the n-th score goes with the n-th period code.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim Tr As OleDb.OleDbTransaction = Nothing
            Dim SQL As Text.StringBuilder = Nothing
            Dim Cnt As Integer = 0
            Dim Item As fbPeriodItem = Nothing

            Try
                Cmd = pConn.CreateCommand
                ' This overload begins its own transaction, so it cannot run while another
                ' transaction, such as importData's, is open on the same connection.
                Tr = pConn.BeginTransaction

                Cmd.Transaction = Tr

                SQL = New Text.StringBuilder
                SQL.Append("INSERT INTO fb_result ( ")
                SQL.Append("unq_code,test_code,test_div,period_code,score")
                SQL.Append(" ) VALUES ( ")
                SQL.Append("@p_unq_code,@p_test_code,@p_test_div,@p_period_code,@p_score")
                SQL.Append(" ) ")
                Cmd.CommandText = SQL.ToString

                ' The loop variable is not used; Cnt indexes both lists, so pPeriodMap needs at
                ' least as many entries as pResults, or the index throws and the whole insert is
                ' rolled back.
                For Each i As Integer In pResults
                    Cmd.Parameters.Clear()

                    Cmd = setDbParameter(Cmd, "p_unq_code", pStudentItem.UnqCode)
                    Cmd = setDbParameter(Cmd, "p_test_code", pTestItem.TestCode)
                    Cmd = setDbParameter(Cmd, "p_test_div", pTestItem.TestDiv)
                    Cmd = setDbParameter(Cmd, "p_period_code", CInt(pPeriodMap(Cnt)))

                    Item = Nothing
                    ' The period code is looked up in the test's own period list to decide whether
                    ' the score is kept.
                    For Each fbp As fbPeriodItem In pTestItem.Periods
                        If fbp.PeriodCode = CInt(pPeriodMap(Cnt)) Then
                            Item = fbp
                            Exit For
                        End If
                    Next

                    ' A period unknown to the test still gets a row, but with score 0. For test
                    ' periods {1,2,3}, a map {1,2,4} and results {70,80,90}, this inserts (1,70),
                    ' (2,80) and (4,0).
                    If Item Is Nothing Then
                        Cmd = setDbParameter(Cmd, "p_score", 0)
                    Else
                        Cmd = setDbParameter(Cmd, "p_score", CInt(pResults(Cnt)))
                    End If

                    Cmd.ExecuteNonQuery()

                    Cnt = Cnt + 1
                Next

                ' Commit is reached only after every row has succeeded; any failure rolls back all
                ' rows of this call.
                Tr.Commit()

            Catch ex As et7Exception
                If Not Tr Is Nothing Then
                    Tr.Rollback()
                End If

                Throw ex
            Catch ex As Exception
                If Not Tr Is Nothing Then
                    Tr.Rollback()
                End If

                Throw ex
            Finally
                ' By the time the transaction reaches DestroyDB, its Commit or Rollback has
                ' already run.
                DestroyDB(Nothing, Cmd, Tr)
            End Try

        End Sub
        ''' <summary>
        ''' Is Test result exists.
        ''' </summary>
        ''' <param name="pConn">Connection.</param>
        ''' <returns>Test result exists.</returns>
        ''' <remarks></remarks>
        Public Shared Function isExists(ByVal pConn As OleDb.OleDbConnection, _
                                 ByVal pTestCode As Integer, _
                                 ByVal pTestDiv As fbTestItem.TEST_DIV) As Boolean

            ' Reports whether any result row exists for a test code and division, across all
            ' periods and students.
            Dim Cmd As OleDb.OleDbCommand = Nothing
            Dim Reader As OleDb.OleDbDataReader = Nothing

            Try
                Cmd = pConn.CreateCommand

                Cmd.CommandText = "SELECT COUNT(*) AS cnt FROM fb_result " & _
                                  "WHERE test_code = @p_test_code " & _
                                  "AND test_div = @p_test_div"

                Cmd = setDbParameter(Cmd, "p_test_code", pTestCode)
                Cmd = setDbParameter(Cmd, "p_test_div", pTestDiv)

                Reader = Cmd.ExecuteReader

                If Reader.Read Then
                    ' COUNT(*) without GROUP BY returns one row even when no rows match, so the
                    ' answer comes from comparing the count with 0.
                    Return (getDataFromDataReader(Reader, "cnt", True, 0) > 0)
                Else
                    Return False
                End If

            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Reader, Cmd)
            End Try

        End Function

    End Class

End Namespace
