Imports System.Data.OleDb
Imports System.Text
Imports focus.utils
Imports focus.students

Namespace subjects
''' <summary>
''' 教科書単元情報クラス
''' </summary>
''' <remarks></remarks>
Public Class textbookItem

#Region "プロパティ"
    ''' <summary>固有コード</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnqCode() As String
        Get
            Return vUnqCode
        End Get
        Set(ByVal value As String)
            vUnqCode = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for UnqCode. It holds the unq_no of a t_textbook row when that column is read,
    ''' the literal "0" for rows from the Boolean overload of getAllData, and the constructor's
    ''' empty string otherwise.
    ''' </summary>
    Private vUnqCode As String

    ''' <summary>科目コード</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubjectCode() As Integer
        Get
            Return vSubjectCode
        End Get
        Set(ByVal value As Integer)
            vSubjectCode = value
        End Set
    End Property
    ''' <summary>
    ''' Left at 0 by the constructor, so the 'すべて' and 'その他' entries built in getAllData carry
    ''' subject code 0 alongside their special textbook code.
    ''' </summary>
    Private vSubjectCode As Integer

    ''' <summary>教科書コード</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TextBookCode() As Integer
        Get
            Return vTextBookCode
        End Get
        Set(ByVal value As Integer)
            vTextBookCode = value
        End Set
    End Property
    ''' <summary>
    ''' Stored codes come from m_textbook or t_textbook. -2 marks the 'すべて' entry and -1 the 'その他'
    ''' entry that getAllData can add, so code walking these lists has to tell those two values
    ''' apart from stored codes.
    ''' </summary>
    Private vTextBookCode As Integer

    ''' <summary>教科書名称</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TextBookName() As String
        Get
            Return vTextBookName
        End Get
        Set(ByVal value As String)
            vTextBookName = value
        End Set
    End Property
    ''' <summary>
    ''' Filled only when the reader is read with the name flag on. Items from the t_textbook
    ''' overloads keep the constructor's empty string.
    ''' </summary>
    Private vTextBookName As String
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Every field starts at an empty string or 0, so a fresh item never returns Nothing. The
        ' sentinel entries built below keep these values for everything they do not set.
        vUnqCode = String.Empty
        vSubjectCode = 0
        vTextBookCode = 0
        vTextBookName = String.Empty
    End Sub
#End Region

#Region "データ取得"
    ''' <summary>教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubjectCode">教科コード</param>
    ''' <param name="pTextbookCode">教科書コード</param>
    ''' <returns>成功時TEXTBOOK_ITEM,該当なしNothing</returns>
    ''' <remarks></remarks>
    Public Shared Function getData(ByVal pConn As OleDbConnection, _
                                   ByVal pSubjectCode As Integer, _
                                   ByVal pTextbookCode As Integer) As textbookItem
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim retItem As textbookItem = Nothing

        Try
            ' Parameters are added in the same order as their markers appear in the SQL. OleDb
            ' binds parameters by position rather than by name, so the two must stay in step.
            cmd = pConn.CreateCommand
            cmd.CommandText = "SELECT * FROM m_textbook WHERE subject_code = @p_subject_code AND textbook_code = @p_textbook_code "
            cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
            cmd = setDbParameter(cmd, "p_textbook_code", pTextbookCode)
            dr = cmd.ExecuteReader

            ' Only the first matching row is used. With no match the function returns Nothing
            ' instead of throwing, so callers must test the result. For example, subject 3 with
            ' textbook 7 and no such m_textbook row gives Nothing.
            If dr.Read = True Then
                ' With the unq_no flag off and the name flag on, the result has SubjectCode,
                ' TextBookCode and TextBookName set, and UnqCode stays empty.
                Return getTextbookItemFromDataReader(dr, False, True)
            Else
                Return Nothing
            End If

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            ' The Finally block runs on both Return paths and on exceptions, so the reader and
            ' command reach DestroyDB however the function leaves.
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>全教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pAllowUndefined">未定義データ許容フラグ</param>
    ''' <returns>教科書リスト</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, _
                                      ByVal pAllowUndefined As Boolean) As ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing
        Dim sqlWhere As StringBuilder = Nothing
        Try

            cmd = pConn.CreateCommand
            ' No filter is applied. Rows are sorted by subject and then by textbook code, so all
            ' textbooks of one subject sit next to each other in the list.
            cmd.CommandText = "SELECT * FROM m_textbook ORDER BY subject_code,textbook_code"
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            Do While dr.Read

                Dim item As textbookItem = getTextbookItemFromDataReader(dr, False, True)
                ' Rows read here get UnqCode "0", unlike in the other overloads. The 'その他' entry
                ' added below keeps the empty UnqCode, so UnqCode alone tells the two kinds apart
                ' in this list.
                item.UnqCode = "0"
                RetArr.Add(item)
            Loop

            ' The 'その他' entry (code -1) is appended after the sorted rows, so it is always last.
            ' With pAllowUndefined False and no rows, the result is an empty list, never Nothing.
            If pAllowUndefined = True Then
                Dim item As New textbookItem
                item.TextBookCode = -1
                item.TextBookName = "その他"
                RetArr.Add(item)
            End If

            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pUnqCode">生徒固有コード</param>
    ''' <returns>教科書ItemのArrayList</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, _
                                      ByVal pUnqCode As String) As ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing
        Dim sqlWhere As StringBuilder = Nothing
        Try

            cmd = pConn.CreateCommand
            sqlWhere = New StringBuilder
            ' Selects the textbook assignments stored for one student. There is no ORDER BY, so
            ' rows come back in whatever order the database returns them.
            sqlWhere.Append("SELECT * FROM t_textbook ")
            sqlWhere.Append("WHERE ")
            sqlWhere.Append("t_textbook.unq_no = @p_unq_no ")
            cmd.CommandText = sqlWhere.ToString
            cmd = setDbParameter(cmd, "p_unq_no", pUnqCode)
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            Do While dr.Read
                ' The unq_no flag is on and the name flag off. Each item therefore carries
                ' UnqCode, SubjectCode and TextBookCode but an empty TextBookName, and getData can
                ' supply the name from the two codes.
                RetArr.Add(getTextbookItemFromDataReader(dr, True, False))
            Loop

            ' A student with no rows yields an empty ArrayList rather than Nothing.
            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pUnqCode">生徒固有コード</param>
    ''' <param name="pSubjectCode">科目コード</param>
    ''' <returns>教科書ItemのArrayList</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, _
                                      ByVal pUnqCode As String, _
                                      ByVal pSubjectCode As Integer) As ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing
        Dim sqlWhere As StringBuilder = Nothing
        Try

            cmd = pConn.CreateCommand
            sqlWhere = New StringBuilder
            sqlWhere.Append("SELECT * FROM t_textbook ")
            sqlWhere.Append("WHERE ")
            ' Narrows the per-student query to one subject. The marker order, unq_no then
            ' subject_code, matches the order of the setDbParameter calls below.
            sqlWhere.Append("unq_no = @p_unq_no AND ")
            sqlWhere.Append("subject_code = @p_subject_code ")
            cmd.CommandText = sqlWhere.ToString
            cmd = setDbParameter(cmd, "p_unq_no", pUnqCode)
            cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            Do While dr.Read
                ' Both flags are off, so items carry only SubjectCode and TextBookCode. UnqCode
                ' stays empty even though the rows were filtered by it, and the caller already
                ' holds that value as pUnqCode.
                RetArr.Add(getTextbookItemFromDataReader(dr, False, False))
            Loop

            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>統計用教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pUnqNos">生徒固有コードリスト</param>
    ''' <param name="pAllowall"></param>
    ''' <param name="pAllowUndefined"></param>
    ''' <returns>教科書Itemのリスト</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, _
                                      ByVal pUnqNos As ArrayList, _
                                      ByVal pAllowall As Boolean, _
                                      ByVal pAllowUndefined As Boolean) As ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing
        Dim sqlWhere As StringBuilder = Nothing
        Dim cnt As Integer = 0
        Try

            cmd = pConn.CreateCommand
            sqlWhere = New StringBuilder
            ' The join keeps only textbooks assigned to at least one student in t_textbook.
            ' DISTINCT collapses a textbook used by several students into a single row.
            sqlWhere.Append("SELECT DISTINCT m_textbook.subject_code,m_textbook.textbook_code,m_textbook.textbook_name ")
            sqlWhere.Append("FROM m_textbook,t_textbook ")
            sqlWhere.Append("WHERE m_textbook.subject_code = t_textbook.subject_code AND ")
            sqlWhere.Append("m_textbook.textbook_code = t_textbook.textbook_code ")
            ' When the list is Nothing or empty, the IN clause is skipped. The result then covers
            ' textbooks assigned to any student at all, not to none.
            If Not pUnqNos Is Nothing AndAlso pUnqNos.Count > 0 Then
                sqlWhere.Append("AND unq_no IN (")
                ' For Each casts every element to studentItem, so an element of another type
                ' raises InvalidCastException. Markers are numbered by the counter: three students
                ' give "AND unq_no IN (@p_unq_no0, @p_unq_no1, @p_unq_no2 ) ", with one parameter
                ' added per student in the same order.
                For Each student As studentItem In pUnqNos
                    ' The separator goes before every marker except the first, so the IN list
                    ' never starts or ends with a comma.
                    If cnt > 0 Then
                        sqlWhere.Append(", ")
                    End If
                    sqlWhere.Append("@p_unq_no" & cnt.ToString)
                    cmd = setDbParameter(cmd, "p_unq_no" & cnt.ToString, student.UnqCode)
                    cnt = cnt + 1
                Next
                sqlWhere.Append(" ) ")
            End If
            sqlWhere.Append("ORDER BY m_textbook.subject_code,m_textbook.textbook_code ")
            ' CommandText is set only after the loop, because the IN list is built while its
            ' parameters are being added to the same command.
            cmd.CommandText = sqlWhere.ToString
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            ' The final order is the optional 'すべて' entry (code -2) first, then the joined rows
            ' sorted by subject and textbook code, then the optional 'その他' entry (code -1) last.
            If pAllowall = True Then
                Dim item As New textbookItem
                item.TextBookCode = -2
                item.TextBookName = "すべて"
                RetArr.Add(item)
            End If
            Do While dr.Read
                ' The SELECT returns only subject_code, textbook_code and textbook_name, which is
                ' why the unq_no flag is off. Turning it on would ask the reader for a column this
                ' query does not return.
                RetArr.Add(getTextbookItemFromDataReader(dr, False, True))
            Loop

            If pAllowUndefined = True Then
                Dim item As New textbookItem
                item.TextBookCode = -1
                item.TextBookName = "その他"
                RetArr.Add(item)
            End If

            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>指定科目の教科書情報の取得</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubject">科目Item</param>
    ''' <param name="pAllowAll">"すべて"許容フラグ</param>
    ''' <param name="pAllowUndefined">未定義データ許容フラグ</param>
    ''' <returns>教科書IDのリスト</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDbConnection, _
                                      ByVal pSubject As subjectItem, _
                                      ByVal pAllowAll As Boolean, _
                                      ByVal pAllowUndefined As Boolean) As ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing
        Dim sqlWhere As StringBuilder = Nothing
        Try

            cmd = pConn.CreateCommand
            sqlWhere = New StringBuilder
            sqlWhere.Append("SELECT * FROM m_textbook ")
            ' A subject code of -2, the same code this class gives its 'すべて' entry, skips the
            ' WHERE clause, so every m_textbook row is returned. Any other code, for example 4,
            ' adds the subject_code filter with 4 as its parameter.
            If pSubject.SubjectCode <> -2 Then
                sqlWhere.Append("WHERE ")
                sqlWhere.Append("m_textbook.subject_code = @p_subject_code ")
                cmd = setDbParameter(cmd, "p_subject_code", pSubject.SubjectCode)
            End If
            sqlWhere.Append("ORDER BY subject_code,textbook_code ")
            cmd.CommandText = sqlWhere.ToString
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            ' Sentinels are placed as in the student-list overload: 'すべて' first and 'その他' last,
            ' each with subject code 0 from the constructor.
            If pAllowAll = True Then
                Dim item As New textbookItem
                item.TextBookCode = -2
                item.TextBookName = "すべて"
                RetArr.Add(item)
            End If
            Do While dr.Read
                RetArr.Add(getTextbookItemFromDataReader(dr, False, True))
            Loop

            If pAllowUndefined = True Then
                Dim item As New textbookItem
                item.TextBookCode = -1
                item.TextBookName = "その他"
                RetArr.Add(item)
            End If

            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>教科書情報の取得</summary>
    ''' <param name="pDr">教科書を取得したデータリーダー</param>
    ''' <param name="pIsGetUnqNo">固有コード取得フラグ</param>
    ''' <param name="pIsGetName">教科書名称取得フラグ</param>
    ''' <returns>取得した教科書Item</returns>
    ''' <remarks></remarks>
    Public Shared Function getTextbookItemFromDataReader(ByVal pDr As OleDbDataReader, _
                                                         ByVal pIsGetUnqNo As Boolean, _
                                                         ByVal pIsGetName As Boolean) As textbookItem
        Dim retItem As textbookItem = Nothing

        Try

            ' Reads the reader's current row and never calls Read itself. Callers advance the
            ' reader and call this once per row.
            retItem = New textbookItem
            ' subject_code and textbook_code are read unconditionally, so every query that feeds
            ' this method must return both columns.
            retItem.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
            retItem.TextBookCode = getDataFromDataReader(pDr, "textbook_code", False, 0)
            ' unq_no is read only on request, because the DISTINCT join query above does not
            ' select it. Only the per-student overload of getAllData turns this flag on.
            If pIsGetUnqNo = True Then
                retItem.UnqCode = getDataFromDataReader(pDr, "unq_no", False, String.Empty)
            End If
            ' The name is likewise read only when asked. Both t_textbook overloads pass False
            ' here, so their items keep an empty name.
            If pIsGetName = True Then
                retItem.TextBookName = getDataFromDataReader(pDr, "textbook_name", True, String.Empty)
            End If

            Return retItem

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "データ保存"
    ''' <summary>Itemのデータを保存する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pTr">トランザクション</param>
    ''' <remarks></remarks>
    Public Sub addData(ByVal pConn As OleDbConnection, _
                       Optional ByVal pTr As OleDbTransaction = Nothing)
        Dim cmd As OleDbCommand = Nothing
        Dim sqlCmd As StringBuilder = Nothing

        Try
            ' Inserts one t_textbook row from the three codes. TextBookName is not stored, so only
            ' UnqCode, SubjectCode and TextBookCode need to be set.
            cmd = pConn.CreateCommand
            ' The command joins the caller's transaction only when one is given; otherwise the
            ' insert runs directly on the connection. If pConn has a pending transaction, OleDb
            ' requires the command to carry it, so it must be passed in.
            If pTr Is Nothing = False Then
                cmd.Transaction = pTr
            End If
            sqlCmd = New StringBuilder
            sqlCmd.Append("INSERT INTO t_textbook ( unq_no, subject_code, textbook_code ) ")
            sqlCmd.Append(" VALUES ")
            sqlCmd.Append("( @p_unq_no, @p_subject_code, @p_textbook_code ) ")
            cmd.CommandText = sqlCmd.ToString
            cmd = setDbParameter(cmd, "p_unq_no", Me.vUnqCode)
            cmd = setDbParameter(cmd, "p_subject_code", Me.vSubjectCode)
            cmd = setDbParameter(cmd, "p_textbook_code", Me.vTextBookCode)
            ' The affected-row count is ignored. Errors are rethrown, and commit or rollback is
            ' left entirely to whoever owns pTr.
            cmd.ExecuteNonQuery()

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            ' No reader is opened here, so only the command goes to DestroyDB.
            DestroyDB(Nothing, cmd)
        End Try
    End Sub

    ''' <summary>Itemのデータを削除する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pTr">トランザクション</param>
    ''' <remarks></remarks>
    Public Sub deleteData(ByVal pConn As OleDbConnection, _
                          Optional ByVal pTr As OleDbTransaction = Nothing)
        Dim cmd As OleDbCommand = Nothing
        Dim sqlCmd As StringBuilder = Nothing

        Try
            cmd = pConn.CreateCommand
            If pTr Is Nothing = False Then
                cmd.Transaction = pTr
            End If
            sqlCmd = New StringBuilder
            ' All three codes must match the stored row. An item from the (String, Integer)
            ' overload of getAllData carries no UnqCode, so it has to be set before calling this.
            sqlCmd.Append("DELETE FROM t_textbook WHERE ")
            sqlCmd.Append("unq_no = @p_unq_no AND ")
            sqlCmd.Append("subject_code = @p_subject_code AND ")
            sqlCmd.Append("textbook_code = @p_textbook_code ")
            cmd.CommandText = sqlCmd.ToString
            cmd = setDbParameter(cmd, "p_unq_no", Me.vUnqCode)
            cmd = setDbParameter(cmd, "p_subject_code", Me.vSubjectCode)
            cmd = setDbParameter(cmd, "p_textbook_code", Me.vTextBookCode)
            ' Zero affected rows is not treated as an error. If the same triple is stored more
            ' than once, every matching row is removed.
            cmd.ExecuteNonQuery()

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, cmd)
        End Try
    End Sub
#End Region

End Class
End Namespace
