' Handles review rows for units. m_int_review attaches to each unit an ordered list (by seq_no) of
' further subject, school level, division and section codes held in its rev_ columns.
' intReviewItem extends intPeriodItem with those codes; getAllData loads the rows of one loaded
' intPeriodItem through getItem, and copyToTreview replaces a test's t_review rows with a chosen
' list. importFromFeedback instead reads a comma-separated Shift_JIS file and keeps lines that fit
' the test and period limits from fbTestItem.getTestPeriodInfo. It adds each kept line through
' addImportData inside one transaction, using intImportReviewItem to carry one parsed line.
Imports focus.feedbacks.fbTestItem
Imports System.Text
Imports focus.feedbacks

Namespace subjects
    ''' <summary>
    ''' Holds one parsed import line for addImportData. Each property is written to the t_review
    ''' column of the matching name, and TestDiv comes from the caller rather than from the file.
    ''' </summary>
    Public Class intImportReviewItem
        Private vTestCode As Integer
        Private vTestDiv As fbTestItem.TEST_DIV
        Private vPeriodCode As Integer
        Private vSeqNo As Integer
        Private vSubjectCode As Integer
        Private vSchLvl As Integer
        Private vSectionCode As Integer
        Private vDivisionCode As Integer

        Public Sub New()
            vTestCode = 0
            ' TestDiv defaults to Feedback; importFromFeedback overwrites it with pTestDiv for
            ' each line it parses.
            vTestDiv = feedbacks.fbTestItem.TEST_DIV.Feedback
            vPeriodCode = 0
            vSeqNo = 0
            vSubjectCode = 0
            vSchLvl = 0
            vSectionCode = 0
            vDivisionCode = 0
        End Sub

        Public Property TestCode As Integer
            Get
                Return vTestCode
            End Get
            Set(value As Integer)
                Me.vTestCode = value
            End Set
        End Property

        Public Property TestDiv As fbTestItem.TEST_DIV
            Get
                Return vTestDiv
            End Get
            Set(value As fbTestItem.TEST_DIV)
                Me.vTestDiv = value
            End Set
        End Property

        Public Property PeriodCode As Integer
            Get
                Return vPeriodCode
            End Get
            Set(value As Integer)
                Me.vPeriodCode = value
            End Set
        End Property

        Public Property SeqNo As Integer
            Get
                Return vSeqNo
            End Get
            Set(value As Integer)
                Me.vSeqNo = value
            End Set
        End Property

        Public Property SubjectCode As Integer
            Get
                Return vSubjectCode
            End Get
            Set(value As Integer)
                Me.vSubjectCode = value
            End Set
        End Property

        Public Property SchLvl As Integer
            Get
                Return vSchLvl
            End Get
            Set(value As Integer)
                Me.vSchLvl = value
            End Set
        End Property

        Public Property SectionCode As Integer
            Get
                Return vSectionCode
            End Get
            Set(value As Integer)
                Me.vSectionCode = value
            End Set
        End Property

        Public Property DivisionCode As Integer
            Get
                Return vDivisionCode
            End Get
            Set(value As Integer)
                Me.vDivisionCode = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' RevSubjectCode, RevSchLevel, RevSectionCode and RevDivisionCode come from m_int_review's
    ''' rev_ columns. The inherited subject, level, division, section and period codes identify the
    ''' unit that the row belongs to.
    ''' </summary>
    Public Class intReviewItem
        Inherits intPeriodItem

        ''' <summary>
        ''' Minimum number of comma-separated fields an import line needs. Indexes 0 to 6 are read:
        ''' test code, period code, seq_no, subject, school level, division and section. Lines with
        ''' fewer fields are skipped, and extra fields are ignored.
        ''' </summary>
        Private Const IMPORT_REVIEW_COUNT As Integer = 7
#Region "クラス内変数宣言"
        Protected vSeqNo As Integer = 0
        Protected vRevSubjectCode As Integer = 0
        Protected vRevSchLevel As Integer = 0
        Protected vRevSectionCode As Integer = 0
        Protected vRevDivisionCode As Integer = 0
#End Region

#Region "プロパティ設定"
        Public Property SeqNo As Integer
            Get
                Return vSeqNo
            End Get
            Set(value As Integer)
                vSeqNo = value
            End Set
        End Property

        Public Property RevSubjectCode As Integer
            Get
                Return vRevSubjectCode
            End Get
            Set(value As Integer)
                vRevSubjectCode = value
            End Set
        End Property

        Public Property RevSchLevel As Integer
            Get
                Return vRevSchLevel
            End Get
            Set(value As Integer)
                vRevSchLevel = value
            End Set
        End Property


        Public Property RevSectionCode As Integer
            Get
                Return vRevSectionCode
            End Get
            Set(value As Integer)
                vRevSectionCode = value
            End Set
        End Property

        Public Property RevDivisionCode As Integer
            Get
                Return vRevDivisionCode
            End Get
            Set(value As Integer)
                vRevDivisionCode = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Returns the review rows of pPeriodItem's unit ordered by seq_no, matching on all five of
        ''' its key codes. When there are none, the result is an empty ArrayList.
        ''' </summary>
        Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection, ByVal pPeriodItem As intPeriodItem) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim objItems As ArrayList = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                cmd = pConn.CreateCommand

                sbSQL = New StringBuilder
                sbSQL.Append("SELECT * FROM m_int_review WHERE ")
                sbSQL.Append("subject_code = @p_subject_code AND ")
                sbSQL.Append("sch_level = @p_sch_level AND ")
                sbSQL.Append("division_code = @p_division_code AND ")
                sbSQL.Append("section_code = @p_section_code AND ")
                sbSQL.Append("period_code = @p_period_code ")
                sbSQL.Append("ORDER BY seq_no ")
                cmd.CommandText = sbSQL.ToString

                cmd = modDB.setDbParameter(cmd, "p_subject_code", pPeriodItem.SubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_sch_level", pPeriodItem.SchLvlCode)
                cmd = modDB.setDbParameter(cmd, "p_division_code", pPeriodItem.DivisionCode)
                cmd = modDB.setDbParameter(cmd, "p_section_code", pPeriodItem.SectionCode)
                cmd = modDB.setDbParameter(cmd, "p_period_code", pPeriodItem.PeriodCode)

                dr = cmd.ExecuteReader

                objItems = New ArrayList
                While dr.Read
                    objItems.Add(intReviewItem.getItem(dr))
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
        ''' Fills the unit keys, SeqNo and the four Rev codes. PeriodName, PeriodLevel, the question
        ''' count and the question point are not read here and keep their defaults.
        ''' </summary>
        Private Shared Function getItem(ByVal pDr As OleDb.OleDbDataReader) As intReviewItem
            Dim objItem As intReviewItem = Nothing

            Try
                objItem = New intReviewItem

                objItem.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
                objItem.SchLvlCode = getDataFromDataReader(pDr, "sch_level", False, 0)
                objItem.DivisionCode = getDataFromDataReader(pDr, "division_code", False, 0)
                objItem.SectionCode = getDataFromDataReader(pDr, "section_code", False, 0)
                objItem.PeriodCode = getDataFromDataReader(pDr, "period_code", False, 0)
                objItem.SeqNo = getDataFromDataReader(pDr, "seq_no", False, 0)
                objItem.RevSubjectCode = getDataFromDataReader(pDr, "rev_subject_code", False, 0)
                objItem.RevSchLevel = getDataFromDataReader(pDr, "rev_sch_level", False, 0)
                objItem.RevSectionCode = getDataFromDataReader(pDr, "rev_section_code", False, 0)
                objItem.RevDivisionCode = getDataFromDataReader(pDr, "rev_division_code", False, 0)

                Return objItem

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Replaces a test's t_review rows the same way copyToFB replaces fb_period: one delete for
        ''' the test code and kind, then one insert per item, all in one transaction that is rolled
        ''' back on any error. Each item must be an intReviewItem, or the loop cast throws.
        ''' </summary>
        Public Shared Sub copyToTreview(ByVal pConn As OleDb.OleDbConnection, ByVal pTestCode As Integer, ByVal pTestDiv As fbTestItem.TEST_DIV, ByVal pItems As ArrayList)
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim tr As OleDb.OleDbTransaction = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                tr = pConn.BeginTransaction

                cmd = pConn.CreateCommand
                cmd.Transaction = tr
                cmd.CommandText = _
                "DELETE FROM t_review " _
                & "WHERE test_code = @p_test_code " _
                & "AND test_div = @p_test_div "
                cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                cmd.ExecuteNonQuery()

                ' The delete command is released here, and a fresh command is created and enlisted
                ' in tr for the inserts.
                modDB.DestroyDB(Nothing, cmd, Nothing)

                cmd = pConn.CreateCommand
                cmd.Transaction = tr
                sbSQL = New System.Text.StringBuilder
                sbSQL.Append("INSERT INTO t_review ")
                sbSQL.Append("( test_code,test_div,period_code,seq_no,subject_code,sch_level,division_code,section_code ) ")
                sbSQL.Append(" VALUES ")
                sbSQL.Append("( @p_test_code,@p_test_div,@p_period_code,@p_seq_no,@p_subject_code,@p_sch_level,@p_division_code,@p_section_code ) ")
                cmd.CommandText = sbSQL.ToString

                For Each item As intReviewItem In pItems
                    cmd.Parameters.Clear()

                    cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
                    cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))
                    ' period_code is the item's own unit, while subject_code, sch_level,
                    ' division_code and section_code take the Rev values, not the inherited ones.
                    ' For example, an item with SubjectCode 2 and RevSubjectCode 5 is stored with
                    ' subject_code 5.
                    cmd = modDB.setDbParameter(cmd, "p_period_code", item.PeriodCode)
                    cmd = modDB.setDbParameter(cmd, "p_seq_no", item.SeqNo)
                    cmd = modDB.setDbParameter(cmd, "p_subject_code", item.RevSubjectCode)
                    cmd = modDB.setDbParameter(cmd, "p_sch_level", item.RevSchLevel)
                    cmd = modDB.setDbParameter(cmd, "p_division_code", item.RevDivisionCode)
                    cmd = modDB.setDbParameter(cmd, "p_section_code", item.RevSectionCode)

                    cmd.ExecuteNonQuery()

                Next

                ' Commits after the last insert. An empty list commits just the delete, leaving
                ' the test with no review rows.
                tr.Commit()

            Catch ex As et7Exception
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Catch ex As Exception
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Finally
                modDB.DestroyDB(Nothing, cmd, tr)
            End Try


        End Sub

        ''' <summary>
        ''' Adds t_review rows from a file in two passes: first all lines are read and filtered,
        ''' then the kept lines are parsed and inserted. pTsl shows progress and pLog receives
        ''' status messages. Existing t_review rows are not removed first.
        ''' </summary>
        Public Shared Sub importFromFeedback(ByVal pConn As OleDb.OleDbConnection, ByVal pFileName As String, ByVal pTestDiv As fbTestItem.TEST_DIV, _
                                             ByVal pTsl As ToolStripStatusLabel, ByVal pLog As TextBox)
            Dim htPeriod As Hashtable = Nothing
            Dim rLine As String = String.Empty
            Dim linecount As Integer = 0
            Dim line As String()
            Dim items As ArrayList = Nothing
            Dim cnt As Integer = 0
            Dim objReview As intImportReviewItem = Nothing

            Dim tr As OleDb.OleDbTransaction = Nothing

            Try
                focus.forms.modFormCommon.showLog(pLog, "復習用データインポートの準備中・・・")

                ' Maps test codes to a period code limit for pTestDiv; both passes check lines
                ' against this table.
                htPeriod = fbTestItem.getTestPeriodInfo(pConn, pTestDiv)

                focus.forms.modFormCommon.showLog(pLog, "復習用データの読み取りを開始します。")

                ' The file is read as Shift_JIS, and the reader is disposed when the Using block
                ' ends, before any database write.
                Using stReview As New System.IO.StreamReader(pFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    items = New ArrayList
                    rLine = stReview.ReadLine
                    ' ReadLine returns Nothing at end of file, and VB compares Nothing as equal to
                    ' an empty string. Reading therefore stops at the end of the file or at the
                    ' first blank line, and lines after a blank line are never read.
                    While rLine <> String.Empty
                        ' The line at linecount 0 is the first line of the file and is skipped as
                        ' a header.
                        If linecount > 0 Then
                            line = Split(rLine, ",")
                            If line.Count >= IMPORT_REVIEW_COUNT Then
                                ' line(0) is looked up as a string, so it matches only keys stored
                                ' as that same string. For example, a limit of 5 for test "12"
                                ' keeps "12,3,..." and "12,5,..." but drops "12,6,...".
                                ' Integer.Parse throws on a non-numeric period field, which ends
                                ' the import before any insert.
                                If htPeriod.ContainsKey(line(0)) AndAlso Integer.Parse(line(1)) <= CInt(htPeriod.Item(line(0))) Then
                                    ' The raw line is stored rather than parsed values; parsing
                                    ' happens again in the second pass.
                                    items.Add(rLine)
                                End If
                            End If
                        End If

                        linecount = linecount + 1
                        rLine = stReview.ReadLine
                    End While

                    stReview.Close()
                End Using

                If items.Count > 0 Then
                    focus.forms.modFormCommon.showLog(pLog, "復習用データのインポートを開始します。")

                    For Each line2 As String In items
                        line = Split(line2, ",")
                        ' Re-checks the test code; lines kept by the first pass always pass this
                        ' check.
                        If htPeriod.Contains(line(0)) Then
                            ' The transaction is begun at the first kept line, so a file with
                            ' nothing to import opens no transaction and commits nothing.
                            If tr Is Nothing Then
                                tr = pConn.BeginTransaction
                            End If
                            objReview = New intImportReviewItem

                            ' A non-numeric value in any of the seven fields makes Integer.Parse
                            ' throw, and the catch then rolls back every row inserted so far.
                            objReview.TestCode = Integer.Parse(line(0))
                            objReview.TestDiv = pTestDiv
                            objReview.PeriodCode = Integer.Parse(line(1))
                            objReview.SeqNo = Integer.Parse(line(2))
                            objReview.SubjectCode = Integer.Parse(line(3))
                            objReview.SchLvl = Integer.Parse(line(4))
                            objReview.DivisionCode = Integer.Parse(line(5))
                            objReview.SectionCode = Integer.Parse(line(6))

                        End If
                        ' Each row is inserted with its own command enlisted in tr.
                        addImportData(pConn, tr, objReview)
                        pTsl.Text = "復習用データのインポート中です。しばらくお待ちください。(" & (cnt + 1).ToString & " / " & items.Count.ToString & ")"
                        ' DoEvents lets the form process pending messages, so the progress label
                        ' repaints between inserts.
                        Application.DoEvents()
                        cnt = cnt + 1
                    Next

                    pTsl.Text = "復習用データのインポートが完了しました。"
                    focus.forms.modFormCommon.showLog(pLog, "復習用データのインポートが完了しました。")
                Else
                    focus.forms.modFormCommon.showLog(pLog, "インポート対象の復習用データはありませんでした。")
                End If

                ' All kept rows are committed together here; when tr is Nothing there is nothing
                ' to commit.
                If tr IsNot Nothing Then tr.Commit()

            Catch ex As et7Exception
                ' Rollback discards every row added in this call. Errors raised before the second
                ' pass have no transaction to undo.
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Catch ex As Exception
                If tr IsNot Nothing Then tr.Rollback()
                Throw ex

            Finally
                ' Only tr is handed to DestroyDB here; each insert's command is released inside
                ' addImportData.
                modDB.DestroyDB(Nothing, Nothing, tr)
            End Try
        End Sub

        ''' <summary>
        ''' Inserts one t_review row from pItem on a fresh command enlisted in pTr. pTr must be the
        ''' transaction active on pConn.
        ''' </summary>
        Private Shared Sub addImportData(ByVal pConn As OleDb.OleDbConnection, _
                                         ByVal pTr As OleDb.OleDbTransaction, ByVal pItem As intImportReviewItem)
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim sbSQL As StringBuilder = Nothing

            Try
                cmd = pConn.CreateCommand
                cmd.Transaction = pTr

                sbSQL = New StringBuilder
                sbSQL.Append("INSERT INTO t_review ")
                sbSQL.Append(" ( test_code,test_div,period_code,seq_no,subject_code,sch_level,division_code,section_code ) ")
                sbSQL.Append(" VALUES ")
                sbSQL.Append(" ( @p_test_code,@p_test_div,@p_period_code,@p_seq_no,@p_subject_code,@p_sch_level,@p_division_code,@p_section_code ) ")
                cmd.CommandText = sbSQL.ToString

                cmd = modDB.setDbParameter(cmd, "p_test_code", pItem.TestCode)
                cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pItem.TestDiv))
                cmd = modDB.setDbParameter(cmd, "p_period_code", pItem.PeriodCode)
                cmd = modDB.setDbParameter(cmd, "p_seq_no", pItem.SeqNo)
                cmd = modDB.setDbParameter(cmd, "p_subject_code", pItem.SubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_sch_level", pItem.SchLvl)
                cmd = modDB.setDbParameter(cmd, "p_division_code", pItem.DivisionCode)
                cmd = modDB.setDbParameter(cmd, "p_section_code", pItem.SectionCode)

                cmd.ExecuteNonQuery()

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                ' The command is handed to DestroyDB whether or not the insert succeeds; the
                ' transaction stays with the caller.
                modDB.DestroyDB(Nothing, cmd, Nothing)
            End Try
        End Sub


    End Class
End Namespace
