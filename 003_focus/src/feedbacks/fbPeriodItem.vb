' Represents one fb_period row for a test, identified by test code and division, and moves such
' rows between the database and memory. getAllData reads a test's rows in period_code order
' through getItem and can also load each period's results. getPeriodBigNames lists the distinct
' big names, and bulkAddData inserts a list of items in one transaction. On an instance,
' getAveragePoint and getAverageRate work on the loaded Results, and getReviewItems loads the
' section items linked to this period in t_review. Each database routine passes its reader,
' command and, where used, transaction to DestroyDB in Finally.
Option Explicit On
Option Strict On

Imports System.Text

Namespace feedbacks

Public Class fbPeriodItem

  Private vPeriodCode As Integer = 0
  Private vPeriodName As String = String.Empty
  Private vQuestionCount As Integer = 0
  Private vQuestionPoint As Integer = 0
  Private vQuestionLevel As Integer = 0
  ''' <summary>
  ''' Stays Nothing unless getAllData runs with pWithResult True or Results is set; the average
  ''' methods need it filled.
  ''' </summary>
  Private vResults As ArrayList = Nothing
  Private vPeriodSubName As String = String.Empty              'タイトル
  Private vPeriodBigName As String = String.Empty              '大項目名
  ''' <summary>
  ''' Maps to fb_period.average_correct, a column the uTplan upgrade adds to older databases.
  ''' </summary>
  Private vAverageCorrect As Single = 0

  Public Property PeriodCode() As Integer
    Get
      Return Me.vPeriodCode
    End Get
    Set(ByVal value As Integer)
      Me.vPeriodCode = value
    End Set
  End Property

  Public Property PeriodName() As String
    Get
      Return Me.vPeriodName
    End Get
    Set(ByVal value As String)
      Me.vPeriodName = value
    End Set
  End Property

  Public Property QuestionCount() As Integer
    Get
      Return Me.vQuestionCount
    End Get
    Set(ByVal value As Integer)
      Me.vQuestionCount = value
    End Set
  End Property

  Public Property QuestionPoint() As Integer
    Get
      Return Me.vQuestionPoint
    End Get
    Set(ByVal value As Integer)
      Me.vQuestionPoint = value
    End Set
  End Property

  Public Property QuestionLevel() As Integer
    Get
      Return Me.vQuestionLevel
    End Get
    Set(ByVal value As Integer)
      Me.vQuestionLevel = value
    End Set
  End Property

  Public Property Results() As ArrayList
    Get
      Return Me.vResults
    End Get
    Set(ByVal value As ArrayList)
      Me.vResults = value
    End Set
  End Property

  Public Property PeriodSubName() As String
    Get
      Return Me.vPeriodSubName
    End Get
    Set(ByVal value As String)
      Me.vPeriodSubName = value
    End Set
  End Property

  Public Property PeriodBigName() As String
    Get
      Return Me.vPeriodBigName
    End Get
    Set(ByVal value As String)
      Me.vPeriodBigName = value
    End Set
  End Property

  Public Property AverageCorrect() As Single
    Get
      Return Me.vAverageCorrect
    End Get
    Set(ByVal value As Single)
      Me.vAverageCorrect = value
    End Set
  End Property

  ''' <summary>
  ''' When pWithResult is True, each period's results come from a separate fbResultItem.getAllData
  ''' query issued while this reader is still open.
  ''' </summary>
  Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection,
                        ByVal pTestCode As Integer,
                        ByVal pTestDiv As fbTestItem.TEST_DIV,
                        Optional ByVal pWithResult As Boolean = False,
                        Optional ByVal pLabel As ToolStripStatusLabel = Nothing) As ArrayList

    Dim cmd As OleDb.OleDbCommand = Nothing
    Dim dr As OleDb.OleDbDataReader = Nothing
    Dim ret As ArrayList = Nothing
    Dim itm As fbPeriodItem = Nothing
    Dim i As Integer = 0

    Try

      cmd = pConn.CreateCommand
      cmd.CommandText = "SELECT * FROM fb_period WHERE test_code = @p_test_code AND test_div = @p_test_div ORDER BY period_code "
      ' OleDb binds these placeholders by position, not by name, so parameters must be added in
      ' the order they appear in the SQL text.
      cmd = setDbParameter(cmd, "p_test_code", pTestCode)
      cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
      dr = cmd.ExecuteReader

      ret = New ArrayList
      While dr.Read()
        itm = getItem(dr)
        If pWithResult Then
          itm.Results = fbResultItem.getAllData(pConn, pTestCode, pTestDiv, itm.PeriodCode)
        End If
        ret.Add(itm)
        ' The label is updated once per row, and DoEvents lets the form repaint during the loop. i
        ' advances only when a label is given, so after the 1234th row it shows 1,234.
        If pLabel IsNot Nothing Then
          pLabel.Text = "テスト情報の取得中 " & (i + 1).ToString("#,##0") & " 件完了"
          Application.DoEvents()
          i = i + 1
        End If
      End While
      Return ret

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      DestroyDB(dr, cmd, Nothing)
    End Try

  End Function

  Public Shared Function getPeriodBigNames(ByVal pConn As OleDb.OleDbConnection,
                                           ByVal pTestCode As Integer,
                                           ByVal pTestDiv As fbTestItem.TEST_DIV,
                                           Optional ByVal pLabel As ToolStripStatusLabel = Nothing) As ArrayList

    Dim cmd As OleDb.OleDbCommand = Nothing
    Dim dr As OleDb.OleDbDataReader = Nothing
    Dim ret As ArrayList = Nothing
    Dim i As Integer = 0

    Try

      cmd = pConn.CreateCommand
      ' Each big name appears once, sorted; the returned list holds strings, not fbPeriodItem
      ' objects.
      cmd.CommandText = "SELECT DISTINCT period_big_name FROM fb_period WHERE test_code = @p_test_code AND test_div = @p_test_div ORDER BY period_big_name "
      cmd = setDbParameter(cmd, "p_test_code", pTestCode)
      cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
      dr = cmd.ExecuteReader

      ret = New ArrayList
      While dr.Read()
        ' The progress label counts distinct names here, not period rows.
        ret.Add(getDataFromDataReader(dr, "period_big_name", True, String.Empty))
        If pLabel IsNot Nothing Then
          pLabel.Text = "テスト情報の取得中 " & (i + 1).ToString("#,##0") & " 件完了"
          Application.DoEvents()
          i = i + 1
        End If
      End While
      Return ret

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      DestroyDB(dr, cmd, Nothing)
    End Try

  End Function

  ''' <summary>
  ''' Builds an item from the reader's current row, so the caller must already have called Read and
  ''' got True.
  ''' </summary>
  Private Shared Function getItem(ByVal pDr As OleDb.OleDbDataReader) As fbPeriodItem

    Dim ret As fbPeriodItem = Nothing

    Try

      ret = New fbPeriodItem

      ret.PeriodCode = getDataFromDataReader(pDr, "period_code", False, 0)
      ret.PeriodName = getDataFromDataReader(pDr, "period_name", True, String.Empty)
      ret.QuestionCount = getDataFromDataReader(pDr, "question_count", True, 0)
      ret.QuestionPoint = getDataFromDataReader(pDr, "question_point", True, 0)
      ret.QuestionLevel = getDataFromDataReader(pDr, "question_level", True, 0)
      ret.PeriodSubName = getDataFromDataReader(pDr, "period_sub_name", True, String.Empty)
      ret.PeriodBigName = getDataFromDataReader(pDr, "period_big_name", True, String.Empty)
      ret.AverageCorrect = getDataFromDataReader(pDr, "average_correct", True, 0.0F)

      Return ret

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    End Try

  End Function

  ''' <summary>
  ''' Floor of the mean score over Results. Example: scores 7, 8 and 8 sum to 23, 23/3 is 7.67, and
  ''' the result is 7. Decimal division keeps the fraction until Floor. Results must not be Nothing,
  ''' and an empty list makes the Decimal division throw DivideByZeroException.
  ''' </summary>
  Public Function getAveragePoint() As Integer
    Try
      Dim sumpoint As Integer = 0
      For Each fbr As fbResultItem In Me.vResults
        sumpoint += fbr.Score
      Next fbr
      Return CType(Math.Floor(CType(sumpoint, Decimal) / CType(Me.vResults.Count, Decimal)), Integer)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function getAverageRate() As Integer
    Try
      ' Floored percentage of QuestionPoint: an average of 7 out of 10 gives 70, and 7 out of 9
      ' (77.8) gives 77. A QuestionPoint of 0 throws a divide-by-zero error.
      Return CType(Math.Floor((CType(Me.getAveragePoint, Decimal) / CType(Me.QuestionPoint, Decimal)) * 100), Integer)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' 項目の復習科目を取得します。
  ''' </summary>
  ''' <param name="pConn">コネクション</param>
  ''' <param name="pTestCode">テストコード</param>
  ''' <param name="pTestDiv">テスト区分</param>
  ''' <returns>取得結果</returns>
  ''' <remarks>該当するデータが存在しなかった場合は、これが呼ばれる前に条件をチェックしているので、最低１件のデータは戻ってくる</remarks>
  Public Function getReviewItems(ByVal pConn As OleDb.OleDbConnection,
                        ByVal pTestCode As Integer,
                        ByVal pTestDiv As fbTestItem.TEST_DIV) As ArrayList

    Dim cmd As OleDb.OleDbCommand = Nothing
    Dim dr As OleDb.OleDbDataReader = Nothing
    Dim ret As ArrayList = Nothing
    Dim sb As StringBuilder = Nothing
    Dim si As focus.subjects.sectionItem = Nothing
    ret = Nothing
    si = Nothing

    Try

      cmd = pConn.CreateCommand
      sb = New StringBuilder
      sb.Append("SELECT * FROM t_review WHERE ")
      sb.Append("test_code = @p_test_code AND ")
      sb.Append("test_div = @p_test_div AND ")
      sb.Append("period_code = @p_period_code ")
      sb.Append("ORDER BY seq_no ")
      cmd.CommandText = sb.ToString
      cmd = setDbParameter(cmd, "p_test_code", pTestCode)
      cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
      ' The period filter uses this instance's PeriodCode, so the item must come from getAllData
      ' or have PeriodCode set.
      cmd = setDbParameter(cmd, "p_period_code", Me.vPeriodCode)
      dr = cmd.ExecuteReader

      ret = New ArrayList
      While dr.Read()
        ' Each t_review row names a section by subject, sch_level, division and section codes.
        ' Rows for which sectionItem.getData returns Nothing are skipped, so the list can be
        ' shorter than the row count.
        si = focus.subjects.sectionItem.getData(pConn, getDataFromDataReader(dr, "subject_code", False, 0),
                                                getDataFromDataReader(dr, "sch_level", False, 0),
                                                getDataFromDataReader(dr, "division_code", False, 0),
                                                getDataFromDataReader(dr, "section_code", False, 0))
        If si IsNot Nothing Then
          ret.Add(si)
        End If
      End While
      Return ret

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      DestroyDB(dr, cmd, Nothing)
    End Try

  End Function

  ''' <summary>
  ''' Every row gets pTestCode and pTestDiv from the arguments, since items carry no test fields.
  ''' Either all inserts are committed, or on any exception the transaction is rolled back and the
  ''' exception is rethrown.
  ''' </summary>
  Public Shared Sub bulkAddData(ByVal pConn As OleDb.OleDbConnection,
                                ByVal pTestCode As Integer,
                                ByVal pTestDiv As fbTestItem.TEST_DIV,
                                ByVal pItems As ArrayList)

    Dim cmd As OleDb.OleDbCommand = Nothing
    Dim trans As OleDb.OleDbTransaction = Nothing
    Dim sb As StringBuilder = Nothing

    Try

      trans = pConn.BeginTransaction
      cmd = pConn.CreateCommand
      cmd.Transaction = trans
      sb = New StringBuilder
      sb.Append("INSERT INTO fb_period ")
      sb.Append(" ( test_code,test_div,period_code,period_name,period_sub_name,question_count,question_point,question_level,period_big_name,average_correct ) ")
      sb.Append("VALUES")
      sb.Append(" ( @p_test_code,@p_test_div,@p_period_code,@p_period_name,@p_period_sub_name,@p_question_count,@p_question_point,@p_question_level,@p_period_big_name,@p_average_correct ) ")
      cmd.CommandText = sb.ToString

      For Each itm As fbPeriodItem In pItems
        ' One command text is reused; parameters are cleared and re-added for each item in
        ' placeholder order, because binding is positional.
        cmd.Parameters.Clear()
        cmd = setDbParameter(cmd, "p_test_code", pTestCode)
        cmd = setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
        cmd = setDbParameter(cmd, "p_period_code", itm.PeriodCode)
        cmd = setDbParameter(cmd, "p_period_name", itm.PeriodName)
        cmd = setDbParameter(cmd, "p_period_sub_name", itm.PeriodSubName)
        cmd = setDbParameter(cmd, "p_question_count", itm.QuestionCount)
        cmd = setDbParameter(cmd, "p_question_point", itm.QuestionPoint)
        cmd = setDbParameter(cmd, "p_question_level", itm.QuestionLevel)
        cmd = setDbParameter(cmd, "p_period_big_name", itm.PeriodBigName)
        cmd = setDbParameter(cmd, "p_average_correct", itm.AverageCorrect)
        cmd.ExecuteNonQuery()
      Next itm
      trans.Commit()

    Catch ex As et7Exception
      If trans IsNot Nothing Then
        trans.Rollback()
      End If
      Throw ex
    Catch ex As Exception
      If trans IsNot Nothing Then
        trans.Rollback()
      End If
      Throw ex
    Finally
      ' The transaction is passed to DestroyDB after Commit or Rollback has already run.
      DestroyDB(Nothing, cmd, trans)
    End Try

  End Sub

End Class

End Namespace
