' Loads subject master rows from m_subject over OleDb into subjectItem objects, either one at a
' time, as a full list ordered by code, or filtered by grade division or by the subject codes used
' in a school level's sections. Lists can also carry made-up entries with code -2 ("すべて") and -1
' ("その他"), so UI choices for "all" and "other" use the same type as stored rows. Each query method
' takes the caller's open connection, creates a command, binds named parameters through
' setDbParameter, reads columns with getDataFromDataReader, and passes the reader and command to
' DestroyDB in Finally. initializeSubjectComboBox fills a ComboBox with names and stores the
' matching list in Tag. subjectTextbook extends the item with a textbook list and adds textbook
' lookups and deletion.
Imports System.Data.OleDb
Imports System.Text
Imports focus.CalculateJukensya
Imports focus.students

Namespace subjects
    ''' <summary>
    ''' 教科アイテムクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class subjectItem
        Implements ICloneable

        '教科情報
        Protected vSubjectCode As Integer = 0
        ''' <summary>
        ''' Items built in code rather than read from a row keep these defaults until set. For
        ''' example, getSubjectData's code -1 item leaves Grade at 0.
        ''' </summary>
        Protected vName As String = String.Empty
        Protected vGrade As Integer = 0     ' 1:国際基礎T以上 2:高校進学科 3:高校推薦科

        ''' <summary>
        ''' Has no body, so a new item has code 0, an empty name and grade 0 from the field
        ''' initializers.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property SubjectCode As Integer
            Get
                Return vSubjectCode
            End Get
            Set(ByVal value As Integer)
                vSubjectCode = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return vName
            End Get
            Set(ByVal value As String)
                vName = value
            End Set
        End Property

        Public Property Grade As Integer
            Get
                Return vGrade
            End Get
            Set(ByVal value As Integer)
                vGrade = value
            End Set
        End Property

        ''' <summary>
        ''' 教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pSubjectCode">教科コード</param>
        ''' <returns>教科情報（１件）</returns>
        ''' <remarks></remarks>
        Public Shared Function getSubjectData(ByVal pConn As OleDbConnection, _
                                              ByVal pSubjectCode As Integer, _
                                              Optional ByVal pIsGroupEdit As Boolean = False) As subjectItem

            ' All three start as Nothing so the Finally block can pass them to DestroyDB even if
            ' CreateCommand or ExecuteReader fails first.
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim rtn As subjectItem = Nothing

            ' Returns early from inside the Try, so the Finally still calls DestroyDB with the
            ' reader and command, even when both are Nothing.
            Try
                'その他（教科コード=-1）の場合
                If pSubjectCode = -1 Then
                    rtn = New subjectItem()
                    rtn.SubjectCode = pSubjectCode
                    ' Only the display name changes with pIsGroupEdit: True gives "指定しない" and
                    ' False gives "その他". The code stays -1 either way.
                    If pIsGroupEdit Then
                        rtn.Name = "指定しない"
                    Else
                        rtn.Name = "その他"
                    End If
                    Return rtn
                End If

                'コマンドオブジェクトを生成
                cmd = pConn.CreateCommand()

                'SQL文
                cmd.CommandText = "SELECT * FROM m_subject WHERE subject_code = @p_subject_code "

                'パラメータを設定
                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)

                'SQLを実行
                dr = cmd.ExecuteReader()

                ' Reads just the first row. The code comes from the argument rather than the
                ' column, and the result is Nothing when the code is not in m_subject, so callers
                ' must check for Nothing before using it.
                If dr.Read() Then
                    rtn = New subjectItem()
                    rtn.SubjectCode = pSubjectCode
                    rtn.Name = getDataFromDataReader(dr, "subject_name", False, String.Empty)
                    rtn.Grade = getDataFromDataReader(dr, "grade_div", False, 0)
                    Return rtn
                Else
                    'データが取得できなかった場合、Nothingを返す
                    Return Nothing
                End If

            Catch e7 As et7Exception
                ' Unlike getAllSubject, this method does not wrap other exceptions in an
                ' et7Exception. Both catch blocks pass the error on to the caller.
                Throw e7
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' 教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="allowAll">True:すべて（教科コード-2）を追加する False:しない</param>
        ''' <param name="allowUndefined">True:その他（教科コード-1）を追加する False:しない</param>
        ''' <returns>全教科（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllSubject(ByVal pConn As OleDbConnection, _
                                    Optional ByVal allowAll As Boolean = False, _
                                    Optional ByVal allowUndefined As Boolean = False _
                                    ) As ArrayList
            ' Declared before the Try so Finally can pass them to DestroyDB whether or not they
            ' were ever assigned.
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim rtn As ArrayList = Nothing

            Try
                rtn = New ArrayList()

                'コマンドオブジェクトを生成
                cmd = pConn.CreateCommand()

                'SQL文
                cmd.CommandText = "SELECT * FROM m_subject ORDER BY subject_code "

                'SQLを実行
                dr = cmd.ExecuteReader()

                'すべて
                If allowAll = True Then
                    ' The synthetic entries are added only after ExecuteReader succeeds, so a
                    ' failed query throws before the list gets any. Grade -1 marks them as made-up
                    ' entries rather than rows read here.
                    Dim allTmp As New subjectItem
                    allTmp.SubjectCode = -2
                    allTmp.Name = "すべて"
                    allTmp.Grade = -1
                    rtn.Add(allTmp)
                End If

                'その他
                If allowUndefined = True Then
                    Dim UndefinedTmp As New subjectItem
                    UndefinedTmp.SubjectCode = -1
                    UndefinedTmp.Name = "その他"
                    UndefinedTmp.Grade = -1
                    rtn.Add(UndefinedTmp)
                End If

                '結果をセット
                While dr.Read()
                    Dim tmp As New subjectItem
                    ' Each read sets all three properties from the row, so an item here always has
                    ' a grade taken from grade_div. The 0 and empty-string arguments are the
                    ' defaults handed to getDataFromDataReader.
                    tmp.SubjectCode = getDataFromDataReader(dr, "subject_code", False, 0)
                    tmp.Name = getDataFromDataReader(dr, "subject_name", False, String.Empty)
                    tmp.Grade = getDataFromDataReader(dr, "grade_div", False, 0)
                    rtn.Add(tmp)
                End While

                Return rtn

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                ' Any error that is not already an et7Exception is wrapped as a Critical
                ' et7Exception with number 48 and a fixed message, keeping the original as the
                ' inner exception.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 48, False, "教科情報取得時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' 指定した校舎の教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pSch">校舎アイテム</param>
        ''' <param name="allowAll">True:すべて（教科コード-2）を追加する False:しない</param>
        ''' <param name="allowUndefined">True:その他（教科コード-1）を追加する False:しない</param>
        ''' <returns>全教科（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllSubjectBySch(ByVal pConn As OleDbConnection, _
                                                  ByVal pSch As schoolLevelItem, _
                                                  Optional ByVal allowAll As Boolean = False, _
                                                  Optional ByVal allowUndefined As Boolean = False _
                                                  ) As ArrayList

            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim rtn As ArrayList = Nothing

            Try
                rtn = New ArrayList()

                'コマンドオブジェクトを生成
                cmd = pConn.CreateCommand()

                'SQL文
                cmd.CommandText = "SELECT * FROM m_subject "

                '校舎分布
                If Not pSch.SchCode = schoolLevelItem.SCHOOL_CODE.All AndAlso
                   Not pSch.SchCode = schoolLevelItem.SCHOOL_CODE.UnDefined Then
                    cmd.CommandText += "WHERE grade_div = @p_grade_div "
                    cmd = setDbParameter(cmd, "p_grade_div", CInt(pSch.SchCode))
                End If

                ' Starts with a space so the text joins correctly whether or not the WHERE clause
                ' was added before it.
                cmd.CommandText += " ORDER BY subject_code "

                'SQLを実行
                dr = cmd.ExecuteReader()

                'すべて
                If allowAll = True Then
                    Dim allTmp As New subjectItem
                    allTmp.SubjectCode = -2
                    allTmp.Name = "すべて"
                    allTmp.Grade = -1
                    rtn.Add(allTmp)
                End If

                '結果をセット
                While dr.Read()
                    Dim tmp As New subjectItem
                    tmp.SubjectCode = getDataFromDataReader(dr, "subject_code", False, 0)
                    tmp.Name = getDataFromDataReader(dr, "subject_name", False, String.Empty)
                    tmp.Grade = getDataFromDataReader(dr, "grade_div", False, 0)
                    rtn.Add(tmp)
                End While

                'その他
                If allowUndefined = True Then
                    Dim UndefinedTmp As New subjectItem
                    UndefinedTmp.SubjectCode = -1
                    UndefinedTmp.Name = "その他"
                    UndefinedTmp.Grade = -1
                    rtn.Add(UndefinedTmp)
                End If

                Return rtn

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 48, False, "教科情報取得時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function


        ''' <summary>
        ''' 指定された校舎分布に該当する全教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <returns>該当するすべての教科情報（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllSubjectBySchoolLevel(ByVal pConn As OleDbConnection, _
                                                          ByVal pSchLvl As Integer _
                                                          ) As ArrayList

            ' Same pattern as the other query methods: declared as Nothing outside the Try so
            ' Finally can pass them on for cleanup.
            Dim cmd As OleDbCommand = Nothing                               ' コマンド
            Dim readr As OleDbDataReader = Nothing                          ' データリーダー
            Dim allSubjDat As ArrayList = Nothing                           ' 全教科情報データ
            Dim sql As StringBuilder = Nothing                              ' SQL文字列

            Try
                cmd = pConn.CreateCommand
                sql = New StringBuilder

                sql.Append("SELECT ")
                sql.Append("subject_code,subject_name,grade_div ")
                sql.Append("FROM ")
                sql.Append("m_subject, ")
                ' The derived table keeps only the subject codes that appear in m_section for the
                ' given sch_level. DISTINCT makes a subject with several sections at that level
                ' show up once. Aliasing the column as scode keeps the unqualified subject_code in
                ' the join clause pointing only at m_subject.
                sql.Append("( SELECT DISTINCT subject_code AS scode FROM m_section WHERE sch_level = @p_sch_level ) sec ")
                sql.Append("WHERE ")
                sql.Append("subject_code = sec.scode ")
                sql.Append("ORDER BY subject_code ")

                cmd.CommandText = sql.ToString

                ' The same value is bound to the single @p_sch_level placeholder inside the
                ' subquery.
                cmd = setDbParameter(cmd, "p_sch_level", pSchLvl)
                readr = cmd.ExecuteReader

                ' The list is created only after the query runs. No synthetic entries are added,
                ' so a level with no sections gives an empty list rather than Nothing.
                allSubjDat = New ArrayList

                While readr.Read
                    Dim sbjtmp = New subjectItem

                    sbjtmp.SubjectCode = getDataFromDataReader(readr, "subject_code", False, 0)
                    sbjtmp.Name = getDataFromDataReader(readr, "subject_name", False, String.Empty)
                    sbjtmp.Grade = getDataFromDataReader(readr, "grade_div", False, 0)

                    allSubjDat.Add(sbjtmp)

                End While

                Return allSubjDat

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(readr, cmd, Nothing)
            End Try

        End Function


        ''' <summary>
        ''' 指定された校舎分布に該当する全教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pSchLvlCode">校舎分布コード</param>
        ''' <returns>該当するすべての教科情報（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllIntSubjectBySchoolLevel(ByVal pConn As OleDbConnection, _
                                                             ByVal pSchLvlCode As Integer) As ArrayList

            Dim cmd As OleDbCommand = Nothing                               ' コマンド
            Dim readr As OleDbDataReader = Nothing                          ' データリーダー
            Dim allSubjDat As ArrayList = Nothing                           ' 全教科情報データ
            Dim sql As StringBuilder = Nothing                              ' SQL文字列

            Try
                cmd = pConn.CreateCommand
                sql = New StringBuilder

                sql.Append("SELECT ")
                sql.Append("subject_code,subject_name,grade_div ")
                sql.Append("FROM ")
                sql.Append("m_subject, ")
                ' Identical to getAllSubjectBySchoolLevel except that the subject codes come from
                ' m_int_section instead of m_section.
                sql.Append("( SELECT DISTINCT subject_code AS scode FROM m_int_section WHERE sch_level = @p_sch_level ) sec ")
                sql.Append("WHERE ")
                sql.Append("subject_code = sec.scode ")
                sql.Append("ORDER BY subject_code ")

                cmd.CommandText = sql.ToString

                cmd = setDbParameter(cmd, "p_sch_level", pSchLvlCode)
                readr = cmd.ExecuteReader

                ' As in the other school-level lookup, a level with no matching sections gives an
                ' empty list.
                allSubjDat = New ArrayList

                While readr.Read
                    Dim sbjtmp = New subjectItem

                    sbjtmp.SubjectCode = getDataFromDataReader(readr, "subject_code", False, 0)
                    sbjtmp.Name = getDataFromDataReader(readr, "subject_name", False, String.Empty)
                    sbjtmp.Grade = getDataFromDataReader(readr, "grade_div", False, 0)

                    allSubjDat.Add(sbjtmp)

                End While

                Return allSubjDat

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(readr, cmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' オブジェクトを複製します。
        ''' </summary>
        ''' <returns>複製したオブジェクト</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone copies the fields shallowly and keeps the runtime type. Cloning a
            ' subjectTextbook therefore gives a subjectTextbook whose Textbooks property points to
            ' the same ArrayList as the original.
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' コンボボックスに教科情報を設定します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pCmb">科目情報を設定するコンボボックス</param>
        ''' <returns>教科情報を設定したコンボボックス</returns>
        ''' <remarks></remarks>
        Public Shared Function initializeSubjectComboBox(ByVal pConn As OleDbConnection, ByVal pCmb As ComboBox, ByVal allowAll As Boolean, ByVal allowUndefined As Boolean) As ComboBox

            Dim allSb As ArrayList = Nothing

            ' pCmb is changed in place and also returned. Any items or Tag it held before are
            ' replaced.
            Try
                '初期化
                pCmb.Items.Clear()

                '全科目を取得
                allSb = getAllSubject(pConn, allowAll, allowUndefined)

                ' Names are added in the same order as the list, so pCmb.SelectedIndex can be used
                ' as an index into the ArrayList kept in Tag to get the chosen item's SubjectCode.
                For Each vw As subjectItem In allSb
                    pCmb.Items.Add(vw.Name)
                Next
                pCmb.Tag = allSb

                'データを選択状態にする
                If pCmb.Items.Count > 0 Then
                    pCmb.SelectedIndex = 0
                Else
                    pCmb.SelectedIndex = -1
                End If

                Return pCmb

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                ' There is no Finally here because this method creates no command or reader of its
                ' own. getAllSubject cleans up its own resources.
                Throw ex
            End Try
        End Function
    End Class

    ''' <summary>
    ''' 教科アイテムクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class subjectTextbook
        Inherits subjectItem

        '教科情報
        Private vTextbooks As ArrayList = Nothing

        ''' <summary>
        ''' Has no body, so Textbooks stays Nothing and the other fields keep the subjectItem
        ''' defaults.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property Textbooks As ArrayList
            Get
                Return vTextbooks
            End Get
            Set(ByVal value As ArrayList)
                vTextbooks = value
            End Set
        End Property

        ''' <summary>
        ''' 教科情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="allowAll">True:すべて（教科コード-2）を追加する False:しない</param>
        ''' <param name="allowUndefined">True:その他（教科コード-1）を追加する False:しない</param>
        ''' <returns>全教科（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function getAllSubject(ByVal pConn As OleDbConnection, _
                                             Optional ByVal allowAll As Boolean = False, _
                                             Optional ByVal allowUndefined As Boolean = False _
                                             ) As ArrayList
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim rtn As ArrayList = Nothing

            Try
                rtn = New ArrayList()

                'コマンドオブジェクトを生成
                cmd = pConn.CreateCommand()

                'SQL文
                cmd.CommandText = "SELECT * FROM m_subject ORDER BY subject_code "

                'SQLを実行
                dr = cmd.ExecuteReader()

                'すべて
                If allowAll = True Then
                    ' As in the base version, "すべて" with code -2 goes first, then "その他" with code
                    ' -1, then the stored rows by subject_code.
                    Dim allTmp As New subjectTextbook
                    allTmp.SubjectCode = -2
                    allTmp.Name = "すべて"
                    allTmp.Grade = -1
                    rtn.Add(allTmp)
                End If

                'その他
                If allowUndefined = True Then
                    Dim UndefinedTmp As New subjectTextbook
                    UndefinedTmp.SubjectCode = -1
                    UndefinedTmp.Name = "その他"
                    UndefinedTmp.Grade = -1
                    rtn.Add(UndefinedTmp)
                End If

                '結果をセット
                While dr.Read()
                    Dim tmp As New subjectTextbook
                    tmp.SubjectCode = getDataFromDataReader(dr, "subject_code", False, 0)
                    tmp.Name = getDataFromDataReader(dr, "subject_name", False, String.Empty)
                    tmp.Grade = getDataFromDataReader(dr, "grade_div", False, 0)
                    rtn.Add(tmp)
                End While

                Return rtn

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                ' Wraps errors the same way the base version does: a Critical et7Exception with
                ' number 48, keeping the original as the inner exception.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 48, False, "教科情報取得時にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' 教科テキスト情報を取得します。
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pSubjectCode">教科コード</param>
        ''' <returns>テキスト情報（ArrayList）</returns>
        ''' <remarks></remarks>
        Public Shared Function getAllTextbooks(ByVal pConn As OleDbConnection, ByVal pSubjectCode As Integer) As ArrayList
            ' Declared before the Try so the Finally block can pass them to DestroyDB even if they
            ' were never assigned.
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim al As ArrayList = Nothing
            Try

                '1.コマンドオブジェクト生成
                cmd = pConn.CreateCommand()

                '2.SQL文設定
                cmd.CommandText = "SELECT * FROM m_textbook WHERE subject_code = @p_subject_code"

                '3.SQLパラメータを設定
                cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)

                '4.SQL文をデータベースに渡して実行
                dr = cmd.ExecuteReader

                '5.結果出力
                al = New ArrayList()
                ' Each row becomes a textbookItem. No ORDER BY is given, so the order is whatever
                ' the database returns. A subject with no textbooks gives an empty list rather
                ' than Nothing.
                While dr.Read()
                    Dim tb As New textbookItem
                    ' Copied from the argument rather than read from the row, since the WHERE
                    ' clause already limits rows to this subject.
                    tb.SubjectCode = pSubjectCode
                    tb.TextBookCode = getDataFromDataReader(dr, "textbook_code", False, 0)
                    ' The second argument is True here, while every other column read in this
                    ' document passes False.
                    tb.TextBookName = getDataFromDataReader(dr, "textbook_name", True, String.Empty)
                    al.Add(tb)
                End While

                'リターン
                Return al

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' 教科テキストを削除します
        ''' </summary>
        ''' <param name="pConn">DB接続オブジェクト</param>
        ''' <param name="pTr">トランザクションオブジェクト</param>
        ''' <param name="pUnqNo">ユニークNO</param>
        ''' <remarks></remarks>
        Public Shared Sub deleteAllData(ByVal pConn As OleDbConnection, ByVal pTr As OleDbTransaction, ByVal pUnqNo As String)
            ' Only a command is needed here, since nothing is read back. That is why DestroyDB
            ' gets Nothing in place of a reader.
            Dim cmd As OleDbCommand = Nothing

            Try

                'コマンドオブジェクト生成
                cmd = pConn.CreateCommand
                'トランザクションオブジェクトが指定されていれば設定する
                If Not pTr Is Nothing Then cmd.Transaction = pTr

                '削除SQL設定
                cmd.CommandText = "DELETE FROM t_textbook WHERE unq_no = @p_unq_no"

                'パラメータ設定
                cmd = setDbParameter(cmd, "p_unq_no", pUnqNo)

                'SQL実行
                cmd.ExecuteNonQuery()

            Catch e7 As et7Exception
                Throw e7
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on success and on failure. A command created before the error is still
                ' passed on for cleanup.
                DestroyDB(Nothing, cmd, Nothing)
            End Try
        End Sub

    End Class

End Namespace
