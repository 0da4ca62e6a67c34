' Shared data-access helpers for student records, built on a caller-supplied OleDb connection,
' plus a Shift_JIS CSV import that validates each row and saves it. Most query methods follow one
' pattern: create a command on pConn, set its SQL and parameters, read the rows, and hand the
' reader and command to DestroyDB in Finally. Finally also runs after a Return made inside Try.
' importData checks each line field by field, collects one message per problem, and passes rows
' with no problems to studentItem, which updates or inserts by unq_code. studentDivItem reads the
' student-type master table ordered by type_no and loads it into a ComboBox, keeping the list in
' Tag so a selected index leads back to its code.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports focus.utils

Namespace students
''' <summary>
''' 生徒コントロールクラス
''' </summary>
''' <remarks></remarks>
Public Class studentCtrl

#Region "クラス変数宣言"
    ''' <summary>
    ''' The number of comma-separated columns a data row must have. importData reads them as indexes
    ''' 0 to 6: code, name, school code, grade, class, seat number and sex.
    ''' </summary>
    Private Const IMPORT_FIELD_COUNT As Integer = 7     'Import対象の項目数
    Private Const IMPORT_FIELD_COUNT_FEEDBACK As Integer = 7

    ''' <summary>
    ''' 生徒情報アイテムリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private vItem As ArrayList = Nothing
    ''' <summary>
    ''' An instance property over vItem. The shared methods below return their lists directly and
    ''' neither read nor set it.
    ''' </summary>
    Public Property Item() As ArrayList
        Get
            Return vItem
        End Get
        Set(ByVal value As ArrayList)
            vItem = value
        End Set
    End Property
#End Region

#Region "生徒v_noで使用できる一番小さいユニークコードを取得する"
    ''' <summary>
    ''' 生徒v_noで使用できる一番小さいユニークコードを取得する
    ''' </summary>
    ''' <returns>ユニークナンバー</returns>
    ''' <remarks></remarks>
    Public Shared Function getMinimumUniqueStNo(ByVal pConn As OleDbConnection) As Long
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vFor As Long = 0
        Dim vList As ArrayList = Nothing

        Try

            vCmd = pConn.CreateCommand()
            ' DISTINCT keeps each st_no once, so the list below holds one entry per number already
            ' in use.
            vCmd.CommandText = "SELECT DISTINCT st_no FROM t_student "

            vReader = vCmd.ExecuteReader()

            '学生v_noをリストに入れる
            vList = New ArrayList
            While vReader.Read = True
                ' ArrayList.Contains compares with Equals, and boxed numbers of different types
                ' never compare equal. The stored values therefore have to be the same boxed type
                ' as the Long loop counter for the search below to find them.
                vList.Add(getDataFromDataReader(vReader, "st_no", False, 0L))
            End While

            ' Returns the first positive number not in the list. For example, with 1, 2 and 4 in
            ' use it returns 3, and with an empty table it returns 1. Each Contains scans the
            ' whole list, so the cost grows with the square of the number of students.
            For vFor = 1 To 9999999999
                If vList.Contains(vFor) = False Then
                    Return vFor
                End If
            Next

            ' Reached only when every number from 1 to 9999999999 is already taken.
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 146, False, "No.がフルになりました。これ以上生徒を登録できません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try
    End Function
#End Region

#Region "No.(IDX)の最大値を取得する"
    ''' <summary>
    ''' No.(IDX)の最大値を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getMaxIdx(ByVal pConn As OleDbConnection) As Long
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing

        Try

            vCmd = pConn.CreateCommand()
            ' CLng makes MAX compare numbers rather than text, so "10" ranks above "9". An
            ' unq_code that does not convert to a number is left out.
            vCmd.CommandText = "SELECT MAX(CLng(unq_code)) AS maxidx FROM t_student " & _
                 "WHERE IsNumeric(unq_code) <> 0 "
            vReader = vCmd.ExecuteReader()

            ' When no unq_code is numeric, MAX still returns one row, holding a null;
            ' getDataFromDataReader gets 0L as its default for that case. If Read returns False,
            ' the function ends without a Return and yields the Long default of 0.
            If vReader.Read = True Then
                Return getDataFromDataReader(vReader, "maxidx", True, 0L)
            End If

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 10, False, "No.(IDX)の取得に失敗しました。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try
    End Function
#End Region

#Region "生徒データが存在するかを検索する"
    ''' <summary>
    ''' 生徒データが存在するかを検索する
    ''' </summary>
    ''' <param name="pStNo">生徒v_no</param>
    ''' <returns>True:存在 False:存在しない</returns>
    ''' <remarks></remarks>
    Public Shared Function isExistsData(ByVal pStNo As String, ByVal pConn As OleDbConnection) As Boolean
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vCnt As Integer = 0

        Try
            vCmd = pConn.CreateCommand()
            ' The parameter pStNo is matched against unq_code, not st_no.
            vCmd.CommandText = "SELECT COUNT(unq_code) AS cnt FROM t_student " & _
                 "WHERE unq_code = @p_unq_code "

            vCmd = setDbParameter(vCmd, "p_unq_code", pStNo)
            vReader = vCmd.ExecuteReader()

            If vReader.Read = True Then
                ' Any count above zero means the code is present, so duplicate rows also give
                ' True.
                Return getDataFromDataReader(vReader, "cnt", False, 0) > 0
            Else
                Return False
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 29, False, "生徒データの検索時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try
    End Function
#End Region

#Region "生徒データを取得する"
    ''' <summary>
    ''' 生徒データを取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSelect">SELECT部</param>
    ''' <param name="pFrom">From部</param>
    ''' <param name="pWhere">WHERE部</param>
    ''' <returns>生徒アイテムの配列</returns>
    ''' <remarks></remarks>
    Public Shared Function getData( _
                            ByVal pConn As OleDbConnection, _
                            ByVal pSelect As String, _
                            ByVal pFrom As String, _
                            Optional ByVal pWhere As ArrayList = Nothing, _
                            Optional ByVal pOrder As String = Nothing) As ArrayList


        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vCnt As Integer = 0
        Dim vList As ArrayList = Nothing
        Dim vSQL As StringBuilder = Nothing

        Try

            vCmd = pConn.CreateCommand()
            vSQL = New StringBuilder

            ' The SELECT list, FROM part and ORDER BY text are inserted into the SQL exactly as
            ' the caller passes them. Only dbSelectItem conditions are bound as parameters.
            vSQL.Append("SELECT ")
            vSQL.Append(pSelect)
            vSQL.Append(" FROM ")
            vSQL.Append(pFrom)

            If pWhere IsNot Nothing Then
                ' The first condition adds WHERE and every later one adds AND. For example, a
                ' dbSelectItem for sch_code followed by the string "is_active = True" gives "...
                ' WHERE sch_code = @name AND is_active = True".
                For Each obj In pWhere
                    If vCnt = 0 Then
                        vSQL.Append(" WHERE ")
                    Else
                        vSQL.Append(" AND ")
                    End If

                    If TypeOf obj Is dbSelectItem Then
                        vSQL.Append(DirectCast(obj, dbSelectItem).FieldName)
                        vSQL.Append(" = @")
                        vSQL.Append(DirectCast(obj, dbSelectItem).Parameter.ParameterName)
                        ' OleDb binds parameters by position, not by name, so the order of the
                        ' dbSelectItem entries in pWhere must match the order of their
                        ' placeholders in the SQL. This loop adds them in that order.
                        vCmd.Parameters.Add(DirectCast(obj, dbSelectItem).Parameter)
                    ElseIf TypeOf obj Is String Then
                        ' A string condition is appended as written, so it must be complete SQL
                        ' with no placeholders.
                        vSQL.Append(CType(obj, String))
                    End If

                    vCnt += 1
                Next obj
            End If

            ' VB string comparison treats Nothing as equal to String.Empty, so the default pOrder
            ' of Nothing adds no ORDER BY.
            If pOrder <> String.Empty Then
                vSQL.Append(" ORDER BY ")
                vSQL.Append(pOrder)
            End If

            vCmd.CommandText = vSQL.ToString
            vList = New ArrayList

            vReader = vCmd.ExecuteReader()

            While vReader.Read = True
                ' Each row is mapped from the open reader by studentItem.getStudentItem, so
                ' pSelect must return the columns that method reads.
                vList.Add(studentItem.getStudentItem(vReader))
            End While

            Return vList

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 30, False, "生徒データの取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function
#End Region

#Region "生徒を学習中にする"
    ''' <summary>
    ''' 生徒を学習中にする
    ''' </summary>
    Public Shared Sub setActive(ByVal isActive As Boolean, ByVal stopDate As Date, ByVal pUnqNo As Long, ByVal pConn As OleDbConnection)
        Dim vCmd As OleDbCommand = Nothing
        Dim vSQL As StringBuilder = Nothing

        Try
            vCmd = pConn.CreateCommand()
            vSQL = New StringBuilder

            vSQL.Append("UPDATE t_student SET ")
            vSQL.Append("is_active = @p_is_active")
            ' Parameters are bound by position, so they are added in the order their placeholders
            ' appear: is_active, then stop_date when it is present, then unq_no.
            vCmd.Parameters.Add(New OleDbParameter("@p_is_active", isActive))

            '学習中でなくする生徒の場合、退会日をデータベースに登録する
            If isActive = False Then
                ' stop_date is written only when a student is made inactive. Making a student
                ' active again leaves the stored stop_date unchanged.
                vSQL.Append(", stop_date = @p_stop_date ")
                Dim objParam As New OleDbParameter("@p_stop_date", stopDate)
                ' Setting the type to Date sends only the date part of stopDate to the database.
                objParam.DbType = DbType.Date
                vCmd.Parameters.Add(objParam)

            End If

            ' The leading space matters because the is_active clause above ends without one when
            ' stop_date is not added.
            vSQL.Append(" WHERE unq_no = @p_unq_no ")
            vCmd.Parameters.Add(New OleDbParameter("@p_unq_no", pUnqNo))
            vCmd.CommandText = vSQL.ToString

            vCmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, vCmd, Nothing)
        End Try

    End Sub
#End Region

#Region "全生徒データを取得する"
    ''' <summary>
    ''' 全生徒データを取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pIsActive">学習中生徒を取得する場合Trueにする。デフォルトはtrue</param>
    ''' <returns>生徒アイテムの配列</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, Optional ByVal pIsActive As Boolean = True, _
                                      Optional ByVal pWhere As String = "", _
                                      Optional ByVal pOrder As String = "") As ArrayList
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vList As ArrayList = Nothing

        Try
            vList = New ArrayList

            vCmd = pConn.CreateCommand()
            vCmd.CommandText = "SELECT * FROM t_student "

            ' pIsActive limits the result to pupils in study, with or without pWhere.
            If pWhere <> String.Empty Then
                ' pIsActive limits the rows either way. For example, pIsActive True with pWhere
                ' "sch_code = 1" gives "SELECT * FROM t_student  WHERE is_active = True AND
                ' sch_code = 1", and the default ORDER BY is then appended.
                If pIsActive = True Then
                    vCmd.CommandText = vCmd.CommandText & " WHERE is_active = True AND "
                Else
                    vCmd.CommandText = vCmd.CommandText & " WHERE "
                End If

                ' pWhere is appended verbatim after WHERE or AND, so it must be a complete
                ' condition.
                vCmd.CommandText = vCmd.CommandText & pWhere

            ElseIf pIsActive = True Then
                vCmd.CommandText = vCmd.CommandText & " WHERE is_active = True "
            End If

            If pOrder = String.Empty Then
                ' The default order is school, grade, class, then seat number.
                vCmd.CommandText = vCmd.CommandText & " ORDER BY sch_code,level_code,class,sheet_no "

            Else
                vCmd.CommandText = vCmd.CommandText & " ORDER BY " & pOrder

            End If

            vReader = vCmd.ExecuteReader()

            While vReader.Read = True
                ' Only unq_code is taken from this row. Each student is loaded again through
                ' studentItem.getData on the same connection while this reader is still open. An
                ' empty string is the default when unq_code is null.
                vList.Add(studentItem.getData(pConn, _
                            getDataFromDataReader(vReader, "unq_code", False, String.Empty) _
                          ))
            End While

            Return vList

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function
#End Region

#Region "生徒の人数を取得する"
    ''' <summary>
    ''' 生徒の人数を取得する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getStudentCount(ByVal pConn As OleDbConnection) As Integer
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing

        Try
            vCmd = pConn.CreateCommand()
            ' COUNT(unq_code) leaves out rows with a null unq_code and has no is_active filter, so
            ' inactive students are counted too.
            vCmd.CommandText = "SELECT COUNT(unq_code) AS cnt FROM t_student "
            vReader = vCmd.ExecuteReader()

            If vReader.Read = True Then
                Return getDataFromDataReader(vReader, "cnt", False, 0)
            Else
                Return 0
            End If

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try
    End Function
#End Region

#Region "学習中の生徒の有無を調べる"
    ''' <summary>
    ''' 学習中の生徒の有無を調べる
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns>True:いる</returns>
    ''' <remarks></remarks>
    Public Shared Function isExistsActive(ByVal pConn As OleDbConnection) As Boolean
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing

        Try
            vCmd = pConn.CreateCommand()
            ' The count comes from t_active, not t_student.
            vCmd.CommandText = "SELECT COUNT(*) AS cnt FROM t_active "
            vReader = vCmd.ExecuteReader()

            If vReader.Read = True Then
                Return getDataFromDataReader(vReader, "cnt", True, 0) > 0
            Else
                ' COUNT returns one row even on an empty table, so this branch treats a missing
                ' row as a failure rather than returning False.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 351, False, "学習中の生徒情報の取得に失敗しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function
#End Region

#Region "指定した学校に所属する生徒がいるかどうかをチェックする"
    ''' <summary>
    ''' 指定した学校に所属する生徒がいるかどうかをチェックする
    ''' </summary>
    ''' <param name="pSchCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isExistsStudentInSchool(ByVal pConn As OleDbConnection, ByVal pSchCode As schoolLevelItem.SCHOOL_CODE, ByVal pIsActive As Boolean) As Boolean
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vSQL As StringBuilder = Nothing

        Try
            vCmd = pConn.CreateCommand()
            vSQL = New StringBuilder

            vSQL.Append("SELECT COUNT(*) AS cnt FROM t_student ")
            vSQL.Append("WHERE sch_code = @p_sch_code ")
            ' When pIsActive is False, inactive students also count as members of the school.
            If pIsActive = True Then
                vSQL.Append(" AND is_active = True ")
            End If

            ' The school-code enum is passed to the parameter as its Integer value.
            vCmd = setDbParameter(vCmd, "p_sch_code", CInt(pSchCode))
            vCmd.CommandText = vSQL.ToString
            vReader = vCmd.ExecuteReader()

            If vReader.Read = True Then
                Return getDataFromDataReader(vReader, "cnt", True, 0) > 0
            Else
                Return False
            End If

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function
#End Region

#Region "生徒IMPORTファイル読み込み"
    ''' <summary>
    ''' 生徒IMPORTファイル読み込み
    ''' </summary>
    ''' <param name="pFileName">IMPORTファイル名(フルパス)</param>
    ''' <returns>エラー発生した場合エラーメッセージを返す。エラーが発生しない場合、String.Emptyで呼び出し元へ戻す</returns>
    ''' <remarks></remarks>
    Public Shared Function importData(ByVal pConn As OleDbConnection, ByVal pFileName As String) As String
        Dim vReader As StreamReader = Nothing
        Dim vLine As String = String.Empty
        Dim vIdx As Integer = 0
        Dim vErrMsg As StringBuilder = Nothing
        Dim vStudentItem As studentItem = Nothing
        Dim vItems() As String
        Dim vIsNotImport As Boolean = False
        Dim vSchCode As Integer = 0
        Dim vSchLevel As Integer = 0
        Dim vSex As Integer = 0

        Try
            ' The file is decoded as Shift_JIS. A file saved in another encoding will give garbled
            ' names without raising an error.
            vReader = New System.IO.StreamReader(pFileName, _
                                System.Text.Encoding.GetEncoding("Shift_JIS"))

            'ヘッダー行を読み込む
            vLine = vReader.ReadLine

            ''#Import処理START#

            vStudentItem = New studentItem
            ' One studentItem is reused for every row. A row is saved only when every check
            ' passes, and in that case all six validated fields have just been set from that row.
            vErrMsg = New StringBuilder

            ' Reading stops at the first empty line or at end of file, since ReadLine returns
            ' Nothing there and Nothing equals String.Empty in VB. Rows after a blank line are
            ' never read.
            While vLine <> String.Empty

                ' A plain comma split with no quote handling. A value that contains a comma gives
                ' more than seven fields, and the row is reported as having the wrong number of
                ' items.
                vItems = Split(vLine, ",", )

                ' The skip flag is reset for each row. Every check still runs after a failure, so
                ' one row can produce several messages.
                vIsNotImport = False

                ' vIdx is 0 for the header line read above, so the header is never validated. vIdx
                ' is also the row number passed with each message, starting at 1 for the first
                ' data row.
                If vIdx > 0 Then
                    If vItems.Count = IMPORT_FIELD_COUNT Then

                        '生徒コードチェック
                        If vItems(0) = String.Empty Then
                            vErrMsg = getImportError(vErrMsg, vIdx, "生徒コードが空欄です。")
                            vIsNotImport = True
                        Else
                            '生徒コード
                            vStudentItem.UnqCode = vItems(0)
                        End If

                        '生徒名チェック
                        If vItems(1) = String.Empty Then
                            vErrMsg = getImportError(vErrMsg, vIdx, "生徒氏名が空欄です。")
                            vIsNotImport = True
                        Else
                            '生徒名
                            vStudentItem.Name = vItems(1)
                        End If

                        '学校コードチェック
                        If IsNumeric(vItems(2)) = True Then

                            ' IsNumeric accepts values such as "2.5", and the Integer conversion
                            ' rounds them (half to even), so they pass as whole codes.
                            vSchCode = CType(vItems(2), Integer)

                            If vSchCode < 0 OrElse 3 < vSchCode Then
                                ' Setting -1 marks the school code as unusable, so the grade range
                                ' check below is skipped. A non-numeric grade is still reported.
                                vSchCode = -1
                                vErrMsg = getImportError(vErrMsg, vIdx, "学校コードが正しくありません。")
                                vIsNotImport = True
                            End If
                        Else
                            vSchCode = -1
                            vErrMsg = getImportError(vErrMsg, vIdx, "学校コードが数値ではありません。")
                            vIsNotImport = True
                        End If

                        '学年コードチェック
                        If IsNumeric(vItems(3)) = True Then
                            vSchLevel = CType(vItems(3), Integer)

                            '学校コード範囲チェック済みのためelseなし
                            If vSchCode >= 0 Then

                                ' Primary school accepts grades 1 to 6 and the other school codes
                                ' accept grades 1 to 3. For example, grade 4 passes for Primary
                                ' but is reported for any other code.
                                If vSchCode = schoolLevelItem.SCHOOL_CODE.Primary Then
                                    '小学校6年まで
                                    If vSchLevel >= 1 AndAlso 6 >= vSchLevel Then
                                        vStudentItem.SchoolLevel = New schoolLevelItem(vSchCode, vSchLevel)
                                    Else
                                        vErrMsg = getImportError(vErrMsg, vIdx, "学校に対し学年の値が正しくありません。")
                                        vIsNotImport = True
                                    End If
                                Else
                                    '中学校、高校は3年まで
                                    If vSchLevel >= 1 AndAlso 3 >= vSchLevel Then
                                        vStudentItem.SchoolLevel = New schoolLevelItem(vSchCode, vSchLevel)
                                    Else
                                        vErrMsg = getImportError(vErrMsg, vIdx, "学校に対し学年の値が正しくありません。")
                                        vIsNotImport = True
                                    End If
                                End If
                            End If
                        Else
                            vErrMsg = getImportError(vErrMsg, vIdx, "学年コードが数値ではありません。")
                            vIsNotImport = True
                        End If

                        'クラスのチェック
                        If vItems(4) = String.Empty Then
                            vErrMsg = getImportError(vErrMsg, vIdx, "クラスが空欄です。")
                            vIsNotImport = True
                        Else
                            vStudentItem.ClassName = vItems(4)
                        End If

                        If IsNumeric(vItems(5)) = True Then
                            ' Only IsNumeric is checked here; the seat number has no range check.
                            vStudentItem.SheetNo = vItems(5)
                        Else
                            vErrMsg = getImportError(vErrMsg, vIdx, "席番が数値ではありません。")
                            vIsNotImport = True
                        End If

                        '性別のチェック
                        If IsNumeric(vItems(6)) = True Then
                            vSex = CType(vItems(6), Integer)

                            ' Only 1 and 2 are accepted; 0 or 3 is reported as an invalid value.
                            If vSex = 1 OrElse vSex = 2 Then
                                vStudentItem.sex = vSex
                            Else
                                vErrMsg = getImportError(vErrMsg, vIdx, "性別の値が正しくありません。")
                                vIsNotImport = True
                            End If
                        Else
                            vErrMsg = getImportError(vErrMsg, vIdx, "性別が数値ではありません。")
                            vIsNotImport = True
                        End If

                    Else
                        vErrMsg = getImportError(vErrMsg, vIdx, "項目数が正しくありません。")
                        vIsNotImport = True
                    End If

                    If vIsNotImport = False Then

                        '既に生徒が存在する場合更新する
                        If studentItem.isExistsUnqCode(pConn, vStudentItem.UnqCode) = True Then
                            ' An existing unq_code is updated in place, otherwise a new student is
                            ' added. Each row is saved as soon as it is read, so an exception
                            ' part-way through leaves the earlier rows already saved.
                            vStudentItem.Update(pConn, vStudentItem.UnqCode)
                        Else
                            '新しい生徒の場合、登録する
                            vStudentItem.Add(pConn)
                        End If
                    End If

                End If  '1行目

                ' The index and the next line move forward for the header and for rejected rows
                ' too, so row numbers in the messages stay in step with the file.
                vIdx += 1
                vLine = vReader.ReadLine
            End While

            ''#Import処理END#

            importData = vErrMsg.ToString

        Catch oE As et7Exception
            Throw oE
        Catch ex As Exception
            Throw ex
        Finally

            If vReader Is Nothing = False Then
                Try
                    ' Errors while closing are ignored so they cannot replace the result or an
                    ' exception already on its way to the caller.
                    vReader.Close()
                    vReader.Dispose()
                    vReader = Nothing

                Catch ex2 As Exception
                    'エラーで処理を中断することは避ける。
                End Try

            End If
        End Try


    End Function
#End Region

#Region "全てのユニークコードを配列で返す"
    ''' <summary>
    ''' 全てのユニークコードを配列で返す
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getAllUnqCode(ByVal pConn As OleDbConnection) As ArrayList
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vAry As ArrayList = Nothing

        Try
            vCmd = pConn.CreateCommand()
            ' No ORDER BY, so codes come back in whatever order the database returns them.
            vCmd.CommandText = "SELECT unq_code FROM t_student "
            vReader = vCmd.ExecuteReader()

            vAry = New ArrayList

            While vReader.Read = True
                '生徒コードに重複がないか確認
                If vAry.Contains(getDataFromDataReader(vReader, "unq_code", False, String.Empty)) = False Then
                    ' Duplicates are removed in memory with Contains, which scans the list each
                    ' time. The first time a code appears decides its position in the result.
                    vAry.Add(getDataFromDataReader(vReader, "unq_code", False, String.Empty))
                End If
            End While

            Return vAry

        Catch oEx As et7Exception
            Throw oEx
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try
    End Function
#End Region

End Class

''' <summary>
''' 生徒種別コントロールクラス
''' </summary>
''' <remarks></remarks>
Public Class studentDivItem

    ''' <summary>
    ''' 生徒種別を全取得する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getAllStudentDiv(ByVal pConn As OleDbConnection) As ArrayList
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing
        Dim vList As ArrayList = Nothing
        Dim vItem As clsCodeName = Nothing

        Try
            vCmd = pConn.CreateCommand()
            ' Rows come back ordered by type_no, and setComboBox relies on that order.
            vCmd.CommandText = "SELECT * FROM m_student_type " & _
                                "ORDER BY type_no "

            vReader = vCmd.ExecuteReader()

            vList = New ArrayList
            While vReader.Read = True
                vItem = New clsCodeName

                ' type_no becomes Code and type_name becomes Name, with 0 and an empty string as
                ' the defaults for null values.
                vItem.Code = getDataFromDataReader(vReader, "type_no", False, 0)
                vItem.Name = getDataFromDataReader(vReader, "type_name", False, String.Empty)

                vList.Add(vItem)
            End While

            Return vList
        Catch et As et7Exception
            Throw et
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 161, False, "生徒種別情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 指定されたコンボボックスに生徒種別を設定する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="c">生徒種別コンボボックス</param>
    ''' <remarks></remarks>
    Public Shared Function setComboBox(ByVal pConn As OleDbConnection, ByVal c As ComboBox) As ComboBox
        Dim vItem As clsCodeName

        Try
            ' The list is stored in Tag before Items is cleared, so a failed read leaves the combo
            ' unchanged. Item i of the combo and element i of Tag describe the same student type,
            ' so the code for a selection is found with SelectedIndex.
            c.Tag = studentDivItem.getAllStudentDiv(pConn)
            c.Items.Clear()

            For Each vItem In CType(c.Tag, ArrayList)
                c.Items.Add(vItem.Name)
            Next

            ' With no student types the combo stays empty and SelectedIndex is not set.
            If c.Items.Count > 0 Then
                c.SelectedIndex = 0
            End If

            ' Returns the same ComboBox instance that was passed in.
            setComboBox = c

        Catch et As et7Exception
            Throw et
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 指定された生徒種別コードに対する生徒種別を返す
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <param name="pDivNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getStudentDivName(ByVal pConn As OleDbConnection, ByVal pDivNo As Integer) As String
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing

        Try
            vCmd = pConn.CreateCommand()
            vCmd.CommandText = "SELECT type_name FROM m_student_type WHERE type_no = @p_type_no "
            ' A type_no that is not in m_student_type gives no row, and an empty string is
            ' returned instead of an error.
            vCmd = setDbParameter(vCmd, "p_type_no", pDivNo)
            vReader = vCmd.ExecuteReader()

            If vReader.Read = True Then
                Return getDataFromDataReader(vReader, "type_name", False, String.Empty)
            Else
                Return String.Empty
            End If

        Catch et As et7Exception
            Throw et
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 161, False, "生徒種別情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(vReader, vCmd, Nothing)
        End Try

    End Function

End Class

End Namespace
