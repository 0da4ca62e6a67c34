' Reads and writes application settings kept as columns of the m_config table in an Access
' database, with one Shared function or procedure per setting. Each member builds its own OleDb
' command and releases the command and any reader through DestroyDB in a Finally block. Some
' settings are always routed to the default database: pen use, print programs, data folders, print
' grouping, notices and grid display. For these, the caller's connection is reused when its
' DataSource already equals getDefaultMdbPath; otherwise a second connection is opened with
' ConnectToMDB and closed again before returning. Reads take only the first row returned, and
' updates carry no WHERE clause, so they rewrite that column on every row. An et7Exception raised
' inside a Try is rethrown unchanged, while many members wrap any other exception in an
' et7Exception with a setting-specific error number and Japanese message.
Imports focus.et7

Namespace config
''' <summary>
''' Every member is Shared, so the class holds no state of its own; the only shared state is the
''' m_config table in whichever database a connection points to. Integer columns are mapped onto the
''' enums below by their numeric values, so inserting or reordering enum members changes how values
''' already stored in a database are read back.
''' </summary>
Public Class clsConfig

    ''' <summary>
    ''' Kept as an integer in print_date_div: setPrintDate writes CInt of this value and
    ''' getPrintDate returns the column as this type, so a stored 0 means None and a stored 1 means
    ''' Print.
    ''' </summary>
    Public Enum PRINT_DATE_DIV
        None = 0
        Print = 1
    End Enum

    ''' <summary>
    ''' The explicit numbers 0, 1 and 2 are the values stored in print_logo_div by setPrintLogo and
    ''' returned unchanged by getPrintLogo, so they must not be renumbered once data exists.
    ''' </summary>
    Public Enum PRINT_LOGO_DIV
        None = 0
        Logo = 1
        SchoolName = 2
    End Enum

    ''' <summary>
    ''' PDF出力方法指定のためのEnum
    ''' </summary>
    Public Enum PDF_OUTPUT_MODE
        ''' <summary>
        ''' プレビュー
        ''' </summary>
        Preview
        ''' <summary>
        ''' 即時印刷
        ''' </summary>
        Print
    End Enum

    ''' <summary>
    ''' 印刷実行プログラム区分
    ''' </summary>
    Public Enum PRINT_PROGRAM_DIV
        ''' <summary>
        ''' 自動
        ''' </summary>
        Auto
        ''' <summary>
        ''' Acrobat
        ''' </summary>
        Standard
        ''' <summary>
        ''' Readerをプレビュー/即時印刷の両方を
        ''' </summary>
        Reader
        ''' <summary>
        ''' 即時印刷はReader、プレビューは常にAcrobatで。
        ''' </summary>
        ReaderDirect
        ''' <summary>
        ''' The members carry implicit values from Auto as 0 up to Foxit as 4, and these numbers are
        ''' what preview_program_div and print_program_div hold. getPrintProgramDiv passes 0 as its
        ''' fallback, which corresponds to Auto.
        ''' </summary>
        Foxit
    End Enum

    ''' <summary>
    ''' デジタルペン使用の状態
    ''' </summary>
    Private Enum USING_PEN_STATUS
        ''' <summary>
        ''' デジタルペンを使用しない
        ''' </summary>
        NotUse
        ''' <summary>
        ''' デジタルペンを使用する
        ''' </summary>
        Use
    End Enum
    ''' <summary>
    ''' 子画面ボタン表示の状態
    ''' </summary>
    Private Enum SHOW_CHILD_MODE_BUTTON_STATUS
        ''' <summary>
        ''' NotShow is 0 and Show is 1. isShowChildModeButton returns True only for a stored 1, so
        ''' any other stored number hides the button.
        ''' </summary>
        NotShow
        Show
    End Enum

    ''' <summary>
    ''' 成績表示内容
    ''' </summary>
    Public Enum SHOW_RESULT_DIV
        ''' <summary>
        ''' The implicit values All 0, Months 1 and Dates 2 must stay aligned with the literal Case
        ''' 0, 1 and 2 branches in getShowResultDiv, which reads show_result_div as a plain number
        ''' rather than through this enum.
        ''' </summary>
        All
        Months
        Dates
    End Enum

    ''' <summary>
    ''' None 0 and Print 1 match the integer that setIsPrintSt writes and the literal 1 that
    ''' getIsPrintSt compares against; neither method refers to this enum by name.
    ''' </summary>
    Enum PRINT_ST_DIV
        None = 0
        Print = 1
    End Enum

    ''' <summary>
    ''' 正答率表示設定
    ''' </summary>
    Public Enum SHOW_CORRECT_RATE
        ''' <summary>
        ''' NotShow is 0 and Show is 1. getIsShowCorrectRate passes 1 as its fallback and returns
        ''' Show for a missing row, so the rate is shown unless a 0 has been stored.
        ''' </summary>
        NotShow
        Show
    End Enum

    ''' <summary>
    ''' 学習記録印刷時のまとめ方法
    ''' </summary>
    Public Enum REC_PRINT_DIV
        ''' <summary>
        ''' questions(ファイルごと)にまとめる
        ''' </summary>
        Questions
        ''' <summary>
        ''' pages(1ページごと)にまとめる
        ''' </summary>
        Pages
    End Enum

    ''' <summary>
    ''' まとめ印刷フォームでの出力時にデフォルトとする指定
    ''' </summary>
    Public Enum BATCH_PRINT_DIV
        ''' <summary>
        ''' QuestionOnly 0, AnswerOnly 1 and Both 2 are the numbers stored in multi_print_div or
        ''' batch_print_div. getBatchPrintDiv returns QuestionOnly whenever it cannot read a value.
        ''' </summary>
        QuestionOnly
        AnswerOnly
        Both
    End Enum

    ''' <summary>
    ''' 印刷フォームの種類
    ''' </summary>
    Public Enum MULTI_PRINT_FORM_DIV
        ''' <summary>
        ''' Selects the column used by getBatchPrintDiv and setBatchPrintDiv: MultiPrint chooses
        ''' multi_print_div, and BatchPrint, or any other value, chooses batch_print_div.
        ''' </summary>
        MultiPrint
        BatchPrint
    End Enum

    ''' <summary>
    ''' 最大時限数を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>最大時限数</returns>
    Public Shared Function getMaxPeriod(ByVal pConn As OleDb.OleDbConnection) As Integer
        ' Reads max_period from the first m_config row and returns 0 when the table has no rows.
        ' Several getters below instead treat an empty table as a critical error.
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "SELECT max_period FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                Return getDataFromDataReader(pRes, "max_period", True, 0)
            Else
                Return 0
            End If
        Catch oEt7Ex As et7Exception
            ' An et7Exception raised inside the Try keeps its own error number; only other
            ' failures are wrapped here as error 55, with the original attached as the inner
            ' exception.
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 55, False, _
                                   "環境設定データ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            ' Runs after each Return as well as after an exception, releasing the reader and the
            ' command. pConn is not passed to it, and the caller's connection stays as it was.
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 現在の外観設定を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>外観設定</returns>
    Public Shared Function getCurrentAppear(ByVal pConn As OleDb.OleDbConnection) As AppearItem
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' Runs on pConn's own database, so each database can point to a different appearance.
            pCmd.CommandText = "SELECT app_code FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' The app_code value is handed straight to AppearItem.getData on the same
                ' connection while this reader is still open. -1 is given to getDataFromDataReader
                ' as the fallback.
                Return AppearItem.getData(pConn, getDataFromDataReader(pRes, "app_code", False, -1))
            Else
                ' An empty m_config is treated as critical error 55 here, whereas getMaxPeriod
                ' returns 0 in the same situation. No inner exception is attached, which separates
                ' this case from the wrapped failure below.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 55, False, _
                                       "環境設定データ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 55, False, _
                                   "環境設定データ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 学校名を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>学校名</returns>
    Public Shared Function getSchoolName(ByVal pConn As OleDb.OleDbConnection) As String
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' Reads from pConn's own database. The separate login_school_name column, read by
            ' getLoginSchoolName, is not involved here.
            pCmd.CommandText = "SELECT school_name FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                Return getDataFromDataReader(pRes, "school_name", True, String.Empty)
            Else
                ' Error 176 is used both for a missing row and for wrapped failures; only the
                ' presence of an inner exception tells the two apart.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 176, False, _
                                       "環境設定データの取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 176, False, _
                                   "環境設定データの取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 学校名を設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pSchoolName">学校名</param>
    Public Shared Sub setSchoolName(ByVal pConn As OleDb.OleDbConnection, ByVal pSchoolName As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' There is no WHERE clause, so every row of m_config receives the new name, which
            ' keeps a single-row table consistent.
            pCmd.CommandText = "UPDATE m_config SET school_name = @p_school_name"
            ' setDbParameter returns a command, and the result is reassigned to pCmd, so
            ' ExecuteNonQuery runs on whatever it hands back.
            pCmd = setDbParameter(pCmd, "p_school_name", pSchoolName)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Non-et7 failures propagate without wrapping here, unlike in the getters, so callers
            ' may receive raw OleDb exceptions from this method.
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 外観設定コードを設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pAppCode">外観設定コード</param>
    Public Shared Sub setAppearanceCode(ByVal pConn As OleDb.OleDbConnection, ByVal pAppCode As Integer)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' pAppCode becomes the code that getCurrentAppear later passes to AppearItem.getData.
            ' Nothing in this method checks that such an appearance exists.
            pCmd.CommandText = "UPDATE m_config SET app_code = @p_app_code "
            pCmd = setDbParameter(pCmd, "p_app_code", pAppCode)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' さらメモの使用設定を取得する
    ''' </summary>
    Public Shared Function isUsingDpen(ByVal pConn As OleDb.OleDbConnection) As Boolean
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing

        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            'デジタルペン機能を使用するかどうかの設定を取得する処理については
            'default.mdb内のm_config以外に設定すると、正常取得できないためここではデフォルト生徒を見ない
            If pConn.DataSource = getDefaultMdbPath() Then
                ' Reusing pConn avoids opening a second connection to the same file. The Finally
                ' block repeats the same DataSource test, so it does not close this connection,
                ' which the caller owns.
                pMasterConn = pConn
            Else
                ' ConnectToMDB receives the still-Nothing variable, and its return value is kept.
                ' The fresh connection belongs to this method and is closed in Finally.
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT using_pen_device FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' Only a stored 1, which is USING_PEN_STATUS.Use, yields True. A 0, any other
                ' number, or the fallback 0 yields False.
                Return (getDataFromDataReader(pRes, "using_pen_device", False, 0) = USING_PEN_STATUS.Use)
            Else
                ' Error 189 covers both an empty m_config in the default database and wrapped
                ' failures below.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 189, False, _
                                       "デジタルペン使用設定情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 189, False, _
                                   "デジタルペン使用設定情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' Repeats the opening test against getDefaultMdbPath, so the connection is closed
            ' exactly when this method opened it.
            If pConn.DataSource <> getDefaultMdbPath() Then
                DisconnectMDB(pMasterConn)
            End If
        End Try
    End Function

    ''' <summary>
    ''' さらメモの使用設定を保存する
    ''' </summary>
    ''' <param name="isUsing">使用するかどうか</param>
    Public Shared Sub saveUsingDpen(ByVal pConn As OleDb.OleDbConnection, ByVal isUsing As Boolean)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        ' The Boolean is converted through USING_PEN_STATUS into 1 or 0, the same numbers that
        ' isUsingDpen compares against.
        Dim setValue As USING_PEN_STATUS = USING_PEN_STATUS.NotUse
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            'デジタルペン機能を利用するかどうかの設定を取得する処理については
            'default.mdb内のm_config以外に設定すると、正常取得できないためここではデフォルト生徒を見ない

            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            ' This value is always written to the default database, whatever database pConn points
            ' to, so every database sees the one pen setting stored there.
            pCmd.CommandText = "UPDATE m_config SET using_pen_device = @p_using_pen_device "
            If isUsing Then
                setValue = USING_PEN_STATUS.Use
            Else
                setValue = USING_PEN_STATUS.NotUse
            End If
            pCmd = setDbParameter(pCmd, "p_using_pen_device", CInt(setValue))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 199 is also used by saveShowChildModeButton, so the number alone does not tell
            ' which setting failed to save.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 199, False, "環境設定の保存中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            ' Uses the same test as the opening branch, so a caller's connection that points at
            ' the default database stays open.
            If pConn.DataSource <> getDefaultMdbPath() Then
                DisconnectMDB(pMasterConn)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 生徒採点モードボタンを表示するかどうかの設定を取得する
    ''' </summary>
    Public Shared Function isShowChildModeButton(ByVal pConn As OleDb.OleDbConnection) As Boolean
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' Unlike the pen setting, this value is read from pConn's own database, so different
            ' databases can hold different values.
            pCmd.CommandText = "SELECT show_child_button FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' Only a stored 1, which is Show, yields True. Any other number, or the fallback
                ' 0, hides the button.
                Return (getDataFromDataReader(pRes, "show_child_button", False, 0) = SHOW_CHILD_MODE_BUTTON_STATUS.Show)
            Else
                ' Error 190 is used both for a missing row and for wrapped failures.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 190, False, _
                                       "生徒採点モードボタン表示設定情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 190, False, _
                                   "生徒採点モードボタン表示設定情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 生徒採点モードボタンを表示するかどうかの設定を保存する
    ''' </summary>
    ''' <param name="pconn">Accessコネクション</param>
    ''' <param name="isShow">表示するかどうか</param>
    Public Shared Sub saveShowChildModeButton(ByVal pconn As OleDb.OleDbConnection, ByVal isShow As Boolean)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim setValue As SHOW_CHILD_MODE_BUTTON_STATUS = SHOW_CHILD_MODE_BUTTON_STATUS.NotShow
        Try
            pCmd = pconn.CreateCommand
            ' The value is written to pConn's own database, which is the database that
            ' isShowChildModeButton reads.
            pCmd.CommandText = "UPDATE m_config SET show_child_button = @p_show_child_button "
            If isShow Then
                setValue = SHOW_CHILD_MODE_BUTTON_STATUS.Show
            Else
                setValue = SHOW_CHILD_MODE_BUTTON_STATUS.NotShow
            End If
            ' The Boolean is stored as 1 or 0 through SHOW_CHILD_MODE_BUTTON_STATUS, matching the
            ' comparison in isShowChildModeButton.
            pCmd = setDbParameter(pCmd, "p_show_child_button", CInt(setValue))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 199, False, "環境設定の保存中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Stores a path in mdb_path of the default database. pConn may be Nothing, and in that case a
    ''' connection to the default database is opened only for this update.
    ''' </summary>
    Public Shared Sub saveNetworkMDBpath(ByVal pConn As OleDb.OleDbConnection, path As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Try
            ' Handles a Nothing pConn before its DataSource is read; the members that cannot take
            ' Nothing skip this check.
            If pConn Is Nothing Then
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            Else
                If pConn.DataSource = getDefaultMdbPath() Then
                    pMasterConn = pConn
                Else
                    pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
                End If
            End If
            pCmd = pMasterConn.CreateCommand
            ' The column written here is mdb_path, while getMasterMDBpath and saveMasterMDBpath
            ' use master_path.
            pCmd.CommandText = "UPDATE m_config SET mdb_path = @p_mdb_path "
            pCmd = setDbParameter(pCmd, "p_mdb_path", path)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 198 wraps any non-et7 failure, including one raised while opening the default
            ' database.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 198, False, _
                                   "ネットワーク接続情報登録中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            ' Cleanup mirrors the opening branch. A connection opened for a Nothing pConn is
            ' always closed; otherwise it is closed only when its DataSource differs from pConn's,
            ' which leaves a reused caller connection open.
            If pConn Is Nothing Then
                DisconnectMDB(pMasterConn)
            Else
                If pConn.DataSource <> pMasterConn.DataSource Then
                    DisconnectMDB(pMasterConn)
                End If
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reads master_path from the default database and accepts Nothing for pConn, like
    ''' saveNetworkMDBpath. A missing row gives an empty string rather than an error.
    ''' </summary>
    Public Shared Function getMasterMDBpath(ByVal pConn As OleDb.OleDbConnection) As String
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            If pConn Is Nothing Then
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            Else
                If pConn.DataSource = getDefaultMdbPath() Then
                    pMasterConn = pConn
                Else
                    pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
                End If
            End If
            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT master_path FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' String.Empty is passed as the fallback, so callers get either a stored path or
                ' an empty string, never Nothing from this branch.
                Return getDataFromDataReader(pRes, "master_path", True, String.Empty)
            Else
                Return String.Empty
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 264 wraps non-et7 failures; the missing-row case above returns instead of
            ' throwing.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 264, False, _
                                   "親機データベース情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' A connection opened because pConn was Nothing is always closed; a reused caller
            ' connection shares pConn's DataSource and stays open.
            If pConn Is Nothing Then
                DisconnectMDB(pMasterConn)
            Else

                If pConn.DataSource <> pMasterConn.DataSource Then
                    DisconnectMDB(pMasterConn)
                End If
            End If

        End Try
    End Function

    ''' <summary>
    ''' Writes master_path in the default database, the column that getMasterMDBpath reads. pConn
    ''' may be Nothing.
    ''' </summary>
    Public Shared Sub saveMasterMDBpath(ByVal pConn As OleDb.OleDbConnection, path As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Try
            If pConn Is Nothing Then
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            Else
                If pConn.DataSource = getDefaultMdbPath() Then
                    pMasterConn = pConn
                Else
                    pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
                End If

            End If
            pCmd = pMasterConn.CreateCommand
            ' Like the other updates it has no WHERE clause, so every m_config row in the default
            ' database receives the path.
            pCmd.CommandText = "UPDATE m_config SET master_path = @p_master_path "
            pCmd = setDbParameter(pCmd, "p_master_path", path)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 265 is the saving counterpart of error 264 used by getMasterMDBpath.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 265, False, _
                                   "親機データベース情報の登録中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            ' Cleanup follows the same ownership rule as in saveNetworkMDBpath: only a connection
            ' this method opened is closed.
            If pConn Is Nothing Then
                DisconnectMDB(pMasterConn)
            Else
                If pConn.DataSource <> pMasterConn.DataSource Then
                    DisconnectMDB(pMasterConn)
                End If
            End If

        End Try
    End Sub


    ''' <summary>
    ''' PDF出力時に印刷日付を挿入するかどうかの設定を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>設定値</returns>
    Public Shared Function getPrintDate(ByVal pConn As OleDb.OleDbConnection) As clsConfig.PRINT_DATE_DIV
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' Reads from pConn's own database, not the default one.
            pCmd.CommandText = "SELECT print_date_div FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' The integer is returned as PRINT_DATE_DIV without a range check, so a stored
                ' number outside 0 and 1 comes back as an undefined enum value.
                Return getDataFromDataReader(pRes, "print_date_div", False, 0)
            Else
                ' Error 280 is shared with the wrapped failure below; getPrintLogo uses 282 for
                ' the same situation.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 280, False, _
                                       "環境設定情報からのデータ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 280, False, _
                                   "環境設定情報からのデータ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' PDF出力時に印刷日付を挿入するかどうかの設定を保持する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pPrintDateDiv">保持する値</param>
    Public Shared Sub setPrintDate(ByVal pConn As OleDb.OleDbConnection, ByVal pPrintDateDiv As clsConfig.PRINT_DATE_DIV)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET print_date_div = @p_print_date_div "
            ' CInt turns the enum into the integer 0 or 1 that getPrintDate reads back.
            pCmd = setDbParameter(pCmd, "p_print_date_div", CInt(pPrintDateDiv))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 281 is the saving counterpart of error 280.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 281, False, _
                                   "環境設定情報へのデータ保存時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' PDF出力時のロゴ表示設定を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>設定値</returns>
    Public Shared Function getPrintLogo(ByVal pConn As OleDb.OleDbConnection) As clsConfig.PRINT_LOGO_DIV
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' Reads from pConn's own database, the same one setPrintLogo writes.
            pCmd.CommandText = "SELECT print_logo_div FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read = True Then
                ' The fallback 0 is PRINT_LOGO_DIV.None, so no logo or school name is selected
                ' when the value is not available.
                Return getDataFromDataReader(pRes, "print_logo_div", False, 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 282, False, _
                                       "環境設定情報からのデータ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 282, False, _
                                   "環境設定情報からのデータ取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' PDF出力時のロゴ表示設定を保持する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pPrintLogoDiv">保持する値</param>
    Public Shared Sub setPrintLogo(ByVal pConn As OleDb.OleDbConnection, ByVal pPrintLogoDiv As clsConfig.PRINT_LOGO_DIV)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET print_logo_div = @p_print_logo_div "
            ' CInt stores 0, 1 or 2 as listed in PRINT_LOGO_DIV.
            pCmd = setDbParameter(pCmd, "p_print_logo_div", CInt(pPrintLogoDiv))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 283 is the saving counterpart of error 282.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 283, False, _
                                   "環境設定情報へのデータ保存時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' PDF印刷時に使用するプログラムを取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>取得設定</returns>
    Public Shared Function getPrintProgramDiv(ByVal pConn As OleDb.OleDbConnection, ByVal pOutputMode As PDF_OUTPUT_MODE) As PRINT_PROGRAM_DIV
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            ' The print programs are a per-machine choice kept in the default database, so a pConn
            ' for any other database triggers a separate connection.
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            ' Both columns come back in one query; pOutputMode only decides which one is returned.
            pCmd.CommandText = "SELECT preview_program_div,print_program_div FROM m_config "
            pRes = pCmd.ExecuteReader()

            If pRes.Read Then
                ' Preview selects preview_program_div; Print, or any other mode value, selects
                ' print_program_div.
                If pOutputMode = PDF_OUTPUT_MODE.Preview Then
                    Return getDataFromDataReader(pRes, "preview_program_div", False, 0)
                Else
                    Return getDataFromDataReader(pRes, "print_program_div", False, 0)
                End If
            Else
                ' Error 314 covers both an empty m_config and wrapped failures.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 314, False, _
                                       "印刷設定データの取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 314, False, _
                                   "印刷設定データの取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' Closes the connection only when its DataSource differs from pConn's, so a reused
            ' caller connection stays open.
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try
    End Function

    ''' <summary>
    ''' PDF印刷時、プレビューおよび印刷の際に使用するプログラムを設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pPreview">プレビューの時に使うもの</param>
    ''' <param name="pPrint">即時印刷の時に使うもの</param>
    Public Shared Sub setPrintProgramDiv(ByVal pConn As OleDb.OleDbConnection, ByVal pPreview As PRINT_PROGRAM_DIV, ByVal pPrint As PRINT_PROGRAM_DIV)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            ' The preview and print programs are written in one statement, so they always change
            ' together, and a caller wanting to change one must pass the current value of the
            ' other.
            pCmd.CommandText = "UPDATE m_config SET preview_program_div = @p_preview_program_div,print_program_div = @p_print_program_div "
            ' Parameters are added in the order of their placeholders in the SQL. OleDb binds
            ' text-command parameters by position, so this order must be kept.
            pCmd = setDbParameter(pCmd, "p_preview_program_div", CInt(pPreview))
            pCmd = setDbParameter(pCmd, "p_print_program_div", CInt(pPrint))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 315 is the saving counterpart of error 314.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 315, False, _
                                   "印刷設定データの更新時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reader系ソフトで、印刷時にフォントを埋め込まないために使用するWindowsフォントのurlを取得する
    ''' </summary>
    ''' <param name="pName">フォント名</param>
    ''' <returns>フォントパス</returns>
    Public Shared Function getFontPath(ByVal pName As String) As String
        ' Needs no database; the candidate path is built from the windir environment variable.
        Dim pTargetName As String = String.Empty
        Dim pInfo As System.IO.FileInfo = Nothing
        Try
            ' pName is appended unchanged, so it must include the file extension: for pName x.ttf
            ' the candidate is the Fonts folder under windir followed by x.ttf.
            pTargetName = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & pName
            pInfo = New System.IO.FileInfo(pTargetName)
            ' Only an existing file is returned, as its full path. A missing font raises error 318
            ' with the tried path appended to the message.
            If pInfo.Exists Then
                Return pInfo.FullName
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 318, False, _
                                       "Windowsフォントフォルダの取得に失敗しました。" & pTargetName, MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Other failures, such as an argument that FileInfo rejects, are wrapped with the same
            ' code 318 and message, including the path tried.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 318, False, _
                                   "Windowsフォントフォルダの取得に失敗しました。" & pTargetName, MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            ' The FileInfo is handed to DestroyObject and the result is assigned back on every
            ' path, including after a Return.
            pInfo = DestroyObject(pInfo)
        End Try
    End Function

    ''' <summary>
    ''' 成績表示範囲を取得する
    ''' </summary>
    ''' <param name="pConn">OLEBBコネクション</param>
    ''' <returns>成績表示範囲に応じた型変数</returns>
    ''' <remarks>範囲表示 : Null </remarks>
    ''' <remarks>ヶ月遡り : Integer </remarks>
    ''' <remarks>日付指定 : Date</remarks>
    Public Shared Function getShowResultDiv(ByVal pConn As OleDb.OleDbConnection) As Object
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing

        Try
            pCmd = pConn.CreateCommand
            ' All three columns are read at once; show_result_div decides which of the other two,
            ' if any, is returned.
            pCmd.CommandText = "SELECT show_result_div,show_result_months,show_result_date FROM m_config"

            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' Dispatches on the raw stored number: 0 returns Nothing, meaning no range limit,
                ' 1 returns the month count, and 2 returns the start date.
                Select Case getDataFromDataReader(pRes, "show_result_div", False, 0)
                    Case 0
                        Return Nothing
                    Case 1
                        ' When getDataFromDataReader falls back, the month count becomes 1.
                        Return getDataFromDataReader(pRes, "show_result_months", True, 1)
                    Case 2
                        ' The date fallback is computed at call time as one month before today.
                        Return getDataFromDataReader(pRes, "show_result_date", True, Date.Today.AddMonths(-1))
                    Case Else
                        ' Error 340 is the same number that setShowResultDiv uses for an
                        ' unrecognised argument type.
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 340, False, _
                                               "判定不能な成績表示設定を検出しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
                End Select
            Else
                ' Error 339 covers both an empty m_config and wrapped failures.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 339, False, _
                                       "成績表示設定情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 339, False, _
                                   "成績表示設定情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 成績表示範囲を設定する
    ''' </summary>
    ''' <param name="pConn">OLEBBコネクション</param>
    ''' <param name="pValue">成績表示範囲に応じた型変数</param>
    ''' <remarks>範囲表示 : Null </remarks>
    ''' <remarks>ヶ月遡り : Integer </remarks>
    ''' <remarks>日付指定 : Date</remarks>
    Public Shared Sub setShowResultDiv(ByVal pConn As OleDb.OleDbConnection, ByVal pValue As Object)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pSBQuery As System.Text.StringBuilder = Nothing

        ' The runtime type of pValue selects the mode: Nothing means All, a boxed Integer means
        ' Months and a Date means Dates. Any other type, such as a Long or a String, raises error
        ' 340 before the database is touched.
        Dim pDiv As SHOW_RESULT_DIV = SHOW_RESULT_DIV.All
        Try
            If pValue Is Nothing Then
                pDiv = SHOW_RESULT_DIV.All
            ElseIf TypeOf (pValue) Is Integer Then
                pDiv = SHOW_RESULT_DIV.Months
            ElseIf TypeOf (pValue) Is Date Then
                pDiv = SHOW_RESULT_DIV.Dates
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 340, False, _
                                       "判定不能な成績表示設定を検出しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If

            ' The div parameter is added first because its placeholder comes first in the SQL, and
            ' OleDb binds parameters by order rather than by name.
            pCmd = pConn.CreateCommand
            pCmd = setDbParameter(pCmd, "p_show_result_div", CInt(pDiv))
            pSBQuery = New System.Text.StringBuilder
            pSBQuery.Append("UPDATE m_config SET show_result_div = @p_show_result_div")
            Select Case pDiv
                ' For All only show_result_div changes; the stored month count and date are kept,
                ' so switching back later finds the earlier values.
                Case SHOW_RESULT_DIV.All
                    'すべて表示の場合には何もしない。
                Case SHOW_RESULT_DIV.Months
                    ' Only the column for the chosen mode is updated, so an existing
                    ' show_result_date stays in place when switching to Months.
                    pSBQuery.Append(",show_result_months = @p_show_result_months")
                    pCmd = setDbParameter(pCmd, "p_show_result_months", CInt(pValue))
                Case SHOW_RESULT_DIV.Dates
                    pSBQuery.Append(",show_result_date = @p_show_result_date")
                    ' CDate on a boxed Date only unboxes it; the Dates mode was chosen by the
                    ' TypeOf test above.
                    pCmd = setDbParameter(pCmd, "p_show_result_date", CDate(pValue))
            End Select
            ' CommandText is assigned only after the query is complete; the parameters were
            ' attached earlier in placeholder order.
            pCmd.CommandText = pSBQuery.ToString
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 341 wraps database failures; an unsupported type has already raised 340 above.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 341, False, _
                                   "成績表示設定情報の設定時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 成績の表示開始日を取得する
    ''' </summary>
    ''' <param name="pConn">OLEBBコネクション</param>
    ''' <returns>表示開始日</returns>
    Public Shared Function getShowResultFrom(ByVal pConn As OleDb.OleDbConnection) As Date
        Dim pValue As Object = Nothing
        Try
            ' Reuses getShowResultDiv, so its errors 339 and 340 reach the caller unchanged
            ' through the et7 catch.
            pValue = getShowResultDiv(pConn)
            If pValue Is Nothing Then
                ' Returning Nothing from a function typed as Date yields the default Date value,
                ' the minimum date, for the All mode.
                Return Nothing
            ElseIf TypeOf (pValue) Is Integer Then
                ' Counts back whole months from today with the time part dropped. For a stored 3
                ' the result is three months before today, and AddMonths clamps the day, so a
                ' start on the 31st lands on the last day of a shorter month.
                Return Now.Date.AddMonths(-1 * CInt(pValue))
            ElseIf TypeOf (pValue) Is Date Then
                ' A fixed start date is returned as stored, time part included.
                Return CDate(pValue)
            Else
                ' Only reached if getShowResultDiv returns a type other than Nothing, Integer or
                ' Date. Error 342 is also used for the wrapped failure below.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 342, False, _
                                           "判定不能な成績表示設定を検出しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 342, False, _
                                   "判定不能な成績表示設定を検出しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        End Try
    End Function

    ''' <summary>
    ''' 生徒情報を印刷するかどうかを返す
    ''' </summary>
    ''' <param name="pConn">OLEBBコネクション</param>
    ''' <returns>印刷する時True,それ以外False</returns>
    Public Shared Function getIsPrintSt(ByVal pConn As OleDb.OleDbConnection) As Boolean

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing

        Try
            pCmd = pConn.CreateCommand
            ' Reads from pConn's own database.
            pCmd.CommandText = "SELECT print_st_div FROM m_config "

            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' Only the value 1 counts as printing, and the fallback is also 1, so an unset
                ' value means print.
                Return getDataFromDataReader(pRes, "print_st_div", True, 1) = 1
            Else
                ' An empty m_config is treated as error 358, the same code used for wrapped
                ' failures.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 358, False, _
                                       "生徒印刷設定情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 358, False, _
                                   "生徒印刷設定情報の取得時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 生徒情報を印刷するかどうかを設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="value">印刷するかどうか</param>
    Public Shared Sub setIsPrintSt(ByVal pConn As OleDb.OleDbConnection, ByVal value As Integer)

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET print_st_div = @p_print_st_div"
            ' The integer is stored without a check. getIsPrintSt treats any value other than 1 as
            ' not printing, so a stored 2 turns printing off.
            pCmd = setDbParameter(pCmd, "p_print_st_div", value)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Error 359 is the saving counterpart of error 358.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 359, False, _
                                   "生徒印刷設定情報の保存時にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 正答率を表示するかどうかの設定を取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>表示の有無</returns>
    Public Shared Function getIsShowCorrectRate(ByVal pConn As OleDb.OleDbConnection) As clsConfig.SHOW_CORRECT_RATE
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "SELECT show_correct_rate_div FROM m_config "

            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' Returned as SHOW_CORRECT_RATE without a range check; the fallback 1 is Show.
                Return getDataFromDataReader(pRes, "show_correct_rate_div", True, 1)
            Else
                'データが存在しない場合はデフォルト値として表示するを返し処理を継続
                Return SHOW_CORRECT_RATE.Show
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 363, False, _
                                   "正答率表示設定情報の取得中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' 正答率を表示するかどうかの設定を設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pValue">表示の有無</param>
    Public Shared Sub setIsShowCorrectRate(ByVal pConn As OleDb.OleDbConnection, ByVal pValue As clsConfig.SHOW_CORRECT_RATE)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET show_correct_rate_div = @p_show_correct_rate_div"
            ' The enum is passed to setDbParameter without the CInt conversion used by the other
            ' setters.
            pCmd = setDbParameter(pCmd, "p_show_correct_rate_div", pValue)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 364, False, _
                                   "正答率表示設定情報の保存中にエラーが発生しました。", MessageBoxIcon.Hand, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' プリントデータ保存フォルダパスを取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>プリントデータ保存フォルダパス</returns>
    Public Shared Function getLsdtPath(ByVal pConn As OleDb.OleDbConnection) As String
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        ' The result is kept in a variable so that the emptiness test below can reject a blank
        ' path before returning it.
        Dim result As String = String.Empty
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT lsdt_path FROM m_config"

            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' lsdt_path lives only in the default database, so all databases share one
                ' print-data folder.
                result = getDataFromDataReader(pRes, "lsdt_path", True, String.Empty)
                ' An empty path raises 366 and a missing row raises 367, so callers always receive
                ' a non-empty string or an exception. The method does not check whether the folder
                ' exists.
                If result = String.Empty Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 366, False, _
                                           "プリントデータ保存フォルダが見つかりません。プリントデータ保存フォルダをご確認ください。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
                Else
                    Return result
                End If
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 367, False, _
                                       "プリントデータ保存フォルダが見つかりません。プリントデータ保存フォルダをご確認ください。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            ' Non-et7 failures, including connection errors, are rethrown without wrapping.
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' Only a connection opened by this method is closed; a reused caller connection shares
            ' pConn's DataSource.
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If

        End Try
    End Function

    ''' <summary>
    ''' プリントデータ保存パスを設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pPath">プリントデータ保存フォルダパス</param>
    Public Shared Sub setLsdtPath(ByVal pConn As OleDb.OleDbConnection, ByVal pPath As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            ' The path is stored without checking that it is non-empty, but getLsdtPath later
            ' refuses an empty stored value with error 366.
            pCmd.CommandText = "UPDATE m_config SET lsdt_path = @p_lsdt_path"
            pCmd = setDbParameter(pCmd, "p_lsdt_path", pPath)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)

            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' etr資料フォルダパスを取得する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <returns>etr資料フォルダパス</returns>
    Public Shared Function getEtrMaterialPath(ByVal pConn As OleDb.OleDbConnection) As String
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim result As String = String.Empty
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            ' material_path is kept only in the default database, in the same way as lsdt_path.
            pCmd.CommandText = "SELECT material_path FROM m_config"

            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                result = getDataFromDataReader(pRes, "material_path", True, String.Empty)
                ' An empty value raises 368 and a missing row raises 369; both show the same
                ' message, so only the number tells the two cases apart.
                If result = String.Empty Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 368, False, _
                                           "focus資料フォルダが見つかりません。focus資料フォルダをご確認ください。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
                Else
                    Return result
                End If
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 369, False, _
                                       "focus資料フォルダが見つかりません。focus資料フォルダをご確認ください。", MessageBoxIcon.Hand, MessageBoxButtons.OK, Nothing)
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If

        End Try
    End Function

    ''' <summary>
    ''' etr資料フォルダパスを設定する
    ''' </summary>
    ''' <param name="pConn">OLEDBコネクション</param>
    ''' <param name="pPath">etr資料フォルダパス</param>
    Public Shared Sub setEtrMaterialPath(ByVal pConn As OleDb.OleDbConnection, ByVal pPath As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            ' No validation happens here; getEtrMaterialPath rejects an empty value when it is
            ' read back.
            pCmd.CommandText = "UPDATE m_config SET material_path = @p_material_path"
            pCmd = setDbParameter(pCmd, "p_material_path", pPath)
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads rec_report_sum_div from the default database. A missing row, or any exception raised
    ''' inside the Try, whether et7 or not, yields Pages instead of an error.
    ''' </summary>
    Public Shared Function getRecPrintDiv(ByVal pConn As System.Data.OleDb.OleDbConnection) As clsConfig.REC_PRINT_DIV

        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try

            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT rec_report_sum_div FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' The fallback 1 equals REC_PRINT_DIV.Pages, the same result as a missing row.
                Return getDataFromDataReader(pRes, "rec_report_sum_div", True, 1)
            Else
                Return REC_PRINT_DIV.Pages
            End If
        Catch oEt7Ex As et7Exception
            'デフォルトページを返す
            Return REC_PRINT_DIV.Pages

        Catch ex As Exception
            'デフォルトページを返す
            Return REC_PRINT_DIV.Pages
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' Only a connection opened by this method is closed.
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes the grouping to the default database, the one getRecPrintDiv reads.
    ''' </summary>
    Public Shared Sub setRecPrintDiv(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pValue As clsConfig.REC_PRINT_DIV)
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET rec_report_sum_div = @p_rec_report_sum_div"
            ' CInt stores Questions as 0 and Pages as 1.
            pCmd = setDbParameter(pCmd, "p_rec_report_sum_div", CInt(pValue))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally

            DestroyDB(Nothing, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If

        End Try
    End Sub


    ''' <summary>
    ''' Returns the stored default output for the print form chosen by pMode. A missing row, or any
    ''' exception raised inside the Try, yields QuestionOnly.
    ''' </summary>
    Public Shared Function getBatchPrintDiv(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pMode As clsConfig.MULTI_PRINT_FORM_DIV) As clsConfig.BATCH_PRINT_DIV
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT multi_print_div,batch_print_div FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' pMode only chooses the column; both columns are fetched by the query above.
                If pMode = MULTI_PRINT_FORM_DIV.MultiPrint Then
                    ' The fallback 0 is QuestionOnly, matching the result for a missing row or a
                    ' failure.
                    Return getDataFromDataReader(pRes, "multi_print_div", True, 0)
                Else
                    Return getDataFromDataReader(pRes, "batch_print_div", True, 0)
                End If
            Else
                Return BATCH_PRINT_DIV.QuestionOnly
            End If
        Catch oEt7Ex As et7Exception
            'デフォルトページを返す
            Return BATCH_PRINT_DIV.QuestionOnly

        Catch ex As Exception
            'デフォルトページを返す
            Return BATCH_PRINT_DIV.QuestionOnly
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            ' Only a connection opened by this method is closed.
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Function


    ''' <summary>
    ''' Writes one default output value into the column chosen by pMode, in the default database.
    ''' </summary>
    Public Shared Sub setBatchPrintDiv(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pMode As clsConfig.MULTI_PRINT_FORM_DIV, ByVal pValue As clsConfig.BATCH_PRINT_DIV)
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            ' Both statements use the same placeholder, @p_value, so one parameter serves either
            ' column.
            If pMode = MULTI_PRINT_FORM_DIV.MultiPrint Then
                pCmd.CommandText = "UPDATE m_config SET multi_print_div = @p_value"
            Else
                pCmd.CommandText = "UPDATE m_config SET batch_print_div = @p_value"
            End If
            ' CInt stores QuestionOnly, AnswerOnly and Both as 0, 1 and 2.
            pCmd = setDbParameter(pCmd, "p_value", CInt(pValue))
            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally

            DestroyDB(Nothing, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reads the notice flag for the multi-print form from the default database.
    ''' </summary>
    Public Shared Function getIsNoticeMultiprint(ByVal pConn As System.Data.OleDb.OleDbConnection) As Boolean
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT is_notice_multiprint FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' Only 1 means notify. The fallback 1 and the missing-row result are both True, so
                ' notices are on by default.
                Return getDataFromDataReader(pRes, "is_notice_multiprint", True, 1) = 1
            Else
                Return True
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Function

    Public Shared Sub setIsNoticeMultiprint(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pValue As Boolean)
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET is_notice_multiprint = @p_is_notice_multiprint"
            ' Stored as 1 or 0, so that the comparison with 1 in getIsNoticeMultiprint reads it
            ' back.
            If pValue Then
                pCmd = setDbParameter(pCmd, "p_is_notice_multiprint", 1)
            Else
                pCmd = setDbParameter(pCmd, "p_is_notice_multiprint", 0)
            End If

            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)

            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the grid flag from the default database, using the same 1-means-True convention as the
    ''' notice flag.
    ''' </summary>
    Public Shared Function getIsShowGrid(ByVal pConn As System.Data.OleDb.OleDbConnection) As Boolean

        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If
            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "SELECT is_show_grid FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' The fallback 1 and a missing row both give True, so the grid is shown unless a 0
                ' has been stored.
                Return getDataFromDataReader(pRes, "is_show_grid", True, 1) = 1
            Else
                Return True
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Function

    Public Shared Sub setIsShowGrid(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pValue As Boolean)
        Dim pMasterConn As System.Data.OleDb.OleDbConnection = Nothing

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            If pConn.DataSource = getDefaultMdbPath() Then
                pMasterConn = pConn
            Else
                pMasterConn = ConnectToMDB(pMasterConn, getDefaultMdbPath)
            End If

            pCmd = pMasterConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET is_show_grid = @p_is_show_grid"
            ' True is stored as 1 and False as 0, matching getIsShowGrid.
            If pValue Then
                pCmd = setDbParameter(pCmd, "p_is_show_grid", 1)
            Else
                pCmd = setDbParameter(pCmd, "p_is_show_grid", 0)

            End If

            pCmd.ExecuteNonQuery()

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
            If pConn.DataSource <> pMasterConn.DataSource Then
                DisconnectMDB(pMasterConn)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 学習記録シートボタンを表示するかを取得する。
    ''' </summary>
    ''' <remarks>ユーザーからの設定は無くなりましたが、後方互換性を保つために残しております。</remarks>
    Public Shared Function getIsShowLearningRec(ByVal pConn As System.Data.OleDb.OleDbConnection) As Boolean
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            ' Reads from pConn's own database rather than the default one.
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "SELECT is_show_learning FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' The fallback here is the Boolean False rather than a number, and a missing row
                ' also gives False.
                Return getDataFromDataReader(pRes, "is_show_learning", True, False)
            Else
                Return False
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 学習記録シートボタンを表示するかを設定する。
    ''' </summary>
    Public Shared Sub setIsShowLearningRec(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pIsShow As Boolean)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET is_show_learning = @p_is_show_learning"
            ' pIsShow is passed as a Boolean, unlike the 1 and 0 integers used for the grid and
            ' notice flags.
            pCmd = setDbParameter(pCmd, "p_is_show_learning", pIsShow)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' ログイン画面背景指定を取得する
    ''' </summary>
    Public Shared Function getLoginBackGround(ByVal pConn As System.Data.OleDb.OleDbConnection) As String
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing

        Try
            pCmd = pConn.CreateCommand
            ' Reads from pConn's own database.
            pCmd.CommandText = "SELECT login_background FROM m_config"
            pRes = pCmd.ExecuteReader

            If pRes.Read Then
                ' The column is read three times from the same row. A path is returned only when
                ' it is non-empty and the file exists at the moment of the call; otherwise an
                ' empty string is returned.
                If getDataFromDataReader(pRes, "login_background", True, String.Empty) <> String.Empty Then
                    ' The existence check uses IO.File.Exists, so a path to a folder, or to an
                    ' image that has been moved, also gives an empty string.
                    If IO.File.Exists(getDataFromDataReader(pRes, "login_background", True, String.Empty)) Then
                        Return getDataFromDataReader(pRes, "login_background", True, String.Empty)
                    Else
                        Return String.Empty
                    End If
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally

            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' ログイン画面背景指定を設定する
    ''' </summary>
    Public Shared Sub setLoginBackGround(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pPath As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET login_background = @p_login_background"
            ' The path is saved without checking the file; getLoginBackGround performs that check
            ' when the value is read.
            pCmd = setDbParameter(pCmd, "p_login_background", pPath)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ログイン画面学校名設定を取得する
    ''' </summary>
    Public Shared Function getLoginSchoolName(ByVal pConn As System.Data.OleDb.OleDbConnection) As String
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            ' This column is separate from school_name, which is read by getSchoolName. Here a
            ' missing row gives an empty string instead of an error.
            pCmd.CommandText = "SELECT login_school_name FROM m_config"
            pRes = pCmd.ExecuteReader

            If pRes.Read Then
                Return getDataFromDataReader(pRes, "login_school_name", True, String.Empty)
            Else
                Return String.Empty
            End If
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try


    End Function

    ''' <summary>
    ''' ログイン画面学校名設定を設定する
    ''' </summary>
    Public Shared Sub setLoginSchoolName(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pName As String)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET login_school_name = @p_login_school_name"
            ' Only login_school_name is updated; school_name, written by setSchoolName, is left
            ' unchanged.
            pCmd = setDbParameter(pCmd, "p_login_school_name", pName)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the page-count setting from pConn's own database.
    ''' </summary>
    Public Shared Function getWarningPrintPages(ByVal pConn As OleDb.OleDbConnection) As Integer

        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim pRes As System.Data.OleDb.OleDbDataReader = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "SELECT warning_print_pages FROM m_config"
            pRes = pCmd.ExecuteReader
            If pRes.Read Then
                ' The column's fallback is 0, while an empty table returns 500 below, so a row
                ' with no usable value and no row at all give different results.
                Return getDataFromDataReader(pRes, "warning_print_pages", False, 0)
            Else
                ' 500 is returned only when m_config has no row.
                Return 500
            End If

        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(pRes, pCmd, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Any integer is stored, including 0 or a negative number; no range is enforced here.
    ''' </summary>
    Public Shared Sub setWarningPrintPages(ByVal pConn As System.Data.OleDb.OleDbConnection, ByVal pValue As Integer)
        Dim pCmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            pCmd = pConn.CreateCommand
            pCmd.CommandText = "UPDATE m_config SET warning_print_pages = @p_warning_print_pages"
            ' pValue is already an Integer, so it is passed through without a conversion.
            pCmd = setDbParameter(pCmd, "p_warning_print_pages", pValue)
            pCmd.ExecuteNonQuery()
        Catch oEt7Ex As et7Exception
            Throw oEt7Ex

        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, pCmd, Nothing)
        End Try
    End Sub
End Class
End Namespace
