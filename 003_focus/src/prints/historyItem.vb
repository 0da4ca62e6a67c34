' Records and reads back the print history kept in the t_print table, where each historyItem is
' one printed sheet. The constructors fill an item from a question aimed at a class, a question
' aimed at one pupil, or an external test section, looking up subject, division and section names
' along the way. addData then inserts the item, numbering it per day through getMaxSeqNo. The
' isPrinted overloads count earlier matching rows, and getAllData reads a date range back, turning
' each row into an item through getItem. Every method works on an open connection supplied by the
' caller.
Imports System.Data.OleDb

Namespace prints
	''' <summary>
	''' Most properties map straight onto t_print columns. SchLvl, TargetSchLvl and Teacher are
	''' stored as codes and rebuilt on read, and SchLvl also supplies the stored school level name.
	''' </summary>
	Public Class historyItem

		' プロパティ -----------------------------------------------------------------
		Private vPrintDate As Date = Nothing
		Public Property PrintDate() As Date
			Get
				Return vPrintDate
			End Get
			Set(ByVal Value As Date)
				vPrintDate = Value
			End Set
		End Property

		''' <summary>
		''' This is filled only when a row is read back by getItem. addData ignores it and numbers
		''' the row itself from getMaxSeqNo.
		''' </summary>
		Private vSeqNo As Integer = 0
		Public Property SeqNo() As Integer
			Get
				Return vSeqNo
			End Get
			Set(ByVal Value As Integer)
				vSeqNo = Value
			End Set
		End Property

		Private vSubjectCode As Integer = 0
		Public Property SubjectCode() As Integer
			Get
				Return vSubjectCode
			End Get
			Set(ByVal Value As Integer)
				vSubjectCode = Value
			End Set
		End Property

		Private vSchLvl As students.schoolLevelItem = Nothing
		Public Property SchLvl() As students.schoolLevelItem
			Get
				Return vSchLvl
			End Get
			Set(ByVal Value As students.schoolLevelItem)
				vSchLvl = Value
			End Set
		End Property

		Private vDivisionCode As Integer = 0
		Public Property DivisionCode() As Integer
			Get
				Return vDivisionCode
			End Get
			Set(ByVal Value As Integer)
				vDivisionCode = Value
			End Set
		End Property

		Private vSectionCode As Integer = 0
		Public Property SectionCode() As Integer
			Get
				Return vSectionCode
			End Get
			Set(ByVal Value As Integer)
				vSectionCode = Value
			End Set
		End Property

		Private vQuestionCode As Integer = 0
		Public Property QuestionCode() As Integer
			Get
				Return vQuestionCode
			End Get
			Set(ByVal Value As Integer)
				vQuestionCode = Value
			End Set
		End Property

		Private vStep As Integer = 0
		''' <summary>
		''' Backed by vStep and stored in the step column. Both question constructors copy it from
		''' the question's Level.
		''' </summary>
		Public Property StepLevel() As Integer
			Get
				Return vStep
			End Get
			Set(ByVal Value As Integer)
				vStep = Value
			End Set
		End Property

		''' <summary>
		''' Stored as its integer value in the qa column, and converted back from that integer in
		''' getItem.
		''' </summary>
		Private vQA As subjects.questionItem.QA = subjects.questionItem.QA.Question
		Public Property QA() As subjects.questionItem.QA
			Get
				Return vQA
			End Get
			Set(ByVal Value As subjects.questionItem.QA)
				vQA = Value
			End Set
		End Property

		Private vSubjectName As String = String.Empty
		Public Property SubjectName() As String
			Get
				Return vSubjectName
			End Get
			Set(ByVal Value As String)
				vSubjectName = Value
			End Set
		End Property

		Private vDivisionName As String = String.Empty
		Public Property DivisionName() As String
			Get
				Return vDivisionName
			End Get
			Set(ByVal Value As String)
				vDivisionName = Value
			End Set
		End Property

		Private vSectionName As String = String.Empty
		Public Property SectionName() As String
			Get
				Return vSectionName
			End Get
			Set(ByVal Value As String)
				vSectionName = Value
			End Set
		End Property

		Private vQuestionName As String = String.Empty
		Public Property QuestionName() As String
			Get
				Return vQuestionName
			End Get
			Set(ByVal Value As String)
				vQuestionName = Value
			End Set
		End Property

		''' <summary>
		''' The class constructor takes this from the caller and the pupil constructor from the
		''' pupil record. The external test constructor leaves it Nothing.
		''' </summary>
		Private vTargetSchLvl As students.schoolLevelItem = Nothing
		Public Property TargetSchLvl() As students.schoolLevelItem
			Get
				Return vTargetSchLvl
			End Get
			Set(ByVal Value As students.schoolLevelItem)
				vTargetSchLvl = Value
			End Set
		End Property

		Private vTargetClassName As String = String.Empty
		Public Property TargetClassName() As String
			Get
				Return vTargetClassName
			End Get
			Set(ByVal Value As String)
				vTargetClassName = Value
			End Set
		End Property

		''' <summary>
		''' Set only for prints made for a single pupil. The pupil overload of isPrinted matches on
		''' this column and on no other target column.
		''' </summary>
		Private vTargetUnqCode As String = String.Empty
		Public Property TargetUnqCode() As String
			Get
				Return vTargetUnqCode
			End Get
			Set(ByVal Value As String)
				vTargetUnqCode = Value
			End Set
		End Property

		''' <summary>
		''' Only the question constructors set this, through their optional argument. getAllData
		''' filters on exact equality, so passing 0 selects rows stored without a test code.
		''' </summary>
		Private vTestCode As Integer = 0
		Public Property TestCode() As Integer
			Get
				Return vTestCode
			End Get
			Set(ByVal Value As Integer)
				vTestCode = Value
			End Set
		End Property

		''' <summary>
		''' addData stores only its TeacherCode. getItem rebuilds it with a lookup and leaves it
		''' Nothing when the stored code is 0.
		''' </summary>
		Private vTeacher As students.teacherItem = Nothing
		Public Property Teacher() As students.teacherItem
			Get
				Return vTeacher
			End Get
			Set(ByVal Value As students.teacherItem)
				vTeacher = Value
			End Set
		End Property

		Private vPrintPages As Integer = 0
		Public Property PrintPages() As Integer
			Get
				Return vPrintPages
			End Get
			Set(ByVal Value As Integer)
				vPrintPages = Value
			End Set
		End Property


		' インスタンス関連メソッド ----------------------------------------------------
		' 追加
		Public Sub addData(ByVal pConn As OleDb.OleDbConnection)
			Dim iCmd As OleDbCommand = Nothing
			Dim iSql As System.Text.StringBuilder = Nothing

			Try
				' コマンドの設定
				iCmd = pConn.CreateCommand
				' The column list and the placeholder list run in the same order. OleDb binds
				' parameters by position, so the setDbParameter calls below must keep that order
				' too.
				iSql = New System.Text.StringBuilder
				iSql.Append("INSERT INTO t_print ( ")
				iSql.Append("print_date,seq_no,")
				iSql.Append("subject_code,sch_level_code,division_code,section_code,question_code,step,qa,")
				iSql.Append("subject_name,sch_level_name,division_name,section_name,question_name,")
				iSql.Append("target_sch_level,target_class,target_unq_code,test_code,teacher_code,print_pages ")
				iSql.Append(" ) VALUES ( ")
				iSql.Append("@p_print_date,@p_seq_no,")
				iSql.Append("@p_subject_code,@p_sch_level_code,@p_division_code,@p_section_code,@p_question_code,@p_step,@p_qa,")
				iSql.Append("@p_subject_name,@p_sch_level_name,@p_division_name,@p_section_name,@p_question_name,")
				iSql.Append("@p_target_sch_level,@p_target_class,@p_target_unq_code,@p_test_code,@p_teacher_code,@p_print_pages ")
				iSql.Append(" ) ")
				iCmd.CommandText = iSql.ToString
				' Only the date part is stored, so every print made on one calendar day shares a
				' single sequence counter.
				iCmd = modDB.setDbParameter(iCmd, "p_print_date", vPrintDate.Date)
				' Numbers the row one past the day's highest seq_no. For example, with rows 1, 2
				' and 3 already on that date, MAX gives 3 and this row gets 4. The lookup runs on
				' the same connection before the insert executes.
				iCmd = modDB.setDbParameter(iCmd, "p_seq_no", getMaxSeqNo(pConn, vPrintDate.Date) + 1)
				iCmd = modDB.setDbParameter(iCmd, "p_subject_code", vSubjectCode)
				' SchLvl and Teacher are dereferenced while the parameters are built. Each must be
				' set before calling, or the insert is never run. A TargetSchLvl of Nothing is
				' stored as 0, meaning no class target.
				iCmd = modDB.setDbParameter(iCmd, "p_sch_level_code", vSchLvl.getSchLevelCode)
				iCmd = modDB.setDbParameter(iCmd, "p_division_code", vDivisionCode)
				iCmd = modDB.setDbParameter(iCmd, "p_section_code", vSectionCode)
				iCmd = modDB.setDbParameter(iCmd, "p_question_code", vQuestionCode)
				iCmd = modDB.setDbParameter(iCmd, "p_step", vStep)
				' The enum is written as its integer value, which getItem assigns back to QA.
				iCmd = modDB.setDbParameter(iCmd, "p_qa", CInt(vQA))
				iCmd = modDB.setDbParameter(iCmd, "p_subject_name", vSubjectName)
				' The school level name is derived from SchCode and Level and stored beside the
				' code, so a history row carries its own readable name.
				iCmd = modDB.setDbParameter(iCmd, "p_sch_level_name", students.schoolLevelItem.getSchoolLevelName(vSchLvl.SchCode, vSchLvl.Level))
				iCmd = modDB.setDbParameter(iCmd, "p_division_name", vDivisionName)
				iCmd = modDB.setDbParameter(iCmd, "p_section_name", vSectionName)
				iCmd = modDB.setDbParameter(iCmd, "p_question_name", vQuestionName)
				If vTargetSchLvl Is Nothing Then
					iCmd = modDB.setDbParameter(iCmd, "p_target_sch_level", 0)
				Else
					iCmd = modDB.setDbParameter(iCmd, "p_target_sch_level", vTargetSchLvl.getSchLevelCode)
				End If
				iCmd = modDB.setDbParameter(iCmd, "p_target_class", vTargetClassName)
				iCmd = modDB.setDbParameter(iCmd, "p_target_unq_code", vTargetUnqCode)
				iCmd = modDB.setDbParameter(iCmd, "p_test_code", vTestCode)
				iCmd = modDB.setDbParameter(iCmd, "p_teacher_code", vTeacher.TeacherCode)
				iCmd = modDB.setDbParameter(iCmd, "p_print_pages", vPrintPages)
				' 実行
				iCmd.ExecuteNonQuery()
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			Finally
				' Runs in every outcome, releasing the command whether the insert succeeded or
				' threw.
				DestroyDB(Nothing, iCmd, Nothing)
			End Try
		End Sub

		' 対象日付内の最大の整理番号を返す メソッド -------------------------------------
		Private Shared Function getMaxSeqNo(ByVal pConn As OleDb.OleDbConnection, ByVal pDate As Date) As Integer
			Dim iCmd As OleDbCommand = Nothing
			Dim iDR As OleDbDataReader = Nothing

			Dim iRet As Integer

			Try
				' コマンドの設定
				iCmd = pConn.CreateCommand
				' Takes MAX over a single date. The parameter is cut to its date part again so
				' that it compares equal to the date-only value addData stores.
				iCmd.CommandText = "SELECT MAX(seq_no) AS maxno FROM t_print WHERE print_date = @p_print_date "
				iCmd = modDB.setDbParameter(iCmd, "p_print_date", pDate.Date)
				' データ取得
				iDR = iCmd.ExecuteReader
				If iDR.Read Then
					' 0 is passed as the default value. When that default stands in for the NULL
					' MAX of a day with no prints, the first print of the day gets seq_no 1.
					iRet = modDB.getDataFromDataReader(iDR, "maxno", True, 0)
				Else
					iRet = 0
				End If
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			Finally
				DestroyDB(iDR, iCmd, Nothing)
			End Try

			Return iRet
		End Function

		' 対象項目が印刷済みかどうか返す クラス用 メソッド ---------------------------
		Public Shared Function isPrinted(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvl As students.schoolLevelItem, ByVal pSectionCode As Integer, ByVal pQuestionCode As Integer, ByVal pStep As Integer, ByVal pQA As subjects.questionItem.QA, ByVal pTargetSchLvl As students.schoolLevelItem, ByVal pTargetClassName As String) As Boolean
			Dim iCmd As OleDbCommand = Nothing
			Dim iDR As OleDbDataReader = Nothing
			Dim iSql As System.Text.StringBuilder = Nothing
			Dim iRet As Boolean
			Try
				' コマンドの設定
				iCmd = pConn.CreateCommand
				iSql = New System.Text.StringBuilder
				' Matches on the question identity (subject, school level, section, question, step
				' and QA) plus the class target. Division code and print date are not compared, so
				' a print on any earlier date counts.
				iSql.Append("SELECT COUNT(*) AS cnt FROM t_print WHERE ")
				iSql.Append("subject_code = @p_subject_code AND ")
				iSql.Append("sch_level_code = @p_sch_level_code AND ")
				iSql.Append("section_code = @p_section_code AND ")
				iSql.Append("question_code = @p_question_code AND ")
				iSql.Append("step = @p_step AND ")
				iSql.Append("qa = @p_qa AND ")
				iSql.Append("target_sch_level = @p_target_sch_level AND ")
				iSql.Append("target_class = @p_target_class ")
				iCmd.CommandText = iSql.ToString
				iCmd = setDbParameter(iCmd, "p_subject_code", pSubjectCode)
				' Both school level arguments are dereferenced while the parameters are built, so
				' each must be set.
				iCmd = setDbParameter(iCmd, "p_sch_level_code", pSchLvl.getSchLevelCode)
				iCmd = setDbParameter(iCmd, "p_section_code", pSectionCode)
				iCmd = setDbParameter(iCmd, "p_question_code", pQuestionCode)
				iCmd = setDbParameter(iCmd, "p_step", pStep)
				iCmd = setDbParameter(iCmd, "p_qa", CInt(pQA))
				iCmd = setDbParameter(iCmd, "p_target_sch_level", pTargetSchLvl.getSchLevelCode)
				iCmd = setDbParameter(iCmd, "p_target_class", pTargetClassName)
				' データ取得
				iDR = iCmd.ExecuteReader
				If iDR.Read Then
					' COUNT(*) yields a single row. Any count above zero means the item was
					' printed before, so two earlier prints give True and none gives False.
					iRet = modDB.getDataFromDataReader(iDR, "cnt", True, 0) > 0
				Else
					iRet = False
				End If
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			Finally
				DestroyDB(iDR, iCmd, Nothing)
			End Try

			Return iRet
		End Function
		' 対象項目が印刷済みかどうか返す 個人用 メソッド ---------------------------
		Public Shared Function isPrinted(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvl As students.schoolLevelItem, ByVal pSectionCode As Integer, ByVal pQuestionCode As Integer, ByVal pStep As Integer, ByVal pQA As subjects.questionItem.QA, ByVal pTargetUnqCode As String) As Boolean
			Dim iCmd As OleDbCommand = Nothing
			Dim iDR As OleDbDataReader = Nothing
			Dim iSql As System.Text.StringBuilder = Nothing
			Dim iRet As Boolean
			Try
				' コマンドの設定
				iCmd = pConn.CreateCommand
				iSql = New System.Text.StringBuilder
				' Uses the same question match as the class overload, but the target is the pupil
				' code alone. Class prints store an empty pupil code, so a print for the pupil's
				' class does not count here.
				iSql.Append("SELECT COUNT(*) AS cnt FROM t_print WHERE ")
				iSql.Append("subject_code = @p_subject_code AND ")
				iSql.Append("sch_level_code = @p_sch_level_code AND ")
				iSql.Append("section_code = @p_section_code AND ")
				iSql.Append("question_code = @p_question_code AND ")
				iSql.Append("step = @p_step AND ")
				iSql.Append("qa = @p_qa AND ")
				iSql.Append("target_unq_code = @p_target_unq_code ")
				iCmd.CommandText = iSql.ToString
				iCmd = setDbParameter(iCmd, "p_subject_code", pSubjectCode)
				iCmd = setDbParameter(iCmd, "p_sch_level_code", pSchLvl.getSchLevelCode)
				iCmd = setDbParameter(iCmd, "p_section_code", pSectionCode)
				iCmd = setDbParameter(iCmd, "p_question_code", pQuestionCode)
				iCmd = setDbParameter(iCmd, "p_step", pStep)
				iCmd = setDbParameter(iCmd, "p_qa", CInt(pQA))
				iCmd = setDbParameter(iCmd, "p_target_unq_code", pTargetUnqCode)
				' データ取得
				iDR = iCmd.ExecuteReader
				If iDR.Read Then
					iRet = modDB.getDataFromDataReader(iDR, "cnt", True, 0) > 0
				Else
					iRet = False
				End If
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			Finally
				DestroyDB(iDR, iCmd, Nothing)
			End Try

			Return iRet
		End Function


		' コンストラクタ -------------------------------------------------------------
		Public Sub New()

		End Sub

		' データ取得結果から項目を設定する コンストラクタ -----------------------------
		Public Sub New(ByVal pConn As OleDb.OleDbConnection, ByVal pDate As Date, ByVal pQuestion As focus.subjects.questionItem, ByVal pQA As subjects.questionItem.QA, ByVal pTargetSchLvl As students.schoolLevelItem, ByVal pTargetClassName As String, ByVal pTeacher As students.teacherItem, ByVal pPrintPages As Integer, Optional ByVal pTestCode As Integer = 0)
			Dim iDivision As subjects.divisionItem = Nothing
			Dim iSection As subjects.sectionItem = Nothing
			Dim iSubject As subjects.subjectItem = Nothing
			Dim iTeacher As students.teacherItem = Nothing

			Try
				' PrintDate keeps the caller's full value at this point; addData trims it to the
				' date when storing.
				vPrintDate = pDate
				vSubjectCode = pQuestion.SubjectCode
				' The question carries only a school level integer. It is turned into an object so
				' that addData can get both the code and the name from it.
				vSchLvl = students.schoolLevelItem.getSchoolLevelFromInt(pQuestion.SchLvlCode)
				vDivisionCode = pQuestion.DivisionCode
				vSectionCode = pQuestion.SectionCode
				vQuestionCode = pQuestion.QuestionCode
				vStep = pQuestion.Level
				vQA = pQA
				' Each name lookup may find nothing. The name then stays String.Empty and the item
				' is still built, so a missing master row gives a blank name rather than an error.
				iSubject = subjects.subjectItem.getSubjectData(pConn, pQuestion.SubjectCode, False)
				If Not iSubject Is Nothing Then
					vSubjectName = iSubject.Name
				End If
				iDivision = subjects.divisionItem.getDivisionData(pConn, pQuestion.SubjectCode, pQuestion.SchLvlCode, pQuestion.DivisionCode)
				If Not iDivision Is Nothing Then
					vDivisionName = iDivision.Name
				End If
				iSection = subjects.sectionItem.getData(pConn, pQuestion.SubjectCode, pQuestion.SchLvlCode, pQuestion.DivisionCode, pQuestion.SectionCode)
				If Not iSection Is Nothing Then
					vSectionName = iSection.Name
				End If
				vQuestionName = pQuestion.Name
				' This is a class target, so TargetUnqCode stays String.Empty.
				vTargetSchLvl = pTargetSchLvl
				vTargetClassName = pTargetClassName
				' pTestCode is 0 when the caller omits it.
				vTestCode = pTestCode
				vTeacher = pTeacher
				vPrintPages = pPrintPages
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			End Try
		End Sub

		Public Sub New(ByVal pConn As OleDb.OleDbConnection, ByVal pDate As Date, ByVal pQuestion As focus.subjects.questionItem, ByVal pQA As subjects.questionItem.QA, ByVal pTargetUnqCode As String, ByVal pTeacher As students.teacherItem, ByVal pPrintPages As Integer, Optional ByVal pTestCode As Integer = 0)
			Dim iDivision As subjects.divisionItem = Nothing
			Dim iSection As subjects.sectionItem = Nothing
			Dim iSubject As subjects.subjectItem = Nothing
			Dim iTeacher As students.teacherItem = Nothing
			Dim iTarget As students.studentItem = Nothing

			Try
				vPrintDate = pDate
				vSubjectCode = pQuestion.SubjectCode
				vSchLvl = students.schoolLevelItem.getSchoolLevelFromInt(pQuestion.SchLvlCode)
				vDivisionCode = pQuestion.DivisionCode
				vSectionCode = pQuestion.SectionCode
				vQuestionCode = pQuestion.QuestionCode
				vStep = pQuestion.Level
				vQA = pQA
				iSubject = subjects.subjectItem.getSubjectData(pConn, pQuestion.SubjectCode, False)
				If Not iSubject Is Nothing Then
					vSubjectName = iSubject.Name
				End If
				iDivision = subjects.divisionItem.getDivisionData(pConn, pQuestion.SubjectCode, pQuestion.SchLvlCode, pQuestion.DivisionCode)
				If Not iDivision Is Nothing Then
					vDivisionName = iDivision.Name
					' The division code is taken from the looked-up division row, replacing the
					' value copied from the question.
					vDivisionCode = iDivision.DivisionCode
				End If
				iSection = subjects.sectionItem.getData(pConn, pQuestion.SubjectCode, pQuestion.SchLvlCode, pQuestion.DivisionCode, pQuestion.SectionCode)
				If Not iSection Is Nothing Then
					vSectionName = iSection.Name
				End If
				vQuestionName = pQuestion.Name
				' The target's school level and class are copied from the pupil record. If no
				' pupil is found, TargetSchLvl stays Nothing, which addData stores as 0.
				iTarget = students.studentItem.getData(pConn, pTargetUnqCode)
				If Not iTarget Is Nothing Then
					vTargetSchLvl = iTarget.SchoolLevel
					vTargetClassName = iTarget.ClassName
				End If
				' The pupil code is stored even when no pupil record was found.
				vTargetUnqCode = pTargetUnqCode
				vTestCode = pTestCode
				vTeacher = pTeacher
				vPrintPages = pPrintPages
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			End Try
		End Sub
		' 外部テストからの 項目を設定する コンストラクタ -----------------------------
		Public Sub New(ByVal pConn As OleDb.OleDbConnection, ByVal pDate As Date, ByVal pTestInfo As subjects.intSectionItem, ByVal pQA As subjects.intSectionItem.QA, ByVal pTeacher As students.teacherItem, ByVal pPrintPages As Integer)
			Dim iDivision As subjects.intDivisionItem = Nothing
			Dim iSubject As subjects.subjectItem = Nothing
			Dim iTeacher As students.teacherItem = Nothing

			Try
				' No question applies to an external test section. QuestionCode, StepLevel,
				' QuestionName, TestCode and all target fields therefore stay at their defaults.
				vPrintDate = pDate
				vSubjectCode = pTestInfo.SubjectCode
				vSchLvl = students.schoolLevelItem.getSchoolLevelFromInt(pTestInfo.SchLvlCode)
				vDivisionCode = pTestInfo.DivisionCode
				vSectionCode = pTestInfo.SectionCode
				' The value comes from intSectionItem's own QA type and is held in the field typed
				' as questionItem.QA.
				vQA = pQA
				iSubject = subjects.subjectItem.getSubjectData(pConn, pTestInfo.SubjectCode, False)
				If Not iSubject Is Nothing Then
					vSubjectName = iSubject.Name
				End If
				' The division lookup goes through intDivisionItem rather than divisionItem. When
				' a row is found, its code replaces the one from the test section.
				iDivision = subjects.intDivisionItem.getDivisionData(pConn, pTestInfo.SubjectCode, pTestInfo.SchLvlCode, pTestInfo.DivisionCode)
				If Not iDivision Is Nothing Then
					vDivisionName = iDivision.Name
					vDivisionCode = iDivision.DivisionCode
				End If
				' The test section's own name fills SectionName, and no section lookup is made.
				vSectionName = pTestInfo.Name
				vTeacher = pTeacher
				vPrintPages = pPrintPages
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			End Try
		End Sub

		' 項目取得用 列挙子 ----------------------------------------------------------
		Public Enum GET_ORDER_TYPE
			''' <summary>
			''' DateOrder sorts by print date and then sequence. SchLvlOrder groups by target school
			''' level and class first, then by date and sequence.
			''' </summary>
			DateOrder = 0
			SchLvlOrder
		End Enum

		' 該当する項目一覧を返す 共用メソッド ----------------------------------------
		Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection, ByVal pFrom As Date, ByVal pTo As Date, ByVal pTestCode As Integer, ByVal pOrderType As GET_ORDER_TYPE, Optional ByVal pSchLvl As students.schoolLevelItem = Nothing, Optional ByVal pClassName As String = "", Optional ByVal pUnqCode As String = "", Optional ByVal pTeacherCode As Integer = 0) As ArrayList
			Dim iCmd As OleDbCommand = Nothing
			Dim iDr As OleDbDataReader = Nothing

			Dim iRet As ArrayList = Nothing

			Dim iSql As System.Text.StringBuilder = Nothing

			Try
				' コマンドの設定
				iCmd = pConn.CreateCommand
				' SQL文の作成
				iSql = New System.Text.StringBuilder
				' Both ends of the range are inclusive. Stored dates carry no time of day, so a
				' pFrom later than midnight skips rows from its own day, while a pTo with a time
				' still includes its day.
				iSql.Append("SELECT * FROM t_print WHERE ")
				iSql.Append("print_date >= @p_from AND ")
				iSql.Append("print_date <= @p_to AND ")
				iSql.Append("test_code = @p_test_code ")
				' パラメーター設定
				iCmd = setDbParameter(iCmd, "p_from", pFrom)
				iCmd = setDbParameter(iCmd, "p_to", pTo)
				iCmd = setDbParameter(iCmd, "p_test_code", pTestCode)
				' 学校レベルのパラメーターを設定
				If pSchLvl Is Nothing = False Then
					iSql.Append("AND target_sch_level = @p_target_sch_level ")
					iCmd = setDbParameter(iCmd, "p_target_sch_level", pSchLvl.getSchLevelCode)
				End If
				' クラス名が指定されている場合は条件に追加
				If pClassName <> String.Empty Then
					iSql.Append("AND target_class = @p_target_class ")
					iCmd = setDbParameter(iCmd, "p_target_class", pClassName)
				End If
				' UNQコードが指定されている場合は条件に追加
				If pUnqCode <> String.Empty Then
					iSql.Append("AND target_unq_code = @p_Unq_Code ")
					iCmd = setDbParameter(iCmd, "p_Unq_Code", pUnqCode)
				End If
				' 教師が指定されている場合は条件に追加
				If pTeacherCode > 0 Then
					iSql.Append("AND teacher_code = @p_teacher_code ")
					iCmd = setDbParameter(iCmd, "p_teacher_code", pTeacherCode)
				End If
				' 順番
				If pOrderType = GET_ORDER_TYPE.DateOrder Then
					iSql.Append("ORDER BY print_date, seq_no ")
				Else
					iSql.Append("ORDER BY target_sch_level,target_class,print_date,seq_no ")
				End If
				' SQL文の設定
				iCmd.CommandText = iSql.ToString
				' クエリーの実行
				iDr = iCmd.ExecuteReader
				' データがあった場合
				iRet = New ArrayList
				' The list is created before reading, so a query with no matches returns an empty
				' list rather than Nothing.
				While iDr.Read = True
					' Each element is a historyItem. getItem may run a teacher lookup on the same
					' connection while this reader is still open.
					iRet.Add(getItem(pConn, iDr))
				End While
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			Finally
				' Closes the reader and the command in every outcome.
				DestroyDB(iDr, iCmd, Nothing)
			End Try

			Return iRet
		End Function

		' 実処理

		' データリーダの内容から項目にして返す -- getAllData から呼ばれる メソッド --
		Private Shared Function getItem(ByVal pConn As OleDb.OleDbConnection, ByVal pDr As OleDbDataReader) As historyItem
			Dim iItem As historyItem = Nothing

			Try
				iItem = New historyItem
				' print_date and seq_no pass False as the helper's third argument, unlike every
				' other column, with Date.MinValue and 0 as their defaults.
				iItem.PrintDate = modDB.getDataFromDataReader(pDr, "print_date", False, Date.MinValue)
				iItem.SeqNo = modDB.getDataFromDataReader(pDr, "seq_no", False, 0)
				iItem.SubjectCode = modDB.getDataFromDataReader(pDr, "subject_code", True, 0)
				' When the column gives nothing, the school level falls back to the integer 1
				' before conversion.
				iItem.SchLvl = students.schoolLevelItem.getSchoolLevelFromInt(modDB.getDataFromDataReader(pDr, "sch_level_code", True, 1))
				iItem.DivisionCode = modDB.getDataFromDataReader(pDr, "division_code", True, 0)
				iItem.SectionCode = modDB.getDataFromDataReader(pDr, "section_code", True, 0)
				iItem.QuestionCode = modDB.getDataFromDataReader(pDr, "question_code", True, 0)
				iItem.StepLevel = modDB.getDataFromDataReader(pDr, "step", True, 0)
				iItem.QA = modDB.getDataFromDataReader(pDr, "qa", True, 0)
				iItem.SubjectName = modDB.getDataFromDataReader(pDr, "subject_name", True, String.Empty)
				iItem.DivisionName = modDB.getDataFromDataReader(pDr, "division_name", True, String.Empty)
				iItem.SectionName = modDB.getDataFromDataReader(pDr, "section_name", True, String.Empty)
				iItem.QuestionName = modDB.getDataFromDataReader(pDr, "question_name", True, String.Empty)
				' 0 is the value addData writes when there is no class target, so reading 0 leaves
				' TargetSchLvl as Nothing and the absence survives the round trip. Only a non-zero
				' code is converted, and it is read a second time from the same row to do so.
				If modDB.getDataFromDataReader(pDr, "target_sch_level", True, 0) <> 0 Then
					iItem.TargetSchLvl = students.schoolLevelItem.getSchoolLevelFromInt(modDB.getDataFromDataReader(pDr, "target_sch_level", True, 1))
				End If
				iItem.TargetClassName = modDB.getDataFromDataReader(pDr, "target_class", True, String.Empty)
				iItem.TargetUnqCode = modDB.getDataFromDataReader(pDr, "target_unq_code", True, String.Empty)
				iItem.TestCode = modDB.getDataFromDataReader(pDr, "test_code", True, 0)
				' A teacher code of 0 leaves Teacher as Nothing. Any other code is looked up
				' through pConn, so a list of n rows can make up to n extra queries.
				If modDB.getDataFromDataReader(pDr, "teacher_code", True, 0) <> 0 Then
					iItem.Teacher = students.teacherItem.getData(pConn, modDB.getDataFromDataReader(pDr, "teacher_code", True, 0))
				End If
				iItem.PrintPages = modDB.getDataFromDataReader(pDr, "print_pages", True, 0)
			Catch ex As et7Exception
				Throw ex
			Catch ex As Exception
				Throw ex
			End Try

			' Any failure while mapping a row propagates to the caller, so getAllData never adds a
			' partly filled item.
			Return iItem
		End Function

	End Class
End Namespace
