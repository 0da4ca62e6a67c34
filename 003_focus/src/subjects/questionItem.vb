' Models teaching-material records ("questions") read from the m_question table, plus a small key
' type that parses a "question:step" tag. The shared getQuestionData overloads,
' getNextQuestionData and getQuestionData_First each run a parameterised query and pass the first
' row to getQuestionItemFromDataReader, which builds the questionItem. Instance methods then use
' the loaded fields to look up the step name, locate the question or answer PDF on disk, find the
' latest scored date in t_result, or launch an external viewer for the PDF. Each query closes its
' reader and command through DestroyDB in a Finally block.
Imports System.Data.OleDb
Imports focus.Common
Namespace subjects
''' <summary>
''' Pairs a question code with a step level, built from a tag string by getQuestionLevelItem;
''' getQuestionData takes it with a sectionItem to load a full questionItem.
''' </summary>
Public Class questionLevelItem

#Region "定数定義"
    ''' <summary>
    ''' Separates the question code from the step level in a tag, as in "12:3".
    ''' </summary>
    Private Const DATA_SEPARATOR As String = ":"
#End Region

#Region "メンバー変数定義"
    Private vQuestionCode As Integer = 0
    Private vStep As Integer = 0
#End Region

#Region "プロパティー定義"
    Public Property QuestionCode() As Integer
        Set(ByVal value As Integer)
            vQuestionCode = value
        End Set
        Get
            Return vQuestionCode
        End Get
    End Property
    Public Property StepLevel() As Integer
        Set(ByVal value As Integer)
            vStep = value
        End Set
        Get
            Return vStep
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Parses a "code:step" tag. For "12:3" the separator sits at index 2, giving QuestionCode 12
    ''' and StepLevel 3. Returns Nothing when the separator is missing (IndexOf gives -1), is the
    ''' first character, or is the last character.
    ''' </summary>
    Public Shared Function getQuestionLevelItem(ByVal pTag As String) As questionLevelItem
        Dim vRet As questionLevelItem = Nothing
        Dim vIndex As Integer = 0
        Try
            vIndex = pTag.IndexOf(DATA_SEPARATOR)
            If vIndex > 0 Then
                ' Requires at least one character after the separator, so "12:" yields Nothing
                ' rather than an item.
                If (pTag.Length > vIndex + 1) Then
                    vRet = New questionLevelItem()
                    ' A part that IsNumeric rejects leaves that property at 0. For example,
                    ' "12:3:4" gives QuestionCode 12 but StepLevel 0, because "3:4" is not
                    ' numeric. A part like "2.7" passes IsNumeric and CInt rounds it to 3, while a
                    ' number too large for Integer throws an OverflowException from CInt.
                    If (IsNumeric(pTag.Substring(0, vIndex))) Then
                        vRet.QuestionCode = CInt(pTag.Substring(0, vIndex))
                    End If
                    If (IsNumeric(pTag.Substring(vIndex + 1))) Then
                        vRet.StepLevel = CInt(pTag.Substring(vIndex + 1))
                    End If
                End If
            End If
            Return vRet
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

End Class

''' <summary>
''' Extends sectionItem, whose subject, school-level, division and section codes together with the
''' question code and level identify one m_question row.
''' </summary>
Public Class questionItem
    Inherits sectionItem

#Region "Enum"

    ''' <summary>教材区分</summary>
    Public Enum VENDER_DIV
        ''' <summary>
        ''' Cast directly from the integer vender_div column in getQuestionItemFromDataReader, so
        ''' these numeric values must match the stored values.
        ''' </summary>
        Vender = 0
        Customer = 1
    End Enum

    ''' <summary>トレーニング区分</summary>
    Public Enum TRAINING_DIV
        ''' <summary>
        ''' Cast directly from the integer training_div column, so the numbers must stay in step
        ''' with the stored data.
        ''' </summary>
        Question = 0
        Training = 1
    End Enum

    ''' <summary>印刷形式</summary>
    Public Enum PRINT_FORMAT
        ''' <summary>
        ''' Read from print_format by an unchecked CType, so a stored value other than 0 or 1 still
        ''' ends up in PrintFormat.
        ''' </summary>
        Portrait = 0    '縦
        Landscape = 1   '横
    End Enum

    ''' <summary>PDFの種類</summary>
    Public Enum QA
        ''' <summary>
        ''' Starts at 1, not 0. Any value other than Question is treated as the answer PDF by
        ''' getFileInfo and getPDFpath.
        ''' </summary>
        Question = 1
        Answer = 2
    End Enum
#End Region

#Region "メンバー変数定義"
    Private vQuestionCode As Integer = 0
    Private vLevel As Integer = 0
    Private vQcount As Integer = 0
    Private vFolderName As String = String.Empty
    Private vPdfQ As String = String.Empty
    Private vPdfA As String = String.Empty
    Private vQpages As Integer = 0
    Private vApages As Integer = 0
    Private vVenderDiv As VENDER_DIV = VENDER_DIV.Vender
    ''' <summary>
    ''' Has no initializer, so it starts as Portrait (0) until getQuestionItemFromDataReader sets
    ''' it.
    ''' </summary>
    Private vPrintFormat As PRINT_FORMAT
    Private vTrainingDiv As TRAINING_DIV = TRAINING_DIV.Question
#End Region

#Region "プロパティ定義"
    Public Property QuestionCode() As Integer
        Set(ByVal value As Integer)
            vQuestionCode = value
        End Set
        Get
            Return vQuestionCode
        End Get
    End Property

    Public Property Level() As Integer
        Set(ByVal value As Integer)
            vLevel = value
        End Set
        Get
            Return vLevel
        End Get
    End Property

    Public Property Qcount() As Integer
        Set(ByVal value As Integer)
            vQcount = value
        End Set
        Get
            Return vQcount
        End Get
    End Property
    Public Property FolderName() As String
        Set(ByVal value As String)
            vFolderName = value
        End Set
        Get
            Return vFolderName
        End Get
    End Property

    Public Property PdfQ() As String
        Set(ByVal value As String)
            vPdfQ = value
        End Set
        Get
            Return vPdfQ
        End Get
    End Property
    Public Property PdfA() As String
        Set(ByVal value As String)
            vPdfA = value
        End Set
        Get
            Return vPdfA
        End Get
    End Property

    Public Property Qpages() As Integer
        Set(ByVal value As Integer)
            vQpages = value
        End Set
        Get
            Return vQpages
        End Get
    End Property
    Public Property Apages() As Integer
        Set(ByVal value As Integer)
            vApages = value
        End Set
        Get
            Return vApages
        End Get
    End Property

    Public Property PrintFormat() As PRINT_FORMAT
        Set(ByVal value As PRINT_FORMAT)
            vPrintFormat = value
        End Set
        Get
            Return vPrintFormat
        End Get
    End Property

    ''' <summary>教材区分(正規品/自主作成品のフラグ)</summary>
    ''' <value>区分</value>
    ''' <returns>区分</returns>
    Public Property VenderDiv() As VENDER_DIV
        Set(ByVal value As VENDER_DIV)
            vVenderDiv = value
        End Set
        Get
            Return vVenderDiv
        End Get
    End Property

    ''' <summary>トレーニング区分(問題/トレーニングのフラグ)</summary>
    ''' <value>区分</value>
    ''' <returns>区分</returns>
    Public Property TrainingDiv() As TRAINING_DIV
        Set(ByVal value As TRAINING_DIV)
            vTrainingDiv = value
        End Set
        Get
            Return vTrainingDiv
        End Get
    End Property

#End Region

#Region "クラス定数取得"
    ''' <summary>
    ''' Builds a composite key from the inherited section codes plus the question code and level.
    ''' School level is included, so items that differ only by school level get different keys.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            ' Values 1, 2, 3, 4, 5 and 6 produce "1-2-3-4-5-6".
            Return vSubjectCode.ToString & "-" & vSchLvlCode.ToString & "-" & vDivisionCode.ToString & "-" & vSectionCode.ToString & "-" & vQuestionCode.ToString & "-" & vLevel.ToString
        End Get
    End Property
#End Region


#Region "教材レベル名取得"
    ''' <summary>
    ''' Looks up the display name of this item's Level in m_step. Throws a critical et7Exception
    ''' (code 42) naming the level when no row matches, so the caller never gets an empty name for a
    ''' missing step.
    ''' </summary>
    Public Function getLevelName(ByVal pConn As OleDb.OleDbConnection) As String
        Dim vRet As String
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing

        Try
            vCmd = pConn.CreateCommand()
            vCmd.CommandText = "SELECT name FROM m_step WHERE step = @p_step "
            ' Only the Level is bound; the other codes on this item play no part in the lookup.
            vCmd = setDbParameter(vCmd, "p_step", Level)
            vRd = vCmd.ExecuteReader()
            If (vRd.Read()) Then
                vRet = getDataFromDataReader(vRd, "name", False, String.Empty)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 42, False, "難易名称の取得に失敗しました。[" & Level.ToString & "]", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try
        Return vRet
    End Function
#End Region


#Region "PDF情報取得(PDFの存在チェック含む)"
    ''' <summary>
    ''' Builds the PDF path from getBasePdfPath, FolderName, the PdfQ or PdfA stem and a "Q" or "A"
    ''' suffix. For FolderName "math" and PdfQ "001", the path ends in "math\001Q.pdf". Uses the
    ''' module-level conn, not a passed connection. Returns the FileInfo only when the file exists;
    ''' otherwise returns Nothing.
    ''' </summary>
    Public Function getFileInfo(ByVal QorA As QA) As System.IO.FileInfo
        Dim vSb As System.Text.StringBuilder = Nothing
        Dim vFi As System.IO.FileInfo = Nothing
        Dim vRet As System.IO.FileInfo

        Try
            'PDFファイル名の作成
            vSb = New System.Text.StringBuilder
            vSb.Append(getBasePdfPath(conn))
            vSb.Append(Me.FolderName)
            vSb.Append("\")
            ' Unlike getPDFpath, there is no check for a blank PdfA, so an answer request with an
            ' empty stem still looks for "<folder>\A.pdf".
            If QorA = QA.Question Then
                vSb.Append(Me.PdfQ)
                vSb.Append("Q")
            Else
                vSb.Append(Me.PdfA)
                vSb.Append("A")
            End If
            vSb.Append(".pdf")
            vFi = New System.IO.FileInfo(vSb.ToString)

            If vFi.Exists Then
                vRet = vFi
            Else
                vRet = Nothing
            End If
        Catch vEx As System.Exception
            Throw vEx
        End Try
        Return vRet
    End Function

    ''' <summary>
    ''' PDFパスの取得
    ''' </summary>
    ''' <param name="pQA">PDFタイプ(problems or answers)</param>
    ''' <returns>あれば:パス無ければ:String.Empty</returns>
    Public Shared Function getPDFpath(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pItem As questionItem, ByVal pQA As QA) As String
        ' Builds the same path as getFileInfo but as a string, using the given connection and
        ' item. Returns String.Empty when the answer stem is blank or the file is absent, so
        ' callers test for an empty string rather than Nothing.
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'PDFファイル名の作成
            vSb = New System.Text.StringBuilder
            vSb.Append(modCommon.getBasePdfPath(pConn))
            vSb.Append(pItem.FolderName)
            vSb.Append("\")
            If pQA = QA.Question Then
                vSb.Append(pItem.PdfQ)
                vSb.Append("Q")
            Else
                ''正答のPDFファイル名が未設定の場合
                If pItem.PdfA.Trim = String.Empty Then
                    ' Stops before touching the file system when no answer PDF name is set. This
                    ' keeps a bare "A.pdf" in the folder from being picked up.
                    Return String.Empty
                End If
                vSb.Append(pItem.PdfA)
                vSb.Append("A")
            End If
            vSb.Append(".pdf")

            ' The path is rebuilt by vSb.ToString for the check and again for the return, and both
            ' calls give the same text.
            If System.IO.File.Exists(vSb.ToString) = True Then
                Return vSb.ToString
            Else
                Return String.Empty
            End If
        Catch vEx As System.Exception
            Throw vEx
        End Try
    End Function

#End Region

#Region "TrResultオブジェクト作成"
    ''' <summary>
    ''' Loads the single m_question row matching all six key columns, school level included. Returns
    ''' Nothing when no row matches.
    ''' </summary>
    Public Shared Function getQuestionData(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvlCode As Integer _
                                                , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                                , ByVal pQuestionCode As Integer, ByVal pLevel As Integer) As questionItem
        Dim vRet As questionItem
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT * FROM m_question WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("sch_level = @p_sch_level AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            vSb.Append("step = @p_step AND ")
            vSb.Append("question_code = @p_question_code ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            ' Keep the setDbParameter calls in the same order as the placeholders in the SQL text.
            ' OleDb text commands bind parameters by position, so reordering either side would
            ' bind values to the wrong columns.
            vCmd = setDbParameter(vCmd, "p_subject_code", pSubjectCode)
            vCmd = setDbParameter(vCmd, "p_sch_level", pSchLvlCode)
            vCmd = setDbParameter(vCmd, "P_division_code", pDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", pSectionCode)
            vCmd = setDbParameter(vCmd, "p_step", pLevel)
            vCmd = setDbParameter(vCmd, "p_question_code", pQuestionCode)
            vRd = vCmd.ExecuteReader()
            ' Only the first row is read; the six-column filter is expected to identify at most
            ' one row.
            If (vRd.Read()) Then
                vRet = getQuestionItemFromDataReader(pConn, vRd)
            Else
                vRet = Nothing
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function

#Region "データの取得 主キーを設定せず'10/07/14"
    ''' <summary>
    ''' Same lookup as getQuestionData but without sch_level. If several rows differ only by school
    ''' level, whichever row the reader returns first is used, because there is no ORDER BY.
    ''' </summary>
    Public Shared Function getQuestionDataIgnoreSch(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer _
                                                , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                                , ByVal pQuestionCode As Integer, ByVal pLevel As Integer) As questionItem
        Dim vRet As questionItem
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT * FROM m_question WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            vSb.Append("step = @p_step AND ")
            vSb.Append("question_code = @p_question_code ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            vCmd = setDbParameter(vCmd, "p_subject_code", pSubjectCode)
            vCmd = setDbParameter(vCmd, "P_division_code", pDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", pSectionCode)
            vCmd = setDbParameter(vCmd, "p_step", pLevel)
            vCmd = setDbParameter(vCmd, "p_question_code", pQuestionCode)
            vRd = vCmd.ExecuteReader()
            If (vRd.Read()) Then
                vRet = getQuestionItemFromDataReader(pConn, vRd)
            Else
                vRet = Nothing
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function
#End Region

    ''' <summary>
    ''' Finds the question that follows pQuestionCode within the same subject, division, section and
    ''' step, ignoring school level. With question codes 1, 3 and 7, current code 3 returns 7, and
    ''' current code 7 returns Nothing.
    ''' </summary>
    Public Shared Function getNextQuestionData(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer _
                                               , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                               , ByVal pQuestionCode As Integer, ByVal pLevel As Integer) As questionItem
        Dim vRet As questionItem
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT * FROM m_question WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            ' A strict greater-than combined with ORDER BY question_code makes the first row read
            ' the nearest following code.
            vSb.Append("question_code > @p_question_code AND ")
            vSb.Append("step = @p_step ")
            vSb.Append("ORDER BY question_code ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            vCmd = setDbParameter(vCmd, "p_subject_code", pSubjectCode)
            vCmd = setDbParameter(vCmd, "p_division_code", pDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", pSectionCode)
            vCmd = setDbParameter(vCmd, "p_question_code", pQuestionCode)
            vCmd = setDbParameter(vCmd, "p_step", pLevel)
            vRd = vCmd.ExecuteReader()
            If (vRd.Read()) Then
                vRet = getQuestionItemFromDataReader(pConn, vRd)
            Else
                vRet = Nothing
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function

    ''' <summary>
    ''' Reports whether any question exists for the subject, division, section and step, ignoring
    ''' question code and school level.
    ''' </summary>
    Public Shared Function isExistsData(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer _
                                               , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                               , ByVal pLevel As Integer) As Boolean
        Dim vRet As Boolean
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT COUNT(*) AS cnt FROM m_question WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            vSb.Append("step = @p_step ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            vCmd = setDbParameter(vCmd, "p_subject_code", pSubjectCode)
            vCmd = setDbParameter(vCmd, "p_division_code", pDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", pSectionCode)
            vCmd = setDbParameter(vCmd, "p_step", pLevel)
            vRd = vCmd.ExecuteReader()
            ' COUNT(*) returns one row, so the warning with code 24 in the else branch is raised
            ' only if the reader yields no row at all.
            If (vRd.Read()) Then
                vRet = (getDataFromDataReader(vRd, "cnt", False, 0) > 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 24, False, "プリント種別情報の存在チェック時にエラーが発生しました。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function

    ''' <summary>
    ''' Returns the question with the lowest question_code for the subject, division, section and
    ''' step, or Nothing if there are none. It pairs with getNextQuestionData to step through the
    ''' questions in code order.
    ''' </summary>
    Public Shared Function getQuestionData_First(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer _
                                                   , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                                   , ByVal pLevel As Integer) As questionItem
        Dim vRet As questionItem
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT * FROM m_question WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            vSb.Append("step = @p_step ")
            vSb.Append("ORDER BY question_code ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            vCmd = setDbParameter(vCmd, "p_subject_code", pSubjectCode)
            vCmd = setDbParameter(vCmd, "p_division_code", pDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", pSectionCode)
            vCmd = setDbParameter(vCmd, "p_step", pLevel)
            vRd = vCmd.ExecuteReader()
            If (vRd.Read()) Then
                vRet = getQuestionItemFromDataReader(pConn, vRd)
            Else
                vRet = Nothing
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function
#End Region

    ''' <summary>
    ''' Returns the latest scored_date in t_result for this question and level for exactly one
    ''' student. The filter uses the inherited subject, division and section codes but not school
    ''' level. A Nothing list, or one with a count other than 1, gives DateTime.MinValue without
    ''' querying.
    ''' </summary>
    Public Function getTriedDate(ByVal pConn As OleDb.OleDbConnection, ByVal vNos As ArrayList, ByVal pPlanCode As Integer) As DateTime
        Dim vRet As DateTime
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing
        Dim vUnqNo As String = String.Empty

        Try
            If vNos Is Nothing Then
                Return DateTime.MinValue
            ElseIf vNos.Count <> 1 Then
                Return DateTime.MinValue
            End If

            'SQL文の作成
            vCmd = pConn.CreateCommand()
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT MAX(scored_date) AS maxdate FROM t_result WHERE ")
            vSb.Append("subject_code = @p_subject_code AND ")
            vSb.Append("division_code = @p_division_code AND ")
            vSb.Append("section_code = @p_section_code AND ")
            vSb.Append("question_code = @p_question_code AND ")
            vSb.Append("step = @p_step AND ")
            vSb.Append("unq_no = @p_unq_no ")
            ' Parameters are added in the order their placeholders appear in the SQL, with
            ' p_unq_no last and p_plan_code appended after it only when its clause is appended.
            ' This keeps positional binding aligned.
            vCmd = setDbParameter(vCmd, "p_subject_code", vSubjectCode)
            vCmd = setDbParameter(vCmd, "p_division_code", vDivisionCode)
            vCmd = setDbParameter(vCmd, "p_section_code", vSectionCode)
            vCmd = setDbParameter(vCmd, "p_question_code", vQuestionCode)
            vCmd = setDbParameter(vCmd, "p_step", vLevel)
            ' The list entry may be a studentItem, whose UnqCode is used, or a Long, which is
            ' converted to a string. Any other type leaves vUnqNo as String.Empty.
            If TypeOf vNos(0) Is students.studentItem Then
                vUnqNo = DirectCast(vNos(0), students.studentItem).UnqCode
            ElseIf TypeOf vNos(0) Is Long Then
                vUnqNo = vNos(0)
            End If
            vCmd = setDbParameter(vCmd, "p_unq_no", vUnqNo)
            ' A plan code of -1 means no plan filter; any other value adds the plan_code
            ' condition.
            If pPlanCode <> -1 Then
                vSb.Append("AND plan_code = @p_plan_code ")
                vCmd = setDbParameter(vCmd, "p_plan_code", pPlanCode)
            End If

            ' CommandText is assigned only after the optional plan clause has been appended, so
            ' the text and the bound parameters match.
            vCmd.CommandText = vSb.ToString

            vRd = vCmd.ExecuteReader()
            If vRd.Read Then
                ' MAX over no matching rows returns a single NULL row, which getDataFromDataReader
                ' turns into the DateTime.MinValue default.
                vRet = getDataFromDataReader(vRd, "maxdate", True, DateTime.MinValue)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 317, False, "成績情報の取得時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If

        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            ' Any non-et7Exception failure is wrapped in a critical et7Exception (code 317) that
            ' carries the original exception.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 317, False, "成績情報の取得時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, vEx)
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function

    ''' <summary>
    ''' Checks whether the same question code and step appear at an earlier position in the subject.
    ''' An earlier position is a lower division, or the same division with a lower section. School
    ''' level is ignored.
    ''' </summary>
    Public Shared Function isExistsPriorQuestion(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer _
                                                    , ByVal pDivisionCode As Integer, ByVal pSectionCode As Integer _
                                                    , ByVal pQuestionCode As Integer, ByVal pLevel As Integer) As Boolean
        Dim vRet As Boolean
        Dim vCmd As OleDbCommand = Nothing
        Dim vRd As OleDbDataReader = Nothing
        Dim vSb As System.Text.StringBuilder = Nothing
        Try
            'SQL文の作成
            vSb = New System.Text.StringBuilder
            vSb.Append("SELECT COUNT(*) AS cnt FROM m_question WHERE ")
            vSb.Append("question_code = ")
            vSb.Append(pQuestionCode.ToString)
            vSb.Append(" AND step = ")
            vSb.Append(pLevel.ToString)
            vSb.Append(" AND subject_code = ")
            vSb.Append(pSubjectCode.ToString)
            vSb.Append(" AND ")
            ' For division 3 and section 5, rows in division 2 (any section) or in division 3 with
            ' sections 1 to 4 match. Rows in division 3 section 5 itself do not. The values are
            ' integers formatted straight into the SQL, with no parameters.
            vSb.Append("(( division_code < ")
            vSb.Append(pDivisionCode.ToString)
            vSb.Append(" ) OR (( division_code = ")
            vSb.Append(pDivisionCode.ToString)
            vSb.Append(" ) AND ( section_code < ")
            vSb.Append(pSectionCode.ToString)
            vSb.Append(" ))) ")

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = vSb.ToString
            vRd = vCmd.ExecuteReader()
            If (vRd.Read()) Then
                vRet = (getDataFromDataReader(vRd, "cnt", False, 0) > 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 25, False, "プリント種別情報の存在チェック時にエラーが発生しました。", MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            'カーソルを閉じる
            DestroyDB(vRd, vCmd)
        End Try

        Return vRet
    End Function

    ''' <summary>
    ''' Maps the current row of an already advanced reader into a new questionItem. The caller must
    ''' have called Read and got True first. pConn is not used in the mapping.
    ''' </summary>
    Public Shared Function getQuestionItemFromDataReader(ByVal pConn As OleDb.OleDbConnection _
                                                , ByVal pDr As OleDb.OleDbDataReader) As questionItem
        Dim vRet As questionItem = Nothing

        Try

            vRet = New questionItem

            vRet.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
            vRet.SchLvlCode = getDataFromDataReader(pDr, "sch_level", False, 0)
            vRet.DivisionCode = getDataFromDataReader(pDr, "division_code", False, 0)
            vRet.SectionCode = getDataFromDataReader(pDr, "section_code", False, 0)
            vRet.QuestionCode = getDataFromDataReader(pDr, "question_code", False, 0)
            vRet.Level = getDataFromDataReader(pDr, "step", False, 0)
            vRet.Name = getDataFromDataReader(pDr, "question_name", False, String.Empty)
            vRet.Qcount = getDataFromDataReader(pDr, "question_count", False, 0)
            vRet.FolderName = getDataFromDataReader(pDr, "folder_path", False, String.Empty)
            vRet.PdfQ = getDataFromDataReader(pDr, "pdf_q", False, String.Empty)
            vRet.PdfA = getDataFromDataReader(pDr, "pdf_a", True, String.Empty)
            vRet.Qpages = getDataFromDataReader(pDr, "question_pages", False, 0)
            vRet.Apages = getDataFromDataReader(pDr, "answer_pages", False, 0)
            ' The integer columns are cast to the enums with CType, which does not check that the
            ' value is a defined member.
            vRet.PrintFormat = CType(getDataFromDataReader(pDr, "print_format", False, 0), PRINT_FORMAT)
            vRet.VenderDiv = CType(getDataFromDataReader(pDr, "vender_div", False, 0), VENDER_DIV)
            vRet.TrainingDiv = CType(getDataFromDataReader(pDr, "training_div", False, 0), TRAINING_DIV)
            Return vRet
        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        End Try
    End Function

    ''' <summary>questionItemオブジェクト作成</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSection">範囲オブジェクト</param>
    ''' <param name="pQuestionLevel">問題・難易度キー</param>
    ''' <returns>教材オブジェクト</returns>
    Public Shared Function getQuestionData(ByVal pConn As OleDb.OleDbConnection _
                                        , ByVal pSection As sectionItem _
                                        , ByVal pQuestionLevel As questionLevelItem) As questionItem
        ' Returns Nothing when either argument is Nothing. Otherwise it takes the four section
        ' codes from pSection and the question code and step from pQuestionLevel, then delegates
        ' to the six-key getQuestionData.
        Dim vRet As questionItem = Nothing
        Try
            If pSection Is Nothing Then
                Return Nothing
            ElseIf pQuestionLevel Is Nothing Then
                Return Nothing
            End If

            ' A questionLevelItem whose tag part was not numeric carries 0 here, and that 0 is
            ' used as a real key value in the query.
            vRet = questionItem.getQuestionData(pConn _
                                                            , pSection.SubjectCode _
                                                            , pSection.SchLvlCode _
                                                            , pSection.DivisionCode _
                                                            , pSection.SectionCode _
                                                            , pQuestionLevel.QuestionCode _
                                                            , pQuestionLevel.StepLevel)

        Catch vEx As et7Exception
            Throw vEx
        Catch ex As System.Exception
            Throw ex
        End Try

        Return vRet
    End Function

#Region "内部処理"
    ''' <summary>
    ''' PDFファイルのプレビュー
    ''' </summary>
    Public Sub previewPDF(ByVal pQA As QA, ByVal pForm As System.Windows.Forms.Form)

        Dim vItem As prints.printItem = Nothing
        Dim vExeCode As Integer = 0
        Dim vExePath As String = String.Empty

        Try
            ''カーソルの変更
            pForm.Cursor = Cursors.WaitCursor

            ''印刷パラメータを作成
            vItem = prints.printCtrl.getPrintingParameterByQuesion(pQA, Me, Nothing)
            ' When no print parameters can be built, the sub exits early, and the Finally block
            ' still restores the cursor and visibility.
            If vItem Is Nothing Then
                Exit Sub
            End If

            ' The viewer program is chosen from the configured preview mode. Reader and
            ' ReaderDirect share one executable, and any unrecognised mode falls through to the
            ' third executable.
            Select Case getUsingProgram(focus.config.clsConfig.PDF_OUTPUT_MODE.Preview, modPublic.conn)
                Case USING_PROGRAMS.Standard    ''標準操作
                    '標準を使う場合は、常にオブジェクトを作成する必要がある
                    AcrobatStandardObject = getAcrobatWorker(AcrobatStandardObject, "AcroExch.App", True)
                    ' Only the Standard branch creates the Acrobat object before choosing the
                    ' executable; the other branches only set the path.
                    vExePath = (Application.StartupPath & "\e7w\e7vs\e7vs.exe")

                Case USING_PROGRAMS.Reader, USING_PROGRAMS.ReaderDirect ''リーダー
                    vExePath = (Application.StartupPath & "\e7w\e7vr\e7vr.exe")

                Case Else   ''何もない場合にはフリーソフトを使う
                    vExePath = (Application.StartupPath & "\e7w\e7vf\e7vf.exe")

            End Select
            ''パラメータの追加とプロセスの起動
            vExeCode = getProcessExitCodeWithWaitWindow(vExePath, vItem.getPrintableName(modPublic.conn, prints.printItem.PRINTING_MODE.Preview), pForm, "")

        Catch vEx As et7Exception
            Throw vEx
        Catch vEx As System.Exception
            Throw vEx
        Finally
            ' Runs on every path, including early exit and exceptions, so the form is shown again
            ' and the cursor restored even when launching the viewer fails.
            pForm.Visible = True
            'カーソルの復元
            pForm.Cursor = Cursors.Default
        End Try

    End Sub
#End Region

End Class
End Namespace
