' Reads and writes student records in the t_student table over a caller-supplied, already open
' OleDb connection. Add and Update send the values held in this object's inherited
' studentProperties fields, using private helpers that add parameters in the order of the SQL
' placeholders. Delete and setLastStudyInfo each run several statements in one transaction and
' roll it back on any exception. The shared lookups turn reader rows into new instances through
' getStudentItem. Each method passes its command, reader and transaction to modDB.DestroyDB in its
' Finally block, and either rethrows et7Exception as is or wraps other errors in a numbered
' et7Exception.
Imports System.Linq
Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace students
''' <summary>
''' Instance members act on the current object's inherited fields. Shared members take only a
''' connection and keys, and build fresh instances from query results.
''' </summary>
Public Class studentItem

    Inherits studentProperties

    ' すべての生徒を指すキー
    Public Const ALL_STUDENTS As String = "0"

    ''' <summary>
    ''' 新しい生徒情報をDBに追加します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Add(ByVal pConn As OleDbConnection)

        Dim cmd As OleDbCommand = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            sql = New System.Text.StringBuilder

            sql.Append("INSERT INTO t_student ( ")
            sql.Append("unq_code,name,sch_code,level_code,class,sheet_no,sex,room_code,school_code,school_name,person_code ")
            sql.Append(" ) VALUES ( ")
            ' The VALUES list has eleven placeholders in the same order as the eleven columns on
            ' the line above. The sex placeholder is written without the p_ prefix.
            sql.Append("@p_unq_code,@p_name,@p_sch_code,@p_level_code,@p_class,@p_sheet_no,@sex,@p_room_code,@p_school_code,@p_school_name,@p_person_code ")
            sql.Append(" ) ")
            cmd = pConn.CreateCommand
            cmd.CommandText = sql.ToString
            ' OleDb binds the parameters of a text command by position, not by name. The order in
            ' which setParameterForAdd adds parameters must therefore follow the placeholder
            ' order, and that order is why the differently named sex placeholder still receives
            ' its value.
            cmd = setParameterForAdd(cmd)

            ' A duplicate key or another constraint failure raised here is caught by the general
            ' handler below. It is rethrown as an et7Exception with code 26, with the driver
            ' message appended.
            cmd.ExecuteNonQuery()

        Catch ex As et7Exception

            '再スロー
            Throw ex

        Catch ex As Exception

            'et7Exceptionに挟んで再スロー
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   26, False, _
                                   "生徒データの登録中にエラーが発生しました。" & vbNewLine & ex.Message, _
                                   MessageBoxIcon.Error, _
                                   MessageBoxButtons.OK, _
                                   Nothing)
        Finally
            ' This runs on success and on failure, so the command is handed to modDB.DestroyDB
            ' whether or not the insert worked. The connection is not passed and stays open for
            ' the caller.
            modDB.DestroyDB(Nothing, cmd, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' パラメータをCoomandオブジェクトにセットします
    ''' </summary>
    ''' <param name="pCmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setParameterForAdd(ByVal pCmd As OleDbCommand) As OleDbCommand

        Try
            ' These parameters follow the INSERT column list one for one. Reordering, adding or
            ' removing a line here without changing the SQL in Add shifts every value after it
            ' into the wrong column.
            pCmd.Parameters.Add(New OleDbParameter("@p_unq_code", UnqCode))
            pCmd.Parameters.Add(New OleDbParameter("@p_name", Name))
            ' SchCode is passed through CInt, so the database gets its integer value.
            ' getStudentItem reads that integer back into SchCode. SchoolLevel must be set before
            ' Add is called, or this line fails.
            pCmd.Parameters.Add(New OleDbParameter("@p_sch_code", CInt(SchoolLevel.SchCode)))
            pCmd.Parameters.Add(New OleDbParameter("@p_level_code", SchoolLevel.Level))
            pCmd.Parameters.Add(New OleDbParameter("@p_class", ClassName))
            pCmd.Parameters.Add(New OleDbParameter("@p_sheet_no", SheetNo))
            pCmd.Parameters.Add(New OleDbParameter("@p_sex", sex))
            pCmd.Parameters.Add(New OleDbParameter("@p_room_code", RoomCode))
            pCmd.Parameters.Add(New OleDbParameter("@p_school_code", SchoolCode))
            pCmd.Parameters.Add(New OleDbParameter("@p_school_name", SchoolName))
            pCmd.Parameters.Add(New OleDbParameter("@p_person_code", PersonCode))

            Return pCmd

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 生徒情報を更新します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <remarks></remarks>
    Public Sub Update(ByVal pConn As OleDbConnection, ByVal pUnqNo As String)

        Dim cmd As OleDbCommand = Nothing
        Dim sql As System.Text.StringBuilder = Nothing
        Dim rtn As Integer = 0

        Try

            sql = New System.Text.StringBuilder

            ' Update changes only name, school level, level, class and sheet number. Sex, room,
            ' school and person codes keep their stored values, and unq_code selects the row.
            sql.Append("UPDATE t_student SET ")
            sql.Append("name = @p_name, ")
            sql.Append("sch_code = @p_sch_code, ")
            sql.Append("level_code = @p_level_code, ")
            sql.Append("class = @p_class, ")
            sql.Append("sheet_no = @p_sheet_no ")
            sql.Append("WHERE unq_code = @p_unq_code ")

            cmd = pConn.CreateCommand
            cmd.CommandText = sql.ToString
            ' The helper adds unq_code last because its placeholder is in the WHERE clause after
            ' the five SET placeholders. This keeps the positional binding right.
            cmd = setParameterForUpdate(cmd)
            For Each d As OleDbParameter In cmd.Parameters
            Next

            ' rtn gets the number of rows changed. It is 0 when no row has this object's UnqCode,
            ' and no error is raised in that case.
            rtn = cmd.ExecuteNonQuery()

        Catch ex As et7Exception

            '再スロー
            Throw ex

        Catch ex As Exception

            'et7Exceptionに挟んで再スロー
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   27, False, _
                                   "生徒データの更新中にエラーが発生しました。" & vbNewLine & ex.Message, _
                                   MessageBoxIcon.Error, _
                                   MessageBoxButtons.OK, _
                                   Nothing)
        Finally
            modDB.DestroyDB(Nothing, cmd, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' パラメータをCommandオブジェクトにセットします
    ''' </summary>
    ''' <param name="pCmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setParameterForUpdate(ByVal pCmd As OleDbCommand) As OleDbCommand

        ' The catch blocks only rethrow. Add wraps any non-et7Exception raised here.
        Try

            ' The parameters are added in SET-clause order: name, sch_code, level_code, class,
            ' sheet_no. Any change to the UPDATE text in Update must be mirrored here.
            pCmd.Parameters.Add(New OleDbParameter("@p_name", Name))
            pCmd.Parameters.Add(New OleDbParameter("@p_sch_code", CInt(SchoolLevel.SchCode)))
            pCmd.Parameters.Add(New OleDbParameter("@p_level_code", SchoolLevel.Level))
            pCmd.Parameters.Add(New OleDbParameter("@p_class", ClassName))
            pCmd.Parameters.Add(New OleDbParameter("@p_sheet_no", SheetNo))
            ' UnqCode comes from this object, so Update can only rewrite the row whose unq_code
            ' matches the loaded or assigned UnqCode.
            pCmd.Parameters.Add(New OleDbParameter("@p_unq_code", UnqCode))


            Return pCmd

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 生徒情報を削除します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pUnqCode"></param>
    ''' <remarks></remarks>
    Public Shared Sub Delete(ByVal pConn As OleDbConnection, ByVal pUnqCode As String)

        Dim cmd As OleDbCommand = Nothing
        Dim trn As OleDbTransaction = Nothing

        Try

            ' All eleven deletes share one transaction, so a failure on any table leaves the
            ' student and every related row in place.
            trn = pConn.BeginTransaction()

            cmd = pConn.CreateCommand()
            cmd.Transaction = trn

            cmd.CommandText = "DELETE FROM t_student WHERE unq_code = @p_unq_no "
            ' Only one parameter is added, and it stays on the command for every later statement.
            ' This works because each DELETE below references exactly one placeholder.
            cmd = modDB.setDbParameter(cmd, "p_unq_no", pUnqCode)
            cmd.ExecuteNonQuery()

            ' The key column name differs from table to table (unq_code, unq_no, st_no), but each
            ' statement compares it with the same pUnqCode value.
            cmd.CommandText = "DELETE FROM t_passed_line WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            ' t_active is matched by st_no against the unique code. getIsActive queries the same
            ' column with UnqCode, so deleting here makes that check return False afterwards.
            cmd.CommandText = "DELETE FROM t_active WHERE st_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_attend_rec WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_batch_student WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_cur WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_group_member WHERE unq_code = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_result WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_plan WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()
            cmd.CommandText = "DELETE FROM t_plan_course WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM t_textbook WHERE unq_no = @p_unq_no "
            cmd.ExecuteNonQuery()

            ' Commit is reached only after every DELETE succeeds. A statement that matches no rows
            ' is not an error, so a student with no related data still deletes cleanly.
            trn.Commit()

        Catch ex As et7Exception
            ' trn is Nothing only if BeginTransaction itself threw, for example on a closed
            ' connection. In that case there is nothing to roll back.
            If trn IsNot Nothing Then trn.Rollback()

            Throw ex

        Catch ex As Exception
            If trn IsNot Nothing Then trn.Rollback()
            Throw ex
        Finally
            modDB.DestroyDB(Nothing, cmd, trn)
        End Try

    End Sub

    Public Sub Print(ByVal pConn As OleDbConnection)
    End Sub

    ''' <summary>
    ''' 直近の通塾情報を更新します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pSubjectInfo"></param>
    ''' <param name="isPlan"></param>
    ''' <param name="isUpdate"></param>
    ''' <remarks></remarks>
    Public Sub setLastStudyInfo(ByVal pConn As OleDbConnection, _
                                ByVal pSubjectInfo As focus.subjects.subjectCtrl, _
                                ByVal isPlan As Boolean, _
                                ByVal isUpdate As Boolean)

        Dim cmd As OleDbCommand = Nothing
        Dim trn As OleDbTransaction = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            ' is_new clearing, deactivation, deletion and the optional insert run in one
            ' transaction, so the t_cur rows for this student are never left half rewritten.
            trn = pConn.BeginTransaction
            cmd = pConn.CreateCommand
            cmd.Transaction = trn

            '***************************************************************
            ' 追加されたデータかフラグを降ろす
            '***************************************************************
            cmd.CommandText = "UPDATE t_cur SET is_new = False WHERE unq_no = @p_unq_no"
            ' The first statement clears is_new on every t_cur row of this student. The row
            ' inserted later is then the only one with is_new True.
            cmd = modDB.setDbParameter(cmd, "p_unq_no", UnqCode)
            cmd.ExecuteNonQuery()

            '***************************************************************
            ' すべてのactiveフラグを降ろす
            '***************************************************************

            sql = New System.Text.StringBuilder
            sql.Append("UPDATE t_cur SET is_active = False WHERE unq_no = @p_unq_no ")

            ' Plan rows and non-plan rows are deactivated separately. For example, with isPlan
            ' False only rows with plan_code 0 lose is_active, and rows with plan_code 3 keep
            ' their flag.
            If isPlan Then
                sql.Append("AND plan_code > 0")
            Else
                sql.Append("AND plan_code = 0")
            End If

            cmd.CommandText = sql.ToString
            cmd = modDB.setDbParameter(cmd, "p_unq_no", UnqCode)
            cmd.ExecuteNonQuery()
            ' Clearing here gives the DELETE and INSERT below a parameter list that starts empty.
            ' Their placeholders are then bound in exactly the order they are added.
            cmd.Parameters.Clear()

            '***************************************************************
            ' 既存データを削除
            '***************************************************************
            If pSubjectInfo IsNot Nothing Then
                ' When pSubjectInfo is Nothing, this block is skipped and no existing rows are
                ' deleted.
                sql = New System.Text.StringBuilder

                sql.Append("DELETE FROM t_cur WHERE ")
                sql.Append("unq_no = @p_unq_no ")
                sql.Append("AND plan_code = @p_plan_code ")

                cmd = modDB.setDbParameter(cmd, "p_unq_no", UnqCode)
                cmd = modDB.setDbParameter(cmd, "p_plan_code", pSubjectInfo.PlanCode)

                ' For a plan (isPlan True), every row of that plan_code is removed whatever its
                ' subject. Otherwise only the row for this plan code and subject is removed. For
                ' example, plan 0 and subject 2 leaves plan 0's other subjects intact.
                If Not isPlan Then
                    sql.Append("AND subject_code = @p_subject_code ")
                    ' subject_code is added after plan_code, which matches its placeholder
                    ' position at the end of the WHERE clause.
                    cmd = modDB.setDbParameter(cmd, "p_subject_code", pSubjectInfo.Subject.SubjectCode)
                End If

                cmd.CommandText = sql.ToString
                cmd.ExecuteNonQuery()

                ' Parameters are cleared again so the INSERT binds its ten values from position
                ' one.
                cmd.Parameters.Clear()
                sql = Nothing
            End If

            '***************************************************************
            ' 新規データを追加
            '***************************************************************
            If isUpdate Then

                ' The inserted row reads from pSubjectInfo, so isUpdate True needs a non-null
                ' pSubjectInfo with Subject, Section and Question set.
                sql = New System.Text.StringBuilder

                sql.Append("INSERT INTO t_cur ")
                sql.Append("( unq_no,plan_code,is_active,subject_code,division_code,section_code,question_code,step,progress_code,is_new ) ")
                sql.Append(" VALUES ")
                sql.Append("( @p_unq_no,@p_plan_code,@p_is_active,@p_subject_code,@p_division_code,@p_section_code,@p_question_code,@p_step,@p_progress_code,@p_is_new ) ")

                cmd.CommandText = sql.ToString
                ' These ten parameters follow the column list above one for one. Because of the
                ' clear and deactivation steps earlier, the new row is active and new while its
                ' same-kind siblings are now inactive.
                cmd = modDB.setDbParameter(cmd, "p_unq_no", UnqCode)
                cmd = modDB.setDbParameter(cmd, "p_plan_code", pSubjectInfo.PlanCode)
                cmd = modDB.setDbParameter(cmd, "p_is_active", True)
                cmd = modDB.setDbParameter(cmd, "p_subject_code", pSubjectInfo.Subject.SubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_division_code", pSubjectInfo.Section.DivisionCode)
                cmd = modDB.setDbParameter(cmd, "p_section_code", pSubjectInfo.Section.SectionCode)
                cmd = modDB.setDbParameter(cmd, "p_question_code", pSubjectInfo.Question.QuestionCode)
                cmd = modDB.setDbParameter(cmd, "p_step", pSubjectInfo.Question.Level)
                cmd = modDB.setDbParameter(cmd, "p_progress_code", pSubjectInfo.ProgressCode)
                cmd = modDB.setDbParameter(cmd, "p_is_new", True)
                cmd.ExecuteNonQuery()

            End If

            ' With isUpdate False, the transaction commits only the flag changes and the optional
            ' delete, and no new current row is added.
            trn.Commit()

        Catch ex As et7Exception

            ' Rolling back undoes the flag updates and the delete as well, so a failed insert does
            ' not leave a student with no active t_cur row.
            If trn IsNot Nothing Then trn.Rollback()
            Throw ex

        Catch ex As Exception

            If trn IsNot Nothing Then trn.Rollback()
            Throw ex

        Finally
            modDB.DestroyDB(Nothing, cmd, trn)
        End Try

    End Sub

    ''' <summary>
    ''' 指定されたユニークナンバーに紐づく生徒情報を取得します
    ''' </summary>
    ''' <param name="pUnqNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getData(ByVal pConn As OleDbConnection, _
                                   ByVal pUnqNo As Long) As studentItem

        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try

            cmd = pConn.CreateCommand
            ' This overload matches on the numeric unq_no column. The String overload below
            ' matches on unq_code.
            cmd.CommandText = "SELECT * FROM t_student WHERE unq_no = @p_unq_no "
            cmd = modDB.setDbParameter(cmd, "p_unq_no", pUnqNo)

            oDr = cmd.ExecuteReader
            ' Only the first matching row is read. When nothing matches, the method returns
            ' Nothing instead of raising an error.
            If oDr.Read Then
                Return getStudentItem(oDr)
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is handed to DestroyDB after getStudentItem has finished copying its
            ' columns.
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 指定されたユニークコードに紐づく生徒情報を取得します
    ''' </summary>
    ''' <param name="pUnqCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getData(ByVal pConn As OleDbConnection, _
                                   ByVal pUnqCode As String) As studentItem

        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try

            cmd = pConn.CreateCommand
            ' Like the Long overload, this returns Nothing when no row has this unique code.
            cmd.CommandText = "SELECT * FROM t_student WHERE unq_code = @p_unq_code "
            cmd = modDB.setDbParameter(cmd, "p_unq_code", pUnqCode)

            oDr = cmd.ExecuteReader
            If oDr.Read Then
                Return getStudentItem(oDr)
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 生徒データを取得します
    ''' </summary>
    ''' <param name="oDr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getStudentItem(ByVal oDr As OleDbDataReader) As studentItem

        Dim smb As studentItem = Nothing
        Dim sli As schoolLevelItem = Nothing

        Try
            ' getStudentItem only reads the current row. The caller must call Read first and still
            ' owns the reader.
            smb = New studentItem
            smb.UnqCode = modDB.getDataFromDataReader(oDr, "unq_code", False, String.Empty)
            smb.Name = modDB.getDataFromDataReader(oDr, "name", True, String.Empty)

            ' A school level is built only when both sch_code and level_code are non-null.
            ' Otherwise SchoolLevel is Nothing, and callers such as getStudentKey or Update that
            ' use SchoolLevel would then fail.
            If Not IsDBNull(oDr("sch_code")) AndAlso Not IsDBNull(oDr("level_code")) Then
                sli = New schoolLevelItem
                ' The stored integer is read back into SchCode, which reverses the CInt conversion
                ' used when writing.
                sli.SchCode = modDB.getDataFromDataReader(oDr, "sch_code", False, schoolLevelItem.SCHOOL_CODE.UnDefined)
                sli.Level = modDB.getDataFromDataReader(oDr, "level_code", False, 0)
                smb.SchoolLevel = sli
            Else
                smb.SchoolLevel = Nothing
            End If
            smb.ClassName = modDB.getDataFromDataReader(oDr, "class", True, String.Empty)
            smb.SheetNo = modDB.getDataFromDataReader(oDr, "sheet_no", True, 0)
            smb.sex = modDB.getDataFromDataReader(oDr, "sex", True, 0)

            smb.RoomCode = modDB.getDataFromDataReader(oDr, "room_code", True, 0)
            ' room_name is not written by Add, so this line reads it from whatever column the
            ' query supplies under that name.
            smb.RoomName = modDB.getDataFromDataReader(oDr, "room_name", True, String.Empty)
            smb.SchoolCode = modDB.getDataFromDataReader(oDr, "school_code", True, String.Empty)
            smb.SchoolName = modDB.getDataFromDataReader(oDr, "school_name", True, String.Empty)
            smb.PersonCode = modDB.getDataFromDataReader(oDr, "person_code", True, String.Empty)
            ' getTestedStudents (fbTestItem) selects no is_active: its students stay active.
            For i As Integer = 0 To oDr.FieldCount - 1
                If oDr.GetName(i) = "is_active" Then
                    ' If no column is named is_active, IsActive is not assigned here.
                    smb.IsActive = modDB.getDataFromDataReader(oDr, "is_active", True, True)
                End If
            Next

            Return smb

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 曜日名称を取得します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getDivName(pConn As OleDbConnection, p As Integer) As String

        Dim setName As String = String.Empty

        Try

            ' setName is never used, and the name is looked up through studentDivItem using the
            ' integer p.
            Return studentDivItem.getStudentDivName(pConn, p)

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 指定されたunqNoに紐づく生徒データを取得します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pStNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getDataByStNo(ByVal pConn As OleDbConnection, _
                                         ByVal pStNo As Long) As studentItem

        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try

            cmd = pConn.CreateCommand
            ' The lookup takes two steps: find the unq_no for this st_no, then load the full row
            ' through getData. When no st_no matches, it returns Nothing without a second query.
            cmd.CommandText = "SELECT unq_no FROM t_student WHERE st_no = @p_st_no "
            cmd = modDB.setDbParameter(cmd, "p_st_no", pStNo)

            oDr = cmd.ExecuteReader
            If oDr.Read Then
                ' getData runs its own command on the same connection while this reader is still
                ' open. Both are released afterwards in their own Finally blocks.
                Return getData(pConn, modDB.getDataFromDataReader(oDr, "unq_no", False, 0L))
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   269, False, _
                                   "生徒情報の取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, _
                                   MessageBoxButtons.OK, _
                                   ex)
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 該当する生徒が受け持ちになっているかを返します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getIsActive(ByVal pConn As OleDbConnection) As Boolean

        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try

            cmd = pConn.CreateCommand
            ' COUNT(*) always returns one row, so the Else branch is a fallback. The result is
            ' True when one or more t_active rows reference this student's UnqCode.
            cmd.CommandText = "SELECT COUNT(*) as cnt FROM t_active WHERE st_no = @p_st_no "
            cmd = modDB.setDbParameter(cmd, "p_st_no", UnqCode)

            oDr = cmd.ExecuteReader
            If oDr.Read Then
                ' Example: a count of 2 gives True, and a count of 0 gives False.
                Return (modDB.getDataFromDataReader(oDr, "cnt", True, 0) > 0)
            Else
                Return False
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   271, False, _
                                   "生徒情報の取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, _
                                   MessageBoxButtons.OK, _
                                   ex)
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 所属クラスの一覧を取得します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getClasses(ByVal pConn As OleDbConnection, _
                                       ByVal pSchoolLevel As schoolLevelItem) As ArrayList
        Dim retValues As ArrayList = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            cmd = pConn.CreateCommand
            sql = New System.Text.StringBuilder

            ' DISTINCT with ORDER BY class returns each class name once, sorted, for the given
            ' school and level. If no student matches, the result is an empty ArrayList, not
            ' Nothing.
            sql.Append("SELECT DISTINCT class FROM t_student WHERE ")
            sql.Append("sch_code = @p_sch_code AND ")
            sql.Append("level_code = @p_level_code ")
            sql.Append("ORDER BY class ")
            cmd.CommandText = sql.ToString
            ' The school-level enum is passed as its integer value to match how Add stores
            ' sch_code.
            cmd = modDB.setDbParameter(cmd, "p_sch_code", CInt(pSchoolLevel.SchCode))
            cmd = modDB.setDbParameter(cmd, "p_level_code", pSchoolLevel.Level)

            oDr = cmd.ExecuteReader
            retValues = New ArrayList

            While oDr.Read
                retValues.Add(modDB.getDataFromDataReader(oDr, "class", True, String.Empty))
            End While

            Return retValues

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    Public Shared Function getClassesByFBtest(ByVal pConn As OleDbConnection, _
                                              ByVal pTestCode As Integer, _
                                              ByVal pTestDiv As focus.feedbacks.fbTestItem.TEST_DIV) As ArrayList

        Dim ClassGroup As schoolLevelClass = Nothing
        Dim retValues As ArrayList = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            cmd = pConn.CreateCommand
            sql = New System.Text.StringBuilder
            ' The join keeps only students who have an fb_result row for this test code and
            ' division. Each distinct school, level and class combination becomes one
            ' schoolLevelClass entry, sorted in that order.
            sql.Append("SELECT DISTINCT sch_code,level_code,class FROM t_student,fb_result WHERE ")
            sql.Append("fb_result.unq_code = t_student.unq_code AND ")
            sql.Append("fb_result.test_code = @p_test_code AND ")
            sql.Append("fb_result.test_div = @p_test_div ")
            sql.Append("ORDER BY sch_code,level_code,class ")
            cmd.CommandText = sql.ToString
            cmd = modDB.setDbParameter(cmd, "p_test_code", pTestCode)
            cmd = modDB.setDbParameter(cmd, "p_test_div", CInt(pTestDiv))

            oDr = cmd.ExecuteReader
            retValues = New ArrayList
            ' If two students of the same class took the test, DISTINCT yields a single entry for
            ' that class.
            While oDr.Read
                ClassGroup = New schoolLevelClass
                ClassGroup.SchCode = modDB.getDataFromDataReader(oDr, "sch_code", False, 0)
                ClassGroup.Level = modDB.getDataFromDataReader(oDr, "level_code", False, 0)
                ClassGroup.ClassName = modDB.getDataFromDataReader(oDr, "class", True, String.Empty)
                retValues.Add(ClassGroup)
            End While

            Return retValues

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' クラス名に該当する生徒を取得します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pSchLvl"></param>
    ''' <param name="pClassName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getDataByClass(ByVal pConn As OleDbConnection, _
                                          ByVal pSchLvl As schoolLevelItem, _
                                          ByVal pClassName As String) As ArrayList

        Dim retValues As ArrayList = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            cmd = pConn.CreateCommand
            sql = New System.Text.StringBuilder

            ' The students of one class are returned in sheet_no order, each built through
            ' getStudentItem. An unknown class gives an empty list.
            sql.Append("SELECT * FROM t_student WHERE ")
            sql.Append("sch_code = @p_sch_code AND ")
            sql.Append("level_code = @p_level_code AND ")
            sql.Append("class = @p_class ")
            sql.Append("ORDER BY sheet_no ")

            cmd.CommandText = sql.ToString
            cmd = modDB.setDbParameter(cmd, "p_sch_code", CInt(pSchLvl.SchCode))
            cmd = modDB.setDbParameter(cmd, "p_level_code", pSchLvl.Level)
            cmd = modDB.setDbParameter(cmd, "p_class", pClassName)

            oDr = cmd.ExecuteReader
            retValues = New ArrayList

            While oDr.Read
                retValues.Add(getStudentItem(oDr))
            End While

            Return retValues

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 指定されたユニークコードが登録されているか返します
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pUnqCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isExistsUnqCode(ByVal pConn As OleDbConnection, _
                                           ByVal pUnqCode As String) As Boolean
        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing

        Try

            cmd = pConn.CreateCommand
            ' Returns True when one or more rows already use pUnqCode, for example to check a new
            ' code before Add.
            cmd.CommandText = "SELECT COUNT(*) AS cnt FROM t_student WHERE unq_code = @p_unq_code "
            cmd = modDB.setDbParameter(cmd, "p_unq_code", pUnqCode)

            oDr = cmd.ExecuteReader
            If oDr.Read Then
                Return (modDB.getDataFromDataReader(oDr, "cnt", True, 0) > 0)
            Else
                Return False
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' プロフィールにマッチング
    '''  する生徒データを返します
    ''' </summary>
    ''' <param name="pConn">コネクション</param>
    ''' <param name="pInfo">プロフィール情報</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function getDataByProfile(ByVal pConn As OleDbConnection, ByVal pInfo As studentItem) As studentItem

        Dim cmd As OleDbCommand = Nothing
        Dim oDr As OleDbDataReader = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            cmd = pConn.CreateCommand
            sql = New System.Text.StringBuilder
            ' The match uses eight profile columns but not name or unq_code, so a student with a
            ' different name but the same profile values is still found.
            sql.Append("SELECT * FROM t_student WHERE ")
            sql.Append("sch_code = @p_sch_code AND ")
            sql.Append("level_code = @p_level_code AND ")
            sql.Append("class = @p_class AND ")
            sql.Append("sheet_no = @p_sheet_no AND ")
            sql.Append("sex = @p_sex AND ")
            sql.Append("person_code = @p_person_code AND ")
            sql.Append("room_code = @p_room_code AND ")
            sql.Append("school_code = @p_school_code ")

            cmd.CommandText = sql.ToString
            cmd = modDB.setDbParameter(cmd, "p_sch_code", CInt(pInfo.SchoolLevel.SchCode))
            cmd = modDB.setDbParameter(cmd, "p_level_code", pInfo.SchoolLevel.Level)
            cmd = modDB.setDbParameter(cmd, "p_class", pInfo.ClassName)
            cmd = modDB.setDbParameter(cmd, "p_sheet_no", pInfo.SheetNo)
            cmd = modDB.setDbParameter(cmd, "p_sex", pInfo.sex)
            cmd = modDB.setDbParameter(cmd, "p_person_code", pInfo.PersonCode)
            cmd = modDB.setDbParameter(cmd, "p_room_code", pInfo.RoomCode)
            cmd = modDB.setDbParameter(cmd, "p_school_code", pInfo.SchoolCode)

            oDr = cmd.ExecuteReader
            ' Only the first matching row is returned. With several matches and no ORDER BY, which
            ' row comes first is not fixed.
            If oDr.Read Then
                Return getStudentItem(oDr)
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            modDB.DestroyDB(oDr, cmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 生徒を一意に識別するためのキーを返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getStudentKey() As String
        Dim sb As System.Text.StringBuilder = Nothing
        Try
            sb = New System.Text.StringBuilder

            ' The key joins school-level key, class, person code and unique code with hyphens. For
            ' example, K, class 1, person P01 and code U9 give K-1-P01-U9. SchoolLevel must not be
            ' Nothing.
            sb.Append(SchoolLevel.Key)
            sb.Append("-")
            sb.Append(ClassName)
            sb.Append("-")
            sb.Append(PersonCode)
            sb.Append("-")
            sb.Append(UnqCode)

            Return sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
