' Loads units (m_int_period rows) for one subject, school level, division and section, records a
' student's score for a unit, and copies a chosen set of units into a test's fb_period table.
' intPeriodItem extends intSectionItem, which supplies the subject, school level, division and
' section codes that getItem fills in. getAllPeriodData builds each object through getItem.
' setScore works on one loaded instance and keys the fb_result row by that instance's PeriodCode,
' while the shared copyToFB takes a list of such instances. Commands are created on the caller's
' open connection and passed to modDB.DestroyDB after use.
Imports System.Text
Imports focus.feedbacks

Namespace subjects
    Public Class intPeriodItem
        Inherits intSectionItem

#Region "クラス内変数宣言"
        Protected vPeriodCode As Integer = 0
        Protected vPeriodName As String = String.Empty
        ''' <summary>
        ''' Starts as LEVEL_DIV.Unknown; getItem overwrites it with the period_level column value
        ''' converted to the enum.
        ''' </summary>
        Protected vPeriodLevel As fbRateItem.LEVEL_DIV = fbRateItem.LEVEL_DIV.Unknown
        ''' <summary>
        ''' Number of questions for this unit; copyToFB writes it to fb_period.question_count.
        ''' </summary>
        Protected vPeriodQuestionCount As Integer = 0
        ''' <summary>
        ''' Written to fb_period.question_point by copyToFB.
        ''' </summary>
        Protected vQuestionPoint As Integer = 0
#End Region

#Region "プロパティ設定"
        Public Property PeriodCode As Integer
            Get
                Return vPeriodCode
            End Get
            Set(value As Integer)
                vPeriodCode = value
            End Set
        End Property

        Public Property PeriodName As String
            Get
                Return vPeriodName
            End Get
            Set(value As String)
                vPeriodName = value
            End Set
        End Property

        Public Property PeriodLevel As fbRateItem.LEVEL_DIV
            Get
                Return vPeriodLevel
            End Get
            Set(value As fbRateItem.LEVEL_DIV)
                vPeriodLevel = value
            End Set
        End Property

        Public Property PeriodQuestionCount As Integer
            Get
                Return vPeriodQuestionCount
            End Get
            Set(value As Integer)
                vPeriodQuestionCount = value
            End Set
        End Property

        Public Property QuestionPoint As Integer
            Get
                Return vQuestionPoint
            End Get
            Set(value As Integer)
                vQuestionPoint = value
            End Set
        End Property
#End Region

#Region "データ取得"
        ''' <summary>
        ''' Returns the matching units as an ArrayList ordered by period_code, or an empty list when
        ''' nothing matches. The argument order, with school level first, differs from the order of
        ''' the conditions in the SQL.
        ''' </summary>
        Public Shared Function getAllPeriodData(ByVal pConn As OleDb.OleDbConnection, ByVal pSchLevel As Integer, ByVal pSubjectCode As Integer, ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim objItems As ArrayList = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                cmd = pConn.CreateCommand

                sbSQL = New StringBuilder
                sbSQL.Append("SELECT * FROM m_int_period WHERE ")
                sbSQL.Append("subject_code = @p_subject_code AND ")
                sbSQL.Append("sch_level = @p_sch_level AND ")
                sbSQL.Append("division_code = @p_division_code AND ")
                sbSQL.Append("section_code = @p_section_code ")
                sbSQL.Append("ORDER BY period_code ")
                cmd.CommandText = sbSQL.ToString

                ' Parameters follow the placeholder order in the SQL, not the argument order, so
                ' pSchLevel is bound second. OleDb binds by position, so reordering either side
                ' would pair values with the wrong columns.
                cmd = modDB.setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_sch_level", pSchLevel)
                cmd = modDB.setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = modDB.setDbParameter(cmd, "p_section_code", pSectionCode)

                dr = cmd.ExecuteReader

                objItems = New ArrayList
                While dr.Read
                    objItems.Add(intPeriodItem.getItem(dr))
                End While

                Return objItems

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                modDB.DestroyDB(dr, cmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' In this table the school level column is sch_level, unlike sch_level_code in the
        ''' division table. The key columns are read with False as the third argument, while
        ''' period_name, period_level, question_count and question_point pass True.
        ''' </summary>
        Private Shared Function getItem(ByVal pDr As OleDb.OleDbDataReader) As intPeriodItem
            Dim objItem As intPeriodItem = Nothing

            Try
                objItem = New intPeriodItem

                objItem.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
                objItem.SchLvlCode = getDataFromDataReader(pDr, "sch_level", False, 0)
                objItem.DivisionCode = getDataFromDataReader(pDr, "division_code", False, 0)
                objItem.SectionCode = getDataFromDataReader(pDr, "section_code", False, 0)
                objItem.PeriodCode = getDataFromDataReader(pDr, "period_code", False, 0)
                objItem.PeriodName = getDataFromDataReader(pDr, "period_name", True, String.Empty)
                ' The integer read here is converted to LEVEL_DIV by the property assignment.
                objItem.PeriodLevel = getDataFromDataReader(pDr, "period_level", True, 0)
                objItem.PeriodQuestionCount = getDataFromDataReader(pDr, "question_count", True, 0)
                objItem.QuestionPoint = getDataFromDataReader(pDr, "question_point", True, 0)

                Return objItem
            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Stores pScore as the student's result for this unit in one test. Any existing fb_result
        ''' row with the same student UnqCode, test code, test kind and this instance's PeriodCode
        ''' is deleted, then one row is inserted. Calling it twice with the same keys therefore
        ''' leaves one row holding the latest score.
        ''' </summary>
        Public Sub setScore(ByVal pConn As OleDb.OleDbConnection, _
                            ByVal pTestCode As Integer, ByVal pTestDiv As fbTestItem.TEST_DIV, ByVal pStudent As focus.students.studentItem, ByVal pScore As Integer)

            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                cmd = pConn.CreateCommand

                sbSQL = New StringBuilder
                sbSQL.Append("DELETE FROM fb_result WHERE ")
                sbSQL.Append("unq_code = @p_unq_code AND ")
                sbSQL.Append("test_code = @p_test_code AND ")
                sbSQL.Append("test_div = @p_test_div AND ")
                sbSQL.Append("period_code = @p_period_code ")
                cmd.CommandText = sbSQL.ToString

                cmd = modDB.setDbParameter(cmd, "p_unq_code", pStudent.UnqCode)
                cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                ' The test kind is stored as its integer value, the same conversion that copyToFB
                ' and the review copy use.
                cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                cmd = modDB.setDbParameter(cmd, "p_period_code", Me.vPeriodCode)
                cmd.ExecuteNonQuery()

                ' The same command object is reused for the insert, so the delete's parameters are
                ' cleared first. The insert then sets all five of its own in placeholder order.
                cmd.Parameters.Clear()

                sbSQL = New StringBuilder
                sbSQL.Append("INSERT INTO fb_result ( ")
                sbSQL.Append("unq_code,test_code,test_div,period_code,score ")
                sbSQL.Append(") VALUES ( ")
                sbSQL.Append("@p_unq_code,@p_test_code,@p_test_div,@p_period_code,@p_score ")
                sbSQL.Append(" ) ")
                cmd.CommandText = sbSQL.ToString

                cmd = modDB.setDbParameter(cmd, "p_unq_code", pStudent.UnqCode)
                cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                cmd = modDB.setDbParameter(cmd, "p_period_code", Me.vPeriodCode)
                cmd = modDB.setDbParameter(cmd, "p_score", pScore)
                cmd.ExecuteNonQuery()

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                modDB.DestroyDB(Nothing, cmd, Nothing)
            End Try

        End Sub

#End Region

        ''' <summary>
        ''' Replaces a test's fb_period rows with the given units. All rows for the test code and
        ''' kind are deleted, then one row per item is inserted, all inside one transaction. An empty list
        ''' leaves the test with no units. Every element must be an intPeriodItem, or the loop cast
        ''' throws and the delete and inserts are rolled back.
        ''' </summary>
        Public Shared Sub copyToFB(ByVal pConn As OleDb.OleDbConnection, ByVal pTestCode As Integer, ByVal pTestDiv As fbTestItem.TEST_DIV, ByVal pItems As ArrayList)
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim tr As OleDb.OleDbTransaction = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                ' The transaction is begun on the caller's connection. OleDb does not allow a
                ' second transaction while one is already in progress on that connection.
                tr = pConn.BeginTransaction

                cmd = pConn.CreateCommand
                ' On a connection with an open local transaction, OleDb requires each command to
                ' be enlisted in it, so every command here is given tr before it runs.
                cmd.Transaction = tr
                cmd.CommandText = _
                "DELETE FROM fb_period " _
                & "WHERE test_code = @p_test_code " _
                & "AND test_div = @p_test_div "
                cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                cmd.ExecuteNonQuery()

                ' The delete command is released here, and a new command in the same transaction
                ' is created for the inserts.
                modDB.DestroyDB(Nothing, cmd, Nothing)

                cmd = pConn.CreateCommand
                cmd.Transaction = tr
                sbSQL = New System.Text.StringBuilder
                sbSQL.Append("INSERT INTO fb_period ( ")
                sbSQL.Append("test_code,test_div,period_code,period_name,question_count,question_point,question_level ")
                sbSQL.Append(" ) VALUES ( ")
                sbSQL.Append("@p_test_code,@p_test_div,@p_period_code,@p_period_name,@p_question_count,@p_question_point,@p_question_level ")
                sbSQL.Append(" ) ")
                cmd.CommandText = sbSQL.ToString

                ' The insert text is set once and reused. Parameters are cleared on each pass so
                ' each row binds only its own seven values. For example, three items give three
                ' inserts, all under tr.
                For Each item As intPeriodItem In pItems
                    cmd.Parameters.Clear()

                    cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                    cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                    cmd = modDB.setDbParameter(cmd, "p_period_code", item.PeriodCode)
                    cmd = modDB.setDbParameter(cmd, "p_period_name", item.PeriodName)
                    cmd = modDB.setDbParameter(cmd, "p_question_count", item.PeriodQuestionCount)
                    cmd = modDB.setDbParameter(cmd, "p_question_point", item.QuestionPoint)
                    ' question_level receives the enum's integer value.
                    cmd = modDB.setDbParameter(cmd, "p_question_level", CInt(item.PeriodLevel))

                    cmd.ExecuteNonQuery()

                Next

                ' Commits only after every insert has succeeded; until then the earlier delete is
                ' also uncommitted.
                tr.Commit()

            Catch ex As et7Exception
                ' Rollback undoes the delete as well as any inserts already made, so the old
                ' fb_period rows survive a failure.
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Catch ex As Exception
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Finally
                ' DestroyDB also receives tr after a commit or rollback. cmd is whichever command
                ' was created last: the insert command normally, or the delete command if the
                ' delete itself failed.
                modDB.DestroyDB(Nothing, cmd, tr)
            End Try


        End Sub


    End Class
End Namespace
