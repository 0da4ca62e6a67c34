' Bundles the subject, division, section and question objects that describe one question, together
' with a plan code, plan sequence and progress code, into one context object that can be cloned
' and passed around. It can be filled in two ways. getSubjectCtrl starts from an existing
' questionItem and loads each parent through its own class against modPublic.conn.
' getSubjectToQuestionData runs one joined query over the four master tables and fills Subject,
' Section and Question from the single matching row. isExistsAll then tells callers whether those
' parts are present; Division is filled only by getSubjectCtrl, and isExistsAll does not require
' it.
Imports System.Text
Imports focus.modDB

Namespace subjects
Public Class subjectCtrl
    Implements ICloneable

    ''' <summary>
    ''' The plan and progress values are plain integers with 0 as the unset default; no method in
    ''' this class reads or sets them.
    ''' </summary>
    Private vPlanCode As Integer = 0            '計画コード
    Private vPlanSeq As Integer = 0             '計画IPD
    ''' <summary>
    ''' The four item references start as Nothing; isExistsAll treats Nothing in Subject, Section or
    ''' Question as incomplete.
    ''' </summary>
    Private vSubject As subjectItem = Nothing   '教科情報
    Private vDivision As divisionItem = Nothing '分野情報
    Private vSection As sectionItem = Nothing   '単元情報
    Private vQuestion As questionItem = Nothing '問題情報
    Private vProgressCode As Integer = 0        '処理コード

    '計画コード
    Public Property PlanCode() As Integer
        Get
            Return vPlanCode
        End Get
        Set(ByVal value As Integer)
            vPlanCode = value
        End Set
    End Property
    '計画IPD
    Public Property PlanSeq() As Integer
        Get
            Return vPlanSeq
        End Get
        Set(ByVal value As Integer)
            vPlanSeq = value
        End Set
    End Property

    '教科情報
    Public Property Subject() As subjectItem
        Get
            Return vSubject
        End Get
        Set(ByVal value As subjectItem)
            vSubject = value
        End Set
    End Property

    '分野情報
    Public Property Division() As divisionItem
        Get
            Return vDivision
        End Get
        Set(ByVal value As divisionItem)
            vDivision = value
        End Set
    End Property

    '単元情報
    Public Property Section() As sectionItem
        Get
            Return vSection
        End Get
        Set(ByVal value As sectionItem)
            vSection = value
        End Set
    End Property

    '問題情報
    Public Property Question() As questionItem
        Get
            Return vQuestion
        End Get
        Set(ByVal value As questionItem)
            vQuestion = value
        End Set
    End Property

    '処理コード
    Public Property ProgressCode() As Integer
        Get
            Return vProgressCode
        End Get
        Set(ByVal value As Integer)
            vProgressCode = value
        End Set
    End Property

    '============================================================
    '[概  要]すべてのデータが設定されているかを返す
    '[説  明]すべてのデータが設定されているかを返す
    '[備  考]
    '============================================================
    Public Function isExistsAll() As Boolean
        ' Division is not checked, so an object filled by getSubjectToQuestionData, which never
        ' sets Division, can still report True.
        If (Me.Subject Is Nothing OrElse _
            Me.Section Is Nothing OrElse _
            Me.Question Is Nothing) Then
            Return False
        End If

        Return True
    End Function

    '============================================================
    '[概  要]クローン処理
    '[説  明]クローン処理
    '[備  考]
    '============================================================
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is shallow: the integers are copied, but the clone shares the same
        ' subjectItem, divisionItem, sectionItem and questionItem instances, so changing a
        ' property of the clone's Section also changes the original's Section.
        Return Me.MemberwiseClone()
    End Function

    '============================================================
    '[概  要]問題情報取得
    '[説  明]問題情報を取得する
    '[備  考]
    '============================================================
    Public Shared Function getSubjectCtrl(ByVal q As questionItem) As subjectCtrl
        ' Each parent lookup is keyed from the question itself, so q must already carry its
        ' subject, school level, division and section codes; a Nothing q throws a
        ' NullReferenceException at the first property access.
        Dim rtn As New subjectCtrl
        ' Uses modPublic.conn rather than a connection passed in by the caller.
        rtn.Subject = subjectItem.getSubjectData(modPublic.conn, q.SubjectCode, False)
        ' The division data is looked up by subject and school level only; the question's
        ' DivisionCode is not part of this call.
        rtn.Division = divisionItem.getDivisionData(modPublic.conn, q.SubjectCode, q.SchLvlCode)
        rtn.Section = sectionItem.getData(modPublic.conn, q.SubjectCode, q.SchLvlCode, q.DivisionCode, q.SectionCode)
        ' The given question object is stored by reference, so later changes to q show through
        ' Question.
        rtn.Question = q
        Return rtn
    End Function

    '============================================================
    '[概  要]教科マスタから問題データまでの取得処理
    '[説  明]教科・分野・単元マスタから問題データまでの情報を取得する。
    '[備  考]
    '============================================================
    Public Sub getSubjectToQuestionData(ByVal pConn As OleDb.OleDbConnection, _
                                        ByVal pSubjectCode As Integer, _
                                        ByVal pDivisionCode As Integer, _
                                        ByVal pSectionCode As Integer, _
                                        ByVal pQuestionCode As Integer, _
                                        ByVal pStep As Integer)
        Dim cm As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim sql As StringBuilder = Nothing

        Try
            cm = pConn.CreateCommand()

            '単元取得
            sql = New StringBuilder
            sql.Append("SELECT ")
            sql.Append("m_subject.subject_code,m_subject.subject_name,m_subject.grade_div, ")
            sql.Append("m_division.division_code,m_division.sch_level_code,m_division.division_name,m_division.description,m_division.show_seq,m_division.is_show,")
            sql.Append("m_section.section_code,m_section.section_name,m_section.description AS section_description, ")
            sql.Append("m_question.sch_level,m_question.step,m_question.question_code,m_question.question_name,m_question.question_count, ")
            sql.Append("m_question.folder_path,m_question.pdf_q,m_question.pdf_a,m_question.question_pages,m_question.answer_pages, ")
            sql.Append("m_question.print_format,m_question.vender_div,m_question.training_div ")
            sql.Append("FROM m_subject,m_division,m_section,m_question ")
            sql.Append("WHERE ")

            ' Joins the four tables on subject, division and section codes and school level. The filters below
            ' narrow the result to one question at one step.
            sql.Append("m_division.subject_code = m_subject.subject_code AND ")
            sql.Append("m_section.subject_code = m_subject.subject_code AND ")
            sql.Append("m_question.subject_code = m_subject.subject_code AND ")
            sql.Append("m_section.division_code = m_division.division_code AND ")
            sql.Append("m_question.division_code = m_division.division_code AND ")
            sql.Append("m_question.section_code = m_section.section_code AND ")
            sql.Append("m_question.sch_level = m_division.sch_level_code AND ")
            sql.Append("m_section.sch_level = m_division.sch_level_code AND ")

            ' Each master key is bound to a caller value; school level is not a filter here and is
            ' read from the matched row instead.
            sql.Append("m_subject.subject_code = @p_subject_code AND ")
            sql.Append("m_division.division_code = @p_division_code AND ")
            sql.Append("m_section.section_code = @p_section_code AND ")
            sql.Append("m_question.step = @p_step AND ")
            sql.Append("m_question.question_code = @p_question_code ")

            cm.CommandText = sql.ToString
            ' OleDb binds these by position, so they are added in the same order as the @
            ' placeholders in the SQL; adding or moving a condition means reordering these calls
            ' to match.
            cm = setDbParameter(cm, "p_subject_code", pSubjectCode)
            cm = setDbParameter(cm, "p_division_code", pDivisionCode)
            cm = setDbParameter(cm, "p_section_code", pSectionCode)
            cm = setDbParameter(cm, "p_step", pStep)
            cm = setDbParameter(cm, "p_question_code", pQuestionCode)

            dr = cm.ExecuteReader()

            ' All four parts are cleared before reading, so when no row matches, the object ends
            ' with every reference Nothing and isExistsAll returns False, instead of keeping
            ' values from an earlier call.
            Me.Subject = Nothing
            Me.Division = Nothing
            Me.Section = Nothing
            Me.Question = Nothing

            ' Only the first row is used; if the join matched more than one row, the rest are
            ' ignored.
            If (dr.Read()) Then
                Me.Subject = New subjectItem
                ' The subject and section codes come from the arguments, which the WHERE clause
                ' makes equal to the row's values, while the division code and school level are
                ' read from the row.
                Me.Subject.SubjectCode = pSubjectCode
                Me.Subject.Name = getDataFromDataReader(dr, "subject_name", False, String.Empty)
                Me.Subject.Grade = getDataFromDataReader(dr, "grade_div", False, 0)

                Me.Section = New sectionItem
                Me.Section.SubjectCode = pSubjectCode
                Me.Section.DivisionCode = getDataFromDataReader(dr, "division_code", False, 0)
                Me.Section.SchLvlCode = getDataFromDataReader(dr, "sch_level_code", False, 0)
                Me.Section.SectionCode = pSectionCode
                Me.Section.Name = getDataFromDataReader(dr, "section_name", False, String.Empty)
                ' section_description is the alias given to m_section.description in the SELECT,
                ' needed because m_division.description is in the same result set.
                Me.Section.SectionDescription = getDataFromDataReader(dr, "section_description", True, String.Empty)

                ' The reader still sits on the matched row, so questionItem builds the question
                ' from the m_question columns selected above; pConn is passed through to that
                ' method.
                Me.Question = questionItem.getQuestionItemFromDataReader(pConn, dr)
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Closes the reader and command on every path, including when no row matched or the
            ' query failed.
            DestroyDB(dr, cm, Nothing)
        End Try
    End Sub

End Class
End Namespace
