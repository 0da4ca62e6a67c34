' Reads rows of the m_division table into divisionItem objects using different combinations of
' subject, school level and division code, writes back display order and visibility, and checks
' whether result rows exist for one item. Each query uses a command created on the caller's
' connection, plus a reader for reads, and DestroyDB releases them in Finally. The getDivisionData
' lookups return Nothing when no row matches. getShowSeq and isTried treat a missing row as an
' error and raise et7Exception, and they wrap any other exception in one that keeps the original
' as its inner exception. SubjectCode, Name and vSubjectCode come from subjectItem and are filled
' or read alongside the division's own fields.
Imports System.Text
Imports focus.common

Namespace subjects

''' <summary>
''' Extends subjectItem with the keys and display settings of one division; the three-key
''' getDivisionData shows that a row is matched on subject code, school level code and division code
''' together.
''' </summary>
Public Class divisionItem
    Inherits subjectItem

#Region "メンバ変数"

    ''' <summary>分野コード</summary>
    Protected vDivisionCode As Integer = 0
    ''' <summary>学校レベルコード</summary>
    Protected vSchLvlCode As Integer = 0
    ''' <summary>Description</summary>
    Protected vDivisionDescription As String = String.Empty
    ''' <summary>表示順</summary>
    Protected vShowSeq As Integer = 0
    ''' <summary>画面表示フラグ</summary>
    Protected vIsShow As Boolean = True

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 学校レベルコード
    ''' </summary>
    Public Property SchLvlCode As Integer
        Set(value As Integer)
            vSchLvlCode = value
        End Set
        Get
            Return vSchLvlCode
        End Get
    End Property

    ''' <summary>
    ''' 分野コードプロパティ
    ''' </summary>
    Public Property DivisionCode As Integer
        Set(value As Integer)
            vDivisionCode = value
        End Set
        Get
            Return vDivisionCode
        End Get
    End Property

    ''' <summary>
    ''' Descriptionプロパティ
    ''' </summary>
    Public Property DivisionDescription As String
        Set(value As String)
            vDivisionDescription = value
        End Set
        Get
            Return vDivisionDescription
        End Get
    End Property

    ''' <summary>
    ''' 表示順プロパティ
    ''' </summary>
    Public Property ShowSeq As Integer
        Set(value As Integer)
            vShowSeq = value
        End Set
        Get
            Return vShowSeq
        End Get
    End Property

    ''' <summary>
    ''' 画面表示フラグプロパティ
    ''' </summary>
    Public Property IsShow As Boolean
        Set(value As Boolean)
            vIsShow = value
        End Set
        Get
            Return vIsShow
        End Get
    End Property

    ''' <summary>
    ''' 区分コード
    ''' </summary>
    Public Property Div() As Integer
        Set(value As Integer)
            'Do nothing
        End Set
        Get
            'Do nothing
        End Get
    End Property

    ''' <summary>
    ''' 学年コード
    ''' </summary>
    Public Property Grade() As Integer
        Set(value As Integer)
            'Do Nothing
        End Set
        Get
            'Do Nothing
        End Get
    End Property

#End Region

#Region "メソッド"

    ''' <summary>
    ''' 分野データを１件取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubjectCode">教科コード</param>
    ''' <param name="pSchLvlCode">学校レベルコード</param>
    ''' <param name="pDivisionCode">分野コード</param>
    ''' <returns>分野アイテムオブジェクト</returns>
    Public Overloads Shared Function getDivisionData(pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvlCode As Integer, ByVal pDivisionCode As Integer) As divisionItem
        ' Matches on all three keys and copies them from the parameters instead of the row, so the
        ' returned item's key fields always equal the arguments; returns Nothing when no row
        ' matches.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing
        Dim wData As divisionItem = Nothing
        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT * FROM m_division " & _
                    "WHERE subject_code = @p_subject_code AND " & _
                    "sch_level_code = @p_sch_level_code AND " & _
                    "division_code = @p_division_code "
            wCmd = setDbParameter(wCmd, "p_subject_code", pSubjectCode)
            wCmd = setDbParameter(wCmd, "p_sch_level_code", pSchLvlCode)
            wCmd = setDbParameter(wCmd, "p_division_code", pDivisionCode)

            wDr = wCmd.ExecuteReader()

            ' Only the first row read is used, and True is passed as the is_show fallback, the
            ' same value the field starts with.
            If wDr.Read = True Then
                wData = New divisionItem()
                wData.SubjectCode = pSubjectCode
                wData.SchLvlCode = pSchLvlCode
                wData.DivisionCode = pDivisionCode
                wData.Name = getDataFromDataReader(wDr, "division_name", False, String.Empty)
                wData.DivisionDescription = getDataFromDataReader(wDr, "description", True, String.Empty)
                wData.ShowSeq = getDataFromDataReader(wDr, "show_seq", False, 0)
                wData.IsShow = getDataFromDataReader(wDr, "is_show", False, True)

                Return wData
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try
    End Function

    ''' <summary>
    ''' 分野データを１件取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubjectCode">教科コード</param>
    ''' <param name="pSchLvlCode">学校レベルコード</param>
    ''' <returns>分野アイテムオブジェクト</returns>
    Public Overloads Shared Function getDivisionData(pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvlCode As Integer) As divisionItem

        ' Filters only by subject and school level, so several divisions can match; the first row
        ' the reader returns is used, and because the query has no ORDER BY, which division that
        ' is depends on the database.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing
        Dim wData As divisionItem = Nothing
        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT * FROM m_division " & _
                    "WHERE subject_code = @p_subject_code AND " & _
                    "sch_level_code = @p_sch_level_code "
            wCmd = setDbParameter(wCmd, "p_subject_code", pSubjectCode)
            wCmd = setDbParameter(wCmd, "p_sch_level_code", pSchLvlCode)

            wDr = wCmd.ExecuteReader()

            If wDr.Read = True Then
                wData = New divisionItem()
                wData.SubjectCode = pSubjectCode
                wData.SchLvlCode = pSchLvlCode
                ' Unlike the three-key overload, the division code is read from the row, because
                ' it is not one of the filter arguments here.
                wData.DivisionCode = getDataFromDataReader(wDr, "division_code", False, 0)
                wData.Name = getDataFromDataReader(wDr, "division_name", False, String.Empty)
                wData.DivisionDescription = getDataFromDataReader(wDr, "description", True, String.Empty)
                wData.ShowSeq = getDataFromDataReader(wDr, "show_seq", False, 0)
                wData.IsShow = getDataFromDataReader(wDr, "is_show", False, True)

                Return wData
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try

    End Function

    ''' <summary>
    ''' 分野コードをキーにデータを１件取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubjectCode">教科コード</param>
    ''' <param name="pDivisionCode">分野コード</param>
    ''' <returns>分野アイテムオブジェクト</returns>
    Public Overloads Shared Function getDivisionDataByDivisionCode(pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pDivisionCode As Integer) As divisionItem
        ' Looks up by subject and division code regardless of school level and reads
        ' sch_level_code from the row; if that pair exists under more than one school level, only
        ' the first row read is returned.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing
        Dim wData As divisionItem = Nothing
        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT * FROM m_division " & _
                    "WHERE subject_code = @p_subject_code AND " & _
                    "division_code = @p_division_code "
            wCmd = setDbParameter(wCmd, "p_subject_code", pSubjectCode)
            wCmd = setDbParameter(wCmd, "p_division_code", pDivisionCode)

            wDr = wCmd.ExecuteReader()

            If wDr.Read = True Then
                wData = New divisionItem()
                wData.SubjectCode = pSubjectCode
                wData.SchLvlCode = getDataFromDataReader(wDr, "sch_level_code", False, 0)
                wData.DivisionCode = getDataFromDataReader(wDr, "division_code", False, 0)
                wData.Name = getDataFromDataReader(wDr, "division_name", False, String.Empty)
                wData.DivisionDescription = getDataFromDataReader(wDr, "description", True, String.Empty)
                wData.ShowSeq = getDataFromDataReader(wDr, "show_seq", False, 0)
                wData.IsShow = getDataFromDataReader(wDr, "is_show", False, True)

                Return wData
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try
    End Function

    ''' <summary>
    ''' 画面表示に関するデータを更新する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    Public Sub UpdateShowStatus(pConn As OleDb.OleDbConnection)
        ' Writes only show_seq and is_show, and the WHERE clause has no sch_level_code, so every
        ' row with this subject and division code receives the same values whatever its school
        ' level.
        Dim wCmd As OleDb.OleDbCommand = Nothing

        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "UPDATE m_division SET " & _
                               "show_seq = @p_show_seq, " & _
                               "is_show = @p_is_show " & _
                               "WHERE subject_code = @p_subject_code AND " & _
                               "division_code = @p_division_code "
            ' Parameters are added in placeholder order (show_seq, is_show, subject_code,
            ' division_code), because OLE DB binds them by position.
            wCmd = setDbParameter(wCmd, "p_show_seq", ShowSeq)
            wCmd = setDbParameter(wCmd, "p_is_show", IsShow)
            wCmd = setDbParameter(wCmd, "p_subject_code", SubjectCode)
            wCmd = setDbParameter(wCmd, "p_division_code", DivisionCode)

            wCmd.ExecuteNonQuery()

        Catch ex As et7Exception
            Throw ex

        Catch ex As Exception
            Throw ex

        Finally
            DestroyDB(, wCmd)

        End Try

    End Sub

    ''' <summary>
    ''' 科目コード・分野コードをキーに、表示順を返す
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pSubjectCode">教科コード</param>
    ''' <param name="pDivisionCode">分野コード</param>
    ''' <returns>表示順</returns>
    Public Shared Function getShowSeq(pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pDivisionCode As Integer) As Integer
        ' Returns the display order for a subject and division pair from the first matching row;
        ' unlike the getDivisionData lookups, a missing row is an error here rather than a Nothing
        ' result.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing

        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT show_seq FROM m_division " & _
                               "WHERE subject_code = @p_subject_code AND " & _
                               "division_code = @p_division_code "
            wCmd = setDbParameter(wCmd, "p_subject_code", pSubjectCode)
            wCmd = setDbParameter(wCmd, "p_division_code", pDivisionCode)

            wDr = wCmd.ExecuteReader()

            If wDr.Read() Then
                Return CType(getDataFromDataReader(wDr, "show_seq", True, 0), Integer)
            Else
                ' When no row matches, a Critical SUBJECT_LOAD_ERROR is raised, and the
                ' et7Exception catch below rethrows it unchanged; only exceptions of other types
                ' are wrapped into a new et7Exception that carries the original as its inner
                ' exception.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                       et7Exception.ERROR_CD.SUBJECT_LOAD_ERROR, _
                                       False, _
                                       "分野データの取得時にエラーが発生しました。", _
                                       MessageBoxIcon.Hand, _
                                       MessageBoxButtons.OK, _
                                       Nothing)
            End If

        Catch ex As et7Exception
            Throw ex

        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   et7Exception.ERROR_CD.SUBJECT_LOAD_ERROR, _
                                   False, _
                                   "分野データの取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Hand, _
                                   MessageBoxButtons.OK, _
                                   ex)
        Finally
            DestroyDB(wDr, wCmd)
        End Try
    End Function

    ''' <summary>
    ''' 成績データが存在するかどうかを取得する
    ''' </summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="vNos">対象の番号（１件）</param>
    ''' <returns>成績データがあればTrue</returns>
    Public Function isTried(ByVal pConn As OleDb.OleDbConnection, _
                            ByVal vNos As ArrayList) As Boolean
        ' Returns True when t_result holds at least one row for this item's subject code, its
        ' division code and the single number in vNos; a Nothing list, or a list of any length
        ' other than one, gives False without querying.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing
        Dim wstrSQL As StringBuilder = Nothing
        Dim wUnqNo As Long = 0
        Dim dtScoredDate As Date = Nothing

        Try
            If vNos Is Nothing Then Return False
            If vNos.Count <> 1 Then Return False

            wCmd = pConn.CreateCommand()
            wstrSQL = New StringBuilder()

            wstrSQL.Append("SELECT COUNT(*) AS cnt " & _
                           "FROM t_result WHERE ")
            wstrSQL.Append("subject_code = @p_subject_code AND ")
            wstrSQL.Append("division_code = @p_division_code AND ")
            wstrSQL.Append("unq_no = @p_unq_no ")

            wCmd = setDbParameter(wCmd, "p_subject_code", vSubjectCode)
            wCmd = setDbParameter(wCmd, "p_division_code", vDivisionCode)

            ' The single element may be a clsCodeNameL whose Tag holds the number, or a Long
            ' itself; any other type leaves wUnqNo at 0, and the query then runs with 0.
            If TypeOf (vNos(0)) Is clsCodeNameL Then
                wUnqNo = CType(CType(vNos(0), clsCodeNameL).Tag, Long)
            ElseIf TypeOf (vNos(0)) Is Long Then
                wUnqNo = CType(vNos(0), Long)
            End If

            ' Parameters are added before CommandText is final, in the same order as their
            ' placeholders (subject, division, number, then the optional date), since OLE DB
            ' matches them by position; appending the date clause last keeps that order intact.
            wCmd = setDbParameter(wCmd, "unq_no", wUnqNo)

            '公開モード
            dtScoredDate = config.clsConfig.getShowResultFrom(pConn)
            ' Comparing a Date with Nothing tests it against the type's default value, so the
            ' scored_date condition is added only when getShowResultFrom returns a set date;
            ' otherwise result rows of every date are counted and the query keeps its three
            ' conditions.
            If dtScoredDate <> Nothing Then
                wstrSQL.Append("AND scored_date >= @p_scored_date ")
                wCmd = setDbParameter(wCmd, "p_scored_date", dtScoredDate)
            End If

            ' CommandText is assigned only here, after the optional date clause has been appended,
            ' so the command runs the complete statement.
            wCmd.CommandText = wstrSQL.ToString()

            wDr = wCmd.ExecuteReader()

            If wDr.Read() = True Then
                ' cnt is read with a Long fallback of 0 and compared as a Long, so a count of 3
                ' returns True and a count of 0 returns False.
                Return (getDataFromDataReader(wDr, "cnt", False, 0L) > 0L)
            Else
                ' If no row can be read, a Critical RESULT_LOAD_ERROR is raised, and it passes
                ' through the et7Exception catch unchanged.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                       et7Exception.ERROR_CD.RESULT_LOAD_ERROR, _
                                       False, _
                                       "成績情報の取得時にエラーが発生しました。", _
                                       MessageBoxIcon.Hand, _
                                       MessageBoxButtons.OK, _
                                       Nothing)
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' Any other failure, including a database error, is wrapped as RESULT_LOAD_ERROR with
            ' the original exception kept as the inner exception.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   et7Exception.ERROR_CD.RESULT_LOAD_ERROR, _
                                   False, _
                                   "成績情報の取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Hand, _
                                   MessageBoxButtons.OK, _
                                   ex)
        Finally
            ' Also runs on the early False returns; in those cases the command and reader were
            ' never created, so DestroyDB receives Nothing for both.
            DestroyDB(wDr, wCmd)
        End Try

    End Function

#End Region

End Class

End Namespace
