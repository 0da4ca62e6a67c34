' Reads section records from the m_section table over an OleDb connection that the caller
' supplies, and builds sectionItem objects that add a section code, a description and a level
' letter to the keys inherited from divisionItem. Lookups either take the key codes from their
' arguments and read only the descriptive columns, or read every column back through getItem. The
' prior-section queries walk the (division_code, section_code) order backwards, and
' getPriorChallengeItem passes the key pair it finds to the four-argument getSectionData. Instance
' methods such as isTried and getQuestions bind the keys already stored in the object, so a loader
' must fill it first. stepCtrl separately lists the step numbers recorded for a progress code.
Option Explicit On
Option Strict On

Imports System.Text

Imports focus.config
Imports focus.students

Namespace subjects
    ''' <summary>
    ''' Lookups in this class match a row on subject_code, division_code and section_code, and some
    ''' also on sch_level; the subject, level, division and name members come from divisionItem.
    ''' </summary>
    Public Class sectionItem
        Inherits divisionItem

        ''' <summary>
        ''' Zero until a loader or a caller sets it; isTried and getQuestions bind it directly as a
        ''' query parameter.
        ''' </summary>
        Protected vSectionCode As Integer = 0
        Protected vSectionDescription As String = String.Empty
        ''' <summary>
        ''' Holds the raw level_name column; LevelNameJP can map it to a label only when it is
        ''' exactly A, B or C.
        ''' </summary>
        Protected vLevelName As String = String.Empty

        ''' <summary>
        ''' Field counts of an import record: getSectionData(items) treats a count of exactly 3 as
        ''' the current layout, and reads any other count as a layout with one extra leading field.
        ''' </summary>
        Public Const ITEMS_COUNT_CURRENT As Integer = 3
        Public Const ITEMS_COUNT_OLD As Integer = 4

        ''' <summary>
        ''' Japanese display labels that LevelNameJP returns for level letters A, B and C, in that
        ''' order.
        ''' </summary>
        Public Const LEVEL_NAME_A As String = "1（易）"
        Public Const LEVEL_NAME_B As String = "2（普通）"
        Public Const LEVEL_NAME_C As String = "3（難）"

        Public Property SectionCode As Integer
            Get
                Return Me.vSectionCode
            End Get
            Set(ByVal value As Integer)
                Me.vSectionCode = value
            End Set
        End Property

        Public Property SectionDescription As String
            Get
                Return Me.vSectionDescription
            End Get
            Set(ByVal value As String)
                Me.vSectionDescription = value
            End Set
        End Property

        Public Property LevelName As String
            Get
                Return Me.vLevelName
            End Get
            Set(ByVal value As String)
                Me.vLevelName = value
            End Set
        End Property

        Public ReadOnly Property LevelNameJP As String
            Get
                ' Any value other than exactly A, B or C, including an empty level_name, falls
                ' through to String.Empty.
                Select Case Me.vLevelName
                    Case "A"
                        Return LEVEL_NAME_A

                    Case "B"
                        Return LEVEL_NAME_B

                    Case "C"
                        Return LEVEL_NAME_C

                    Case Else
                        Return String.Empty

                End Select
            End Get
        End Property

        ''' <summary>
        ''' Looks up one section by all four codes and returns Nothing when no row matches; if
        ''' several rows match, only the first one read is used.
        ''' </summary>
        Public Overloads Shared Function getSectionData(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                                        pSchLvlCode As Integer, pDivisionCode As Integer,
                                                        pSectionCode As Integer) As sectionItem
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As sectionItem = Nothing
            Dim vSQL As StringBuilder = Nothing

            Try
                vSQL = New StringBuilder

                vSQL.Append("SELECT * FROM m_section WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("sch_level = @p_sch_level AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code ")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()

                ' OleDbCommand binds parameters by position rather than by name, so these calls
                ' follow the order in which the placeholders appear in the SQL.
                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = setDbParameter(cmd, "p_sch_level", pSchLvlCode)
                cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pSectionCode)

                ' Each query method hands its reader and command to DestroyDB in Finally, so this
                ' runs on the normal return and also when Read or the column conversion throws.
                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    ret = New sectionItem

                    ' The key fields are copied from the arguments rather than read back; they
                    ' equal the row's columns because the WHERE clause matched on them. Only
                    ' section_name, description and level_name come from the row.
                    ret.SubjectCode = pSubjectCode
                    ret.SchLvlCode = pSchLvlCode
                    ret.DivisionCode = pDivisionCode
                    ret.SectionCode = pSectionCode
                    ret.Name = getDataFromDataReader(Of String)(dr, "section_name", False, String.Empty)
                    ret.SectionDescription = getDataFromDataReader(Of String)(dr, "description", True, String.Empty)
                    ret.LevelName = getDataFromDataReader(Of String)(dr, "level_name", True, String.Empty)

                    Return ret
                Else
                    Return Nothing
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Same lookup without the school level. sch_level is read from the matched row instead, so
        ''' when the same subject, division and section exist under several levels, the first row
        ''' the provider returns decides the level, name and description.
        ''' </summary>
        Public Overloads Shared Function getSectionData(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                                        pDivisionCode As Integer, pSectionCode As Integer) As sectionItem
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As sectionItem = Nothing
            Dim vSQL As StringBuilder = Nothing

            Try
                vSQL = New StringBuilder

                vSQL.Append("SELECT * FROM m_section WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code ")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pSectionCode)

                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    ret = New sectionItem

                    ret.SubjectCode = pSubjectCode
                    ret.DivisionCode = pDivisionCode
                    ret.SectionCode = pSectionCode

                    ret.SchLvlCode = getDataFromDataReader(Of Integer)(dr, "sch_level", False, 0)
                    ret.Name = getDataFromDataReader(Of String)(dr, "section_name", False, String.Empty)
                    ret.SectionDescription = getDataFromDataReader(Of String)(dr, "description", True, String.Empty)
                    ret.LevelName = getDataFromDataReader(Of String)(dr, "level_name", True, String.Empty)

                    Return ret
                Else
                    Return Nothing
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Like the five-argument getSectionData, but it adjusts the school level by subject range
        ''' before querying and then fills every field from the row through getItem.
        ''' </summary>
        Public Overloads Shared Function getData(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                          pSchLvl As Integer, pDivisionCode As Integer,
                                          pSectionCode As Integer) As sectionItem
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As StringBuilder = Nothing
            Dim vSchLvlCode As Integer = 0

            Try
                cmd = pConn.CreateCommand()

                vSQL = New StringBuilder

                vSQL.Append("SELECT * FROM m_section WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("sch_level = @p_sch_level AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code ")

                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                ' Subjects above 30 raise a level below 20 by 20; subjects 21 to 30 raise a level
                ' below 10 by 10; subjects up to 20 keep the level as given. For example, subject
                ' 31 with level 3 queries sch_level 23, subject 25 with level 3 queries 13, and
                ' subject 25 with level 12 stays 12.
                If pSubjectCode > 20 Then
                    If pSubjectCode > 30 Then
                        If pSchLvl < 20 Then
                            vSchLvlCode = pSchLvl + 20
                        Else
                            vSchLvlCode = pSchLvl
                        End If
                    Else
                        If pSchLvl < 10 Then
                            vSchLvlCode = pSchLvl + 10
                        Else
                            vSchLvlCode = pSchLvl
                        End If
                    End If
                Else
                    vSchLvlCode = pSchLvl
                End If
                ' Only the bound value is adjusted. The object that getItem builds carries the
                ' sch_level stored in the row, which equals vSchLvlCode.
                cmd = setDbParameter(cmd, "p_sch_level", vSchLvlCode)
                cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pSectionCode)

                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    Return getItem(dr)
                Else
                    Return Nothing
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Four-key variant with no sch_level filter, so getItem takes sch_level from whichever
        ''' matching row is read first.
        ''' </summary>
        Public Overloads Shared Function getData(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                          pDivisionCode As Integer, pSectionCode As Integer) As sectionItem
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As StringBuilder = Nothing

            Try
                cmd = pConn.CreateCommand()

                vSQL = New StringBuilder

                vSQL.Append("SELECT * FROM m_section WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code ")

                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pSectionCode)

                dr = cmd.ExecuteReader()

                If dr.Read() Then
                    Return getItem(dr)
                Else
                    Return Nothing
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' Builds an item purely from the reader's current row. The caller must already have called
        ''' Read and got True, and this method neither advances nor closes the reader.
        ''' </summary>
        Private Overloads Shared Function getItem(ByVal pDr As OleDb.OleDbDataReader) As sectionItem
            Dim ret As sectionItem = Nothing

            Try
                ret = New sectionItem

                ret.SubjectCode = getDataFromDataReader(Of Integer)(pDr, "subject_code", False, 0)
                ret.SchLvlCode = getDataFromDataReader(Of Integer)(pDr, "sch_level", False, 0)
                ret.DivisionCode = getDataFromDataReader(Of Integer)(pDr, "division_code", False, 0)
                ret.SectionCode = getDataFromDataReader(Of Integer)(pDr, "section_code", False, 0)
                ret.Name = getDataFromDataReader(Of String)(pDr, "section_name", False, String.Empty)
                ret.SectionDescription = getDataFromDataReader(Of String)(pDr, "description", True, String.Empty)
                ret.LevelName = getDataFromDataReader(Of String)(pDr, "level_name", True, String.Empty)

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <remarks>pDivisionCode,pSectionCodeより前の問題があるかを問い合わせる</remarks>
        Public Shared Function isExistsPriorSection(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                                     pDivisionCode As Integer, pSectionCode As Integer) As Boolean
            ' Reports whether the subject has any section strictly earlier than the given division
            ' and section pair. It does not filter on sch_level.
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As Text.StringBuilder = Nothing

            Try
                vSQL = New Text.StringBuilder
                ' For division 2, section 5 this counts every row with a division below 2, plus
                ' the division 2 rows with a section below 5. The integers are formatted straight
                ' into the SQL text rather than bound as parameters.
                vSQL.Append("SELECT COUNT(*) AS cnt FROM m_section WHERE ")
                vSQL.Append("subject_code = ")
                vSQL.Append(pSubjectCode.ToString())
                vSQL.Append(" AND ")
                vSQL.Append("(( division_code < ")
                vSQL.Append(pDivisionCode.ToString())
                vSQL.Append(" ) OR (( division_code = ")
                vSQL.Append(pDivisionCode.ToString())
                vSQL.Append(" ) AND ( section_code < ")
                vSQL.Append(pSectionCode.ToString())
                vSQL.Append(" ))) ")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()
                dr = cmd.ExecuteReader()

                ' A COUNT query with no GROUP BY returns one row, so the else branch only covers a
                ' reader that yields no row at all.
                If dr.Read() Then
                    Return getDataFromDataReader(Of Integer)(dr, "cnt", False, 0) > 0
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 25, False,
                                            "プリント種別情報の存在チェック時にエラーが発生しました。",
                                            MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' 指定された区分・課より前の課データを読み込む。<br/>
        ''' </summary>
        Public Shared Function getPriorChallengeItem(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                                     pDivisionCode As Integer, pSectionCode As Integer) As sectionItem
            ' Returns Nothing when no earlier section exists for the subject; otherwise it returns
            ' the nearest earlier one, at any school level.
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As sectionItem = Nothing
            Dim vSQL As Text.StringBuilder = Nothing

            Try
                vSQL = New Text.StringBuilder

                ' Uses the same strictly-before condition as isExistsPriorSection, sorted
                ' descending on both codes, so the first row read is the nearest earlier pair.
                ' With rows (1,8), (2,1), (2,4) and input (2,5), the first row is (2,4).
                vSQL.Append("SELECT division_code,section_code FROM m_section WHERE ")
                vSQL.Append("subject_code = ")
                vSQL.Append(pSubjectCode.ToString())
                vSQL.Append(" AND ")
                vSQL.Append("(( division_code < ")
                vSQL.Append(pDivisionCode.ToString())
                vSQL.Append(" ) OR (( division_code = ")
                vSQL.Append(pDivisionCode.ToString())
                vSQL.Append(" ) AND ( section_code < ")
                vSQL.Append(pSectionCode.ToString())
                vSQL.Append(" ))) ")
                vSQL.Append("ORDER BY division_code desc,section_code desc")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()
                dr = cmd.ExecuteReader()

                If dr.Read() Then
                    ' Only the key pair comes from this query. The full record is fetched again
                    ' through the four-argument getSectionData, which takes sch_level from the row
                    ' it finds.
                    ret = getSectionData(pConn, pSubjectCode,
                                         getDataFromDataReader(Of Integer)(dr, "division_code", False, 0),
                                         getDataFromDataReader(Of Integer)(dr, "section_code", False, 0))
                End If

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Reports whether m_question holds at least one question for this section at the given
        ''' step. Any failure that is not an et7Exception is rethrown as et7Exception 62 with the
        ''' original exception attached.
        ''' </summary>
        Public Overloads Shared Function isExistsQuestion(pConn As OleDb.OleDbConnection, pStep As Integer,
                                                          pSubjectCode As Integer, pDivisionCode As Integer,
                                                          pSectionCode As Integer) As Boolean
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As StringBuilder = Nothing

            Try
                vSQL = New StringBuilder

                vSQL.Append("SELECT COUNT(step) AS cnt FROM m_question ")
                vSQL.Append("WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code AND ")
                vSQL.Append("step = @p_step ")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pSectionCode)
                cmd = setDbParameter(cmd, "p_step", pStep)

                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    Return getDataFromDataReader(Of Integer)(dr, "cnt", False, 0) > 0
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 63, False,
                                                            "プリント種別マスターから情報を取得できません。",
                                                            MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
                End If
            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 62, False,
                                                        "プリント種別マスターからの情報取得時にエラーが発生しました。",
                                                        MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Produces one comma-separated line of the three key codes, each passed through
        ''' getAppendedDoubleQuote. Its three fields match the count that getSectionData(items)
        ''' reads as the current layout.
        ''' </summary>
        Public Function getExportLines() As String
            Dim vLine As StringBuilder = Nothing

            Try
                vLine = New StringBuilder
                vLine.Append(getAppendedDoubleQuote(Me.SubjectCode.ToString))
                vLine.Append(",")
                vLine.Append(getAppendedDoubleQuote(Me.DivisionCode.ToString))
                vLine.Append(",")
                vLine.Append(getAppendedDoubleQuote(Me.SectionCode.ToString))

                Return vLine.ToString

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' 配列格納された、課情報1レコード分から課情報オブジェクトを生成します。
        ''' </summary>
        ''' <param name="items">インポート元レコード</param>
        ''' <returns>生成された課情報オブジェクト</returns>
        Public Overloads Shared Function getSectionData(items() As String) As sectionItem
            Dim ret As sectionItem = Nothing

            Try
                ret = New sectionItem

                ' Exactly three fields are read as subject, division and section; any other length
                ' skips index 0 and reads indexes 1 to 3. A record with fewer than four fields, a
                ' Nothing array, or text that Integer.Parse rejects ends up as et7Exception 227.
                ' Only the three codes are set, and the other members keep their defaults.
                If items.Count = 3 Then
                    ret.SubjectCode = Integer.Parse(items(0))
                    ret.DivisionCode = Integer.Parse(items(1))
                    ret.SectionCode = Integer.Parse(items(2))
                Else
                    ret.SubjectCode = Integer.Parse(items(1))
                    ret.DivisionCode = Integer.Parse(items(2))
                    ret.SectionCode = Integer.Parse(items(3))
                End If

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 227, False,
                                            "学習コースのインポートデータ生成時にエラーが発生しました。",
                                            MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            End Try
        End Function

        ''' <summary>
        ''' 生徒が指定のプランでチャレンジ済みかを問い合わせます
        ''' </summary>
        ''' <param name="pConn">検索先DBへの接続情報</param>
        ''' <param name="vNos">生徒No</param>
        ''' <param name="pPlanCode">プランコード</param>
        ''' <returns>判定結果</returns>
        Public Function isTried(pConn As OleDb.OleDbConnection, vNos As ArrayList, pPlanCode As Integer) As Boolean
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As System.Text.StringBuilder = Nothing
            Dim vNo As String = String.Empty
            Dim vDate As Date = Date.MinValue

            Try
                ' Only a single student is checked: Nothing, or a list with any count other than
                ' one, returns False without querying.
                If vNos Is Nothing Then
                    Return False
                End If

                If vNos.Count <> 1 Then
                    Return False
                End If

                cmd = pConn.CreateCommand()

                vSQL = New System.Text.StringBuilder

                vSQL.Append("SELECT COUNT(*) AS cnt FROM t_result WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code AND ")
                vSQL.Append("unq_no = @p_unq_no ")

                ' Binds the three codes stored in this object, so they must be loaded before the
                ' call.
                cmd = setDbParameter(cmd, "p_subject_code", Me.vSubjectCode)
                cmd = setDbParameter(cmd, "p_division_code", Me.vDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", Me.vSectionCode)
                ' The element may be a studentItem, whose UnqCode is used, or a Long converted to
                ' text. Any other type leaves vNo as String.Empty.
                If TypeOf (vNos(0)) Is studentItem Then
                    vNo = DirectCast(vNos(0), studentItem).UnqCode
                ElseIf TypeOf (vNos(0)) Is Long Then
                    vNo = CStr(vNos(0))
                End If
                cmd = setDbParameter(cmd, "unq_no", vNo)

                ' -1 means no plan filter; any other value restricts the count to that plan_code.
                If pPlanCode <> -1 Then
                    vSQL.Append(" AND plan_code = @p_plan_code ")
                    cmd = setDbParameter(cmd, "plan_code", pPlanCode)
                End If

                ' When the configured show-results-from date is not Date.MinValue, only results
                ' scored on or after it are counted.
                vDate = clsConfig.getShowResultFrom(pConn)
                If vDate <> Date.MinValue Then
                    vSQL.Append("AND scored_date >= @p_scored_date ")
                    cmd = setDbParameter(cmd, "p_scored_date", vDate)
                End If

                ' CommandText is assigned only here because the optional plan and date clauses are
                ' appended to the SQL above.
                cmd.CommandText = vSQL.ToString()
                dr = cmd.ExecuteReader()

                If (dr.Read()) Then
                    ' The count is read as Long here, while the other count checks in this class
                    ' read it as Integer.
                    Return getDataFromDataReader(Of Long)(dr, "cnt", False, 0L) > 0

                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 316, False,
                                                "成績情報の取得時にエラーが発生しました。",
                                                MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 316, False,
                                            "成績情報の取得時にエラーが発生しました。",
                                            MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Returns the highest question_code for the item's section among the steps listed in
        ''' pProgressItem.Items. It returns 11 when no question matches or the stored value reads as
        ''' the default.
        ''' </summary>
        Public Shared Function getMaxQuestionCode(pConn As OleDb.OleDbConnection, pItem As sectionItem,
                                                  pProgressItem As progressItem) As Integer
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim vSQL As StringBuilder = Nothing
            Dim vCount As Integer = 0

            Try
                cmd = pConn.CreateCommand()

                vSQL = New StringBuilder

                vSQL.Append("SELECT question_code FROM m_question WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code AND ")
                vSQL.Append("step IN ( ")

                ' Step numbers are written into the IN list as literal integers, with a comma
                ' before every one after the first. Items {1, 3, 4} gives "step IN ( 1,3,4 )", and
                ' each element must convert to Integer for the loop.
                For Each vStep As Integer In pProgressItem.Items
                    If vCount > 0 Then
                        vSQL.Append(",")
                    End If
                    vSQL.Append(vStep.ToString())

                    vCount += 1
                Next vStep
                vSQL.Append(" ) ")
                vSQL.Append("ORDER BY question_code DESC ")

                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", pItem.SubjectCode)
                cmd = setDbParameter(cmd, "p_division_code", pItem.DivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", pItem.SectionCode)

                dr = cmd.ExecuteReader()

                ' Because question_code is sorted descending, the first row holds the maximum, so
                ' a single Read is enough.
                If dr.Read() Then
                    Return getDataFromDataReader(Of Integer)(dr, "question_code", True, 11)
                Else
                    Return 11
                End If

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Lists the sections of a subject at one school level. It returns an empty list, never
        ''' Nothing, when nothing matches, and keeps the provider's row order because the query has
        ''' no ORDER BY.
        ''' </summary>
        Public Shared Function getSectionDataBySchLev(pConn As OleDb.OleDbConnection, pSubjectCode As Integer,
                                                      pDivisionCode As Integer, pSchLevCode As Integer) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As ArrayList = Nothing
            Dim vSQL As StringBuilder = Nothing
            Dim vItem As sectionItem = Nothing

            Try
                If pDivisionCode = -2 Then
                    ' パラメータ"-2"は、特例として「区分をすべて取得」の条件として処理する
                    vSQL = New StringBuilder
                    vSQL.Append("SELECT * FROM m_section WHERE ")
                    vSQL.Append("subject_code = @p_subject_code AND ")
                    vSQL.Append("sch_level = @p_schlevel_code ")

                    cmd = pConn.CreateCommand()
                    cmd.CommandText = vSQL.ToString()

                    cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                    cmd = setDbParameter(cmd, "p_schlevel_code", pSchLevCode)

                    dr = cmd.ExecuteReader()
                Else
                    vSQL = New StringBuilder
                    vSQL.Append("SELECT * FROM m_section WHERE ")
                    vSQL.Append("subject_code = @p_subject_code AND ")
                    vSQL.Append("division_code = @p_division_code AND ")
                    vSQL.Append("sch_level = @p_schlevel_code ")

                    cmd = pConn.CreateCommand()
                    cmd.CommandText = vSQL.ToString()

                    cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
                    cmd = setDbParameter(cmd, "p_division_code", pDivisionCode)
                    cmd = setDbParameter(cmd, "p_schlevel_code", pSchLevCode)

                    dr = cmd.ExecuteReader()
                End If

                ret = New ArrayList
                Do While dr.Read()
                    vItem = New sectionItem

                    ' SubjectCode comes from the argument and description is never read, so items
                    ' in this list keep an empty SectionDescription, unlike those from
                    ' getSectionData.
                    vItem.SubjectCode = pSubjectCode
                    vItem.SchLvlCode = getDataFromDataReader(Of Integer)(dr, "sch_level", False, 0)
                    vItem.DivisionCode = getDataFromDataReader(Of Integer)(dr, "division_code", False, 0)
                    vItem.Name = getDataFromDataReader(Of String)(dr, "section_name", False, String.Empty)
                    vItem.SectionCode = getDataFromDataReader(Of Integer)(dr, "section_code", False, 0)
                    vItem.LevelName = getDataFromDataReader(Of String)(dr, "level_name", True, String.Empty)

                    ret.Add(vItem)
                Loop

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Loads every question of this section at its stored school level, ordered by step and
        ''' then question_code. Each row is converted by questionItem.getQuestionItemFromDataReader,
        ''' which also receives the connection. All four keys of this object must be set first.
        ''' </summary>
        Public Function getQuestions(pConn As OleDb.OleDbConnection) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As ArrayList = Nothing
            Dim vSQL As StringBuilder = Nothing

            Try
                vSQL = New StringBuilder

                vSQL.Append("SELECT * FROM m_question WHERE ")
                vSQL.Append("subject_code = @p_subject_code AND ")
                vSQL.Append("sch_level = @p_sch_level AND ")
                vSQL.Append("division_code = @p_division_code AND ")
                vSQL.Append("section_code = @p_section_code ")
                vSQL.Append("ORDER BY step,question_code ")

                cmd = pConn.CreateCommand()
                cmd.CommandText = vSQL.ToString()

                cmd = setDbParameter(cmd, "p_subject_code", Me.vSubjectCode)
                cmd = setDbParameter(cmd, "p_sch_level", Me.vSchLvlCode)
                cmd = setDbParameter(cmd, "p_division_code", Me.vDivisionCode)
                cmd = setDbParameter(cmd, "p_section_code", Me.vSectionCode)

                dr = cmd.ExecuteReader()

                ret = New ArrayList

                ' Returns an empty list when the section has no questions.
                While dr.Read()
                    ret.Add(questionItem.getQuestionItemFromDataReader(pConn, dr))
                End While

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' ステップ情報用クラス
    ''' </summary>
    Public Class stepCtrl
        ''' <summary>
        ''' Code starts at -1 and Items at Nothing. getStepCodes is shared and returns its own list,
        ''' so it fills neither of them.
        ''' </summary>
        Private vCode As Integer = -1
        Private vName As String = String.Empty
        Private vItems As ArrayList = Nothing

        Public Property Code As Integer
            Get
                Return Me.vCode
            End Get
            Set(ByVal value As Integer)
                Me.vCode = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return Me.vName
            End Get
            Set(ByVal value As String)
                Me.vName = value
            End Set
        End Property

        Public Property Items As ArrayList
            Get
                Return Me.vItems
            End Get
            Set(ByVal value As ArrayList)
                Me.vItems = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the step numbers recorded in t_progress_rec for one progress code, in ascending
        ''' order, or an empty list when there are none.
        ''' </summary>
        Public Shared Function getStepCodes(pConn As OleDb.OleDbConnection, pCode As Integer) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim ret As ArrayList = Nothing

            Try
                cmd = pConn.CreateCommand()
                cmd.CommandText = "SELECT step FROM t_progress_rec WHERE progress_code = @p_progress_code ORDER BY step "
                cmd = setDbParameter(cmd, "p_progress_code", pCode)
                dr = cmd.ExecuteReader()

                ret = New ArrayList
                While dr.Read()
                    ' A step read as the default value is added as -1, so callers should not
                    ' assume every entry is a real step.
                    ret.Add(getDataFromDataReader(Of Integer)(dr, "step", False, -1))
                End While

                Return ret

            Catch se As et7Exception
                Throw se
            Catch ex As Exception
                ' Failures that are not already et7Exception are wrapped as et7Exception 60, with
                ' the original exception kept as the cause.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 60, False,
                                       "学習コース情報の取得中にエラーが発生しました。",
                                       MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function
    End Class
End Namespace
