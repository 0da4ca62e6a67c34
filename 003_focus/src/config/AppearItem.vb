' Holds one row of the m_appearance table and moves it between the database and the application
' through OleDb. The shared readers run a SELECT and hand each row to getDataFromDR to build an
' instance; they return one item, a list, or single fields. updateData writes an instance back
' inside one transaction. getLogoPath and getRankImagePath read only the appearance row whose
' app_code matches the one in m_config, so they follow the current configuration rather than a
' code passed in. Each method that opens a command releases it through DestroyDB in its Finally
' block, and every method rethrows et7Exception unchanged.
Imports focus.modPublic
Imports System.Data.OleDb

Namespace config
Public Class AppearItem

#Region " コンストラクタ "

    ''' <summary>
    ''' Every field starts at -1 or an empty string, so an instance made here holds no data until
    ''' getDataFromDR or the setters fill it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " プロパティ・フィールド "

    ' アプリ識別コード
    Private vAppCode As Integer = -1
    ''' <summary>
    ''' -1 marks an instance whose code was never loaded. updateData puts this value in its WHERE
    ''' clause, so an unloaded item changes no row in the second statement unless a row with
    ''' app_code -1 exists.
    ''' </summary>
    Public Property AppCode() As Integer
        Get
            Return vAppCode
        End Get
        Set(ByVal Value As Integer)
            vAppCode = Value
        End Set
    End Property

    ' アプリ名
    Private vAppName As String = String.Empty
    ''' <summary>
    ''' Filled from the name column by getDataFromDR, but updateData never writes it back.
    ''' </summary>
    Public Property AppName() As String
        Get
            Return vAppName
        End Get
        Set(ByVal Value As String)
            vAppName = Value
        End Set
    End Property

    ' ロゴパス（スクリーン）
    Private vLogoPathScreen As String = String.Empty
    ''' <summary>
    ''' The three logo paths are written by updateData's first statement, which has no WHERE clause
    ''' and so sets them on every row of m_appearance.
    ''' </summary>
    Public Property LogoPathScreen() As String
        Get
            Return vLogoPathScreen
        End Get
        Set(ByVal Value As String)
            vLogoPathScreen = Value
        End Set
    End Property

    ' ロゴパス（プリント）
    Private vLogoPathPrint As String = String.Empty
    Public Property LogoPathPrint() As String
        Get
            Return vLogoPathPrint
        End Get
        Set(ByVal Value As String)
            vLogoPathPrint = Value
        End Set
    End Property

    ' ロゴパス（PDF印刷）
    Private vLogoPathPDF As String = String.Empty
    Public Property LogoPathPDF() As String
        Get
            Return vLogoPathPDF
        End Get
        Set(ByVal Value As String)
            vLogoPathPDF = Value
        End Set
    End Property

    ' パーフェクトコメント
    Private vCommentPerfect As String = String.Empty
    ''' <summary>
    ''' Comment, sound and image come in four groups (perfect, passed, rejected, learning). Each is
    ''' a string column that is read and written one to one and starts as an empty string.
    ''' </summary>
    Public Property CommentPerfect() As String
        Get
            Return vCommentPerfect
        End Get
        Set(ByVal Value As String)
            vCommentPerfect = Value
        End Set
    End Property

    ' パーフェクトサウンド
    Private vSoundPerfect As String = String.Empty
    Public Property SoundPerfect() As String
        Get
            Return vSoundPerfect
        End Get
        Set(ByVal Value As String)
            vSoundPerfect = Value
        End Set
    End Property


    ' パーフェクトイメージ
    Private vImagePerfect As String = String.Empty
    Public Property ImagePerfect() As String
        Get
            Return vImagePerfect
        End Get
        Set(ByVal Value As String)
            vImagePerfect = Value
        End Set
    End Property

    ' 合格コメント
    Private vCommentPassed As String = String.Empty
    Public Property CommentPassed() As String
        Get
            Return vCommentPassed
        End Get
        Set(ByVal Value As String)
            vCommentPassed = Value
        End Set
    End Property

    ' 合格サウンド
    Private vSoundPassed As String = String.Empty
    Public Property SoundPassed() As String
        Get
            Return vSoundPassed
        End Get
        Set(ByVal Value As String)
            vSoundPassed = Value
        End Set
    End Property

    ' 合格イメージ
    Private vImagePassed As String = String.Empty
    Public Property ImagePassed() As String
        Get
            Return vImagePassed
        End Get
        Set(ByVal Value As String)
            vImagePassed = Value
        End Set
    End Property

    ' 不合格コメント
    Private vCommentRejected As String = String.Empty
    Public Property CommentRejected() As String
        Get
            Return vCommentRejected
        End Get
        Set(ByVal Value As String)
            vCommentRejected = Value
        End Set
    End Property

    ' 不合格サウンド
    Private vSoundRejected As String = String.Empty
    Public Property SoundRejected() As String
        Get
            Return vSoundRejected
        End Get
        Set(ByVal Value As String)
            vSoundRejected = Value
        End Set
    End Property

    ' 不合格イメージ
    Private vImageRejected As String = String.Empty
    Public Property ImageRejected() As String
        Get
            Return vImageRejected
        End Get
        Set(ByVal Value As String)
            vImageRejected = Value
        End Set
    End Property

    ' 学習コメント
    Private vCommentLearning As String = String.Empty
    Public Property CommentLearning() As String
        Get
            Return vCommentLearning
        End Get
        Set(ByVal Value As String)
            vCommentLearning = Value
        End Set
    End Property

    ' 学習サウンド
    Private vSoundLearning As String = String.Empty
    Public Property SoundLearning() As String
        Get
            Return vSoundLearning
        End Get
        Set(ByVal Value As String)
            vSoundLearning = Value
        End Set
    End Property

    ' 学習イメージ
    Private vImageLearning As String = String.Empty
    Public Property ImageLearning() As String
        Get
            Return vImageLearning
        End Get
        Set(ByVal Value As String)
            vImageLearning = Value
        End Set
    End Property

    ' 1位イメージ
    Private vImageRank1 As String = String.Empty
    ''' <summary>
    ''' These are the images for places 1 to 3. getRankImagePath returns the same three columns
    ''' under keys 1, 2 and 3.
    ''' </summary>
    Public Property ImageRank1() As String
        Get
            Return vImageRank1
        End Get
        Set(ByVal Value As String)
            vImageRank1 = Value
        End Set
    End Property

    ' 2位イメージ
    Private vImageRank2 As String = String.Empty
    Public Property ImageRank2() As String
        Get
            Return vImageRank2
        End Get
        Set(ByVal Value As String)
            vImageRank2 = Value
        End Set
    End Property

    ' 3位イメージ
    Private vImageRank3 As String = String.Empty
    Public Property ImageRank3() As String
        Get
            Return vImageRank3
        End Get
        Set(ByVal Value As String)
            vImageRank3 = Value
        End Set
    End Property

#End Region

#Region " getAllData(アピアランス情報取得) "

    '***************************************************************************************************
    '取得されたすべてのアピアランス情報をArrayListに詰めて返す
    '***************************************************************************************************
    Public Shared Function getAllData(ByVal pConn As OleDbConnection) As ArrayList

        Dim dbCmd As OleDbCommand = Nothing
        Dim dbDr As OleDbDataReader = Nothing
        Dim ret As ArrayList = Nothing
        Try

            ' Rows come ordered by app_code, so the list follows code order. An empty table yields
            ' an empty list rather than Nothing.
            dbCmd = pConn.CreateCommand
            dbCmd.CommandText = "SELECT * FROM m_appearance ORDER BY app_code "

            dbDr = dbCmd.ExecuteReader

            ret = New ArrayList

            While (dbDr.Read())
                ' Each row becomes a new AppearItem, built while the reader is positioned on that
                ' row.
                ret.Add(getDataFromDR(dbDr))
            End While

            Return ret

        Catch ex As et7Exception
            ' Both kinds of exception are rethrown as they are. Nothing is wrapped here, unlike
            ' getData.
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Closes the reader and command whether the loop finished or threw.
            Call DestroyDB(dbDr, dbCmd)
        End Try

    End Function

#End Region

#Region " getData(アピアランス情報取得） "

    '***************************************************************************************************
    'アピアランス情報を取得して、インスタンスに格納し返す
    '***************************************************************************************************
    Public Shared Function getData(ByVal pConn As OleDbConnection, _
                    ByVal pAppCode As Integer) As AppearItem
        Dim dbCmd As OleDbCommand = Nothing
        Dim dbDr As OleDbDataReader = Nothing
        Try
            dbCmd = pConn.CreateCommand
            ' OleDb binds parameters by the order they are added, not by name, so the one
            ' parameter added next supplies the value for this placeholder.
            dbCmd.CommandText = "SELECT * FROM m_appearance WHERE app_code = p_app_code "
            dbCmd = setDbParameter(dbCmd, "p_app_code", pAppCode)
            dbDr = dbCmd.ExecuteReader

            ' Only the first matching row is read. If app_code is unique, this is the single item
            ' for the code.
            If dbDr.Read Then
                Return getDataFromDR(dbDr)
            End If

            ' A missing code is an error, not Nothing. For example, asking for a code with no row
            ' reaches this line, and the caller gets a Critical et7Exception numbered 168, which
            ' the Catch just below passes on unchanged.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   168, _
                                   False, _
                                   "アピアランスデータの情報取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Hand, _
                                   MessageBoxButtons.OK, _
                                   Nothing)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' Any other failure, such as a connection, SQL or conversion error, is turned into the
            ' same 168 error, with the original exception passed as the last argument.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                    168, _
                                    False, _
                                    "アピアランスデータの情報取得時にエラーが発生しました。", _
                                    MessageBoxIcon.Hand, _
                                    MessageBoxButtons.OK, _
                                    ex)
        Finally
            Call DestroyDB(dbDr, dbCmd)
        End Try
    End Function

#End Region

#Region " updateData(アピアランス情報更新) "

    '***************************************************************************************************
    'インスタンスに格納された値でアピアランス情報を更新する
    '***************************************************************************************************
    Public Sub updateData(ByVal pConn As OleDbConnection)

        Dim dbCmd As OleDbCommand = Nothing
        Dim dbTran As OleDbTransaction = Nothing
        Dim sql As System.Text.StringBuilder = Nothing

        Try

            ' Both UPDATE statements share this transaction, so either both take effect at Commit
            ' or, on any exception, both are rolled back.
            dbTran = pConn.BeginTransaction
            dbCmd = pConn.CreateCommand
            ' OleDb refuses to run a command on a connection with a pending local transaction
            ' unless the command's Transaction is set to that transaction.
            dbCmd.Transaction = dbTran

            '***************************************************************************
            'ロゴの更新
            '***************************************************************************
            sql = New System.Text.StringBuilder
            sql.Append("UPDATE m_appearance SET ")
            sql.Append("logo_path_scrn = @p_logo_path_scrn, ")
            sql.Append("logo_path_print = @p_logo_path_print, ")
            sql.Append("logo_path_pdf = @p_logo_path_pdf ")

            dbCmd.CommandText = sql.ToString
            dbCmd = setDbParameter(dbCmd, "p_logo_path_scrn", LogoPathScreen)
            dbCmd = setDbParameter(dbCmd, "p_logo_path_print", LogoPathPrint)
            dbCmd = setDbParameter(dbCmd, "p_logo_path_pdf", LogoPathPDF)
            dbCmd.ExecuteNonQuery()

            ' The first command is released and a fresh one is created, so the second statement
            ' starts with an empty parameter list instead of carrying over the three logo
            ' parameters.
            Call DestroyDB(Nothing, dbCmd)

            '***************************************************************************
            'ロゴ以外の項目
            '***************************************************************************
            dbCmd = pConn.CreateCommand
            ' The setting belongs to each command, so the new command must be enlisted in the same
            ' transaction again.
            dbCmd.Transaction = dbTran

            sql = New System.Text.StringBuilder
            sql.Append("UPDATE m_appearance SET ")
            sql.Append("comment_perfect = @p_comment_perfect, ")
            sql.Append("sound_perfect = @p_sound_perfect, ")
            sql.Append("image_perfect = @p_image_perfect, ")
            sql.Append("comment_passed = @p_comment_passed, ")
            sql.Append("sound_passed = @p_sound_passed, ")
            sql.Append("image_passed = @p_image_passed, ")
            sql.Append("comment_rejected = @p_comment_rejected, ")
            sql.Append("sound_rejected = @p_sound_rejected, ")
            sql.Append("image_rejected = @p_image_rejected, ")
            sql.Append("comment_learning = @p_comment_learning, ")
            sql.Append("sound_learning = @p_sound_learning, ")
            sql.Append("image_learning = @p_image_learning, ")
            sql.Append("image_rank1 = @p_image_rank1, ")
            sql.Append("image_rank2 = @p_image_rank2, ")
            sql.Append("image_rank3 = @p_image_rank3 ")
            ' p_app_code comes last in the SQL and is added last below. This matters because OleDb
            ' matches parameters by position.
            sql.Append("WHERE app_code = @p_app_code ")

            dbCmd.CommandText = sql.ToString
            ' These calls must keep the same order as the placeholders above. Adding a column
            ' means adding its parameter at the matching position, or values land in the wrong
            ' columns.
            dbCmd = setDbParameter(dbCmd, "p_comment_perfect", CommentPerfect)
            dbCmd = setDbParameter(dbCmd, "p_sound_perfect", SoundPerfect)
            dbCmd = setDbParameter(dbCmd, "p_image_perfect", ImagePerfect)
            dbCmd = setDbParameter(dbCmd, "p_comment_passed", CommentPassed)
            dbCmd = setDbParameter(dbCmd, "p_sound_passed", SoundPassed)
            dbCmd = setDbParameter(dbCmd, "p_image_passed", ImagePassed)
            dbCmd = setDbParameter(dbCmd, "p_comment_rejected", CommentRejected)
            dbCmd = setDbParameter(dbCmd, "p_sound_rejected", SoundRejected)
            dbCmd = setDbParameter(dbCmd, "p_image_rejected", ImageRejected)
            dbCmd = setDbParameter(dbCmd, "p_comment_learning", CommentLearning)
            dbCmd = setDbParameter(dbCmd, "p_sound_learning", SoundLearning)
            dbCmd = setDbParameter(dbCmd, "p_image_learning", ImageLearning)
            dbCmd = setDbParameter(dbCmd, "p_image_rank1", ImageRank1)
            dbCmd = setDbParameter(dbCmd, "p_image_rank2", ImageRank2)
            dbCmd = setDbParameter(dbCmd, "p_image_rank3", ImageRank3)
            ' AppCode is the only value that selects the row; an item with AppCode -1 would still
            ' have changed the logos of all rows in the first statement.
            dbCmd = setDbParameter(dbCmd, "p_app_code", AppCode)

            dbCmd.ExecuteNonQuery()

            ' Commit runs only after both statements succeed. For example, if the second UPDATE
            ' throws, the logo changes from the first are rolled back as well.
            dbTran.Commit()
        Catch ex As et7Exception
            ' dbTran is Nothing only when BeginTransaction itself failed, and then there is
            ' nothing to roll back.
            If dbTran IsNot Nothing Then
                dbTran.Rollback()
            End If
            Throw ex
        Catch ex As Exception
            If dbTran IsNot Nothing Then
                dbTran.Rollback()
            End If
            Throw ex
        Finally
            ' Releases the last command and the transaction, whether it was committed or rolled
            ' back.
            Call DestroyDB(Nothing, dbCmd, dbTran)
        End Try

    End Sub

#End Region

#Region " getLogoPath(ロゴパス取得) "

    '***************************************************************************************************
    '設定情報からロゴパス情報（帳票印刷用）を取得する
    '***************************************************************************************************
    Public Shared Function getLogoPath(ByVal pConn As OleDbConnection, ByVal isPDF As Boolean) As String

        Dim dbCmd As OleDbCommand = Nothing
        Dim dbDr As OleDbDataReader = Nothing
        Dim lfi As IO.FileInfo = Nothing
        Dim ret As String = String.Empty
        Try
            'nullだった場合処理を終了する

            If pConn Is Nothing Then Return String.Empty

            dbCmd = conn.CreateCommand

            ' The join keeps only the appearance row whose app_code equals the one in m_config. If
            ' the join gives several rows, only the first one read is used.
            dbCmd.CommandText = "SELECT m_appearance.logo_path_print,m_appearance.logo_path_pdf FROM m_appearance, m_config " & _
                                "WHERE m_config.app_code = m_appearance.app_code"

            dbDr = dbCmd.ExecuteReader

            If dbDr.Read Then

                ' isPDF selects the PDF logo column, otherwise the print one. The value is trimmed
                ' so trailing spaces in the column do not spoil the file check.
                If isPDF Then
                    ret = getDataFromDataReader(dbDr, "logo_path_pdf", True, String.Empty).Trim
                Else
                    ret = getDataFromDataReader(dbDr, "logo_path_print", True, String.Empty).Trim
                End If

                If Not ret = String.Empty Then
                    'ショートカットの場合はネットのパスが取得できない
                    lfi = New IO.FileInfo(ret)
                    ' A path that names no existing file becomes an empty string, so callers get
                    ' either a path that exists at this moment or nothing. For example, a stored
                    ' path whose file was moved or deleted returns empty.
                    If Not lfi.Exists Then
                        ret = String.Empty
                    End If
                End If

                Return ret
            End If
            ' When no joined row exists, for example when m_config's code has no appearance row,
            ' the result is also an empty string rather than an error.
            Return String.Empty
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' Unexpected errors become a Critical et7Exception numbered 260.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                    260, _
                                    False, _
                                    "ロゴ情報の取得時にエラーが発生しました。", _
                                    MessageBoxIcon.Hand, _
                                    MessageBoxButtons.OK, _
                                    Nothing)
        Finally
            ' Finally runs after the early Returns above as well, so the FileInfo, reader and
            ' command are released on every path.
            lfi = DestroyObject(lfi)
            DestroyDB(dbDr, dbCmd)
        End Try

    End Function

#End Region

#Region " getRankImagePath(ランクイメージパス取得) "

    '***************************************************************************************************
    'ランク情報を取得しHashTableで返却(1=image_rank1,2=image_rank2,3=image_rank3)
    '***************************************************************************************************
    Public Shared Function getRankImagePath(ByVal pConn As OleDbConnection) As Hashtable

        Dim dbCmd As OleDbCommand = Nothing
        Dim dbDr As OleDbDataReader = Nothing
        Dim ret As Hashtable = Nothing
        Dim sql As System.Text.StringBuilder = Nothing
        Try
            dbCmd = conn.CreateCommand
            sql = New System.Text.StringBuilder
            sql.Append("SELECT m_appearance.image_rank1, ")
            sql.Append("m_appearance.image_rank2, ")
            sql.Append("m_appearance.image_rank3 ")
            sql.Append("FROM m_appearance, m_config WHERE m_config.app_code = m_appearance.app_code")
            dbCmd.CommandText = sql.ToString
            dbDr = dbCmd.ExecuteReader

            ' The table always gets keys 1, 2 and 3 as Integer values, so callers can index it
            ' without checking. Lookups must use Integer keys, because a Long 1 does not equal an
            ' Integer 1 as a Hashtable key.
            ret = New Hashtable
            If dbDr.Read Then
                ' Unlike getLogoPath, these values are not trimmed and are not checked against the
                ' file system.
                ret.Add(1, getDataFromDataReader(dbDr, "image_rank1", True, String.Empty))
                ret.Add(2, getDataFromDataReader(dbDr, "image_rank2", True, String.Empty))
                ret.Add(3, getDataFromDataReader(dbDr, "image_rank3", True, String.Empty))
            Else
            ' With no matching row, every rank maps to an empty string, so the result never lacks
            ' a key.
            ret.Add(1, String.Empty)
            ret.Add(2, String.Empty)
            ret.Add(3, String.Empty)
            End If
            Return ret
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' Exceptions are rethrown unwrapped, so callers see the raw OleDb error here rather
            ' than an et7Exception.
            Throw ex
        Finally
            Call DestroyDB(dbDr, dbCmd)
        End Try
    End Function

#End Region

#Region " getDataFromDR(データリーダーから値設定) "

    '***************************************************************************************************
    'データリーダーからインスタンスに値を設定する
    '***************************************************************************************************
    Public Shared Function getDataFromDR(ByVal pDr As OleDbDataReader) As AppearItem
        Dim ret As AppearItem = Nothing
        Try
            ' Reads only the reader's current row. The caller must already have called Read and
            ' received True.
            ret = New AppearItem

            With ret
                ' app_code is read with -1 as its last argument, the same -1 the field starts
                ' with. The other columns use an empty string.
                .AppCode = getDataFromDataReader(pDr, "app_code", False, -1)
                .AppName = getDataFromDataReader(pDr, "name", False, String.Empty)
                .LogoPathScreen = getDataFromDataReader(pDr, "logo_path_scrn", True, String.Empty)
                .LogoPathPrint = getDataFromDataReader(pDr, "logo_path_print", True, String.Empty)
                .LogoPathPDF = getDataFromDataReader(pDr, "logo_path_pdf", True, String.Empty)

                .CommentPerfect = getDataFromDataReader(pDr, "comment_perfect", True, String.Empty)
                .SoundPerfect = getDataFromDataReader(pDr, "sound_perfect", True, String.Empty)
                .ImagePerfect = getDataFromDataReader(pDr, "image_perfect", True, String.Empty)

                .CommentPassed = getDataFromDataReader(pDr, "comment_passed", True, String.Empty)
                .SoundPassed = getDataFromDataReader(pDr, "sound_passed", True, String.Empty)
                .ImagePassed = getDataFromDataReader(pDr, "image_passed", True, String.Empty)

                .CommentRejected = getDataFromDataReader(pDr, "comment_rejected", True, String.Empty)
                .SoundRejected = getDataFromDataReader(pDr, "sound_rejected", True, String.Empty)
                .ImageRejected = getDataFromDataReader(pDr, "image_rejected", True, String.Empty)

                .CommentLearning = getDataFromDataReader(pDr, "comment_learning", True, String.Empty)
                .SoundLearning = getDataFromDataReader(pDr, "sound_learning", True, String.Empty)
                .ImageLearning = getDataFromDataReader(pDr, "image_learning", True, String.Empty)

                .ImageRank1 = getDataFromDataReader(pDr, "image_rank1", True, String.Empty)
                .ImageRank2 = getDataFromDataReader(pDr, "image_rank2", True, String.Empty)
                .ImageRank3 = getDataFromDataReader(pDr, "image_rank3", True, String.Empty)

            End With

            Return ret

        Catch ex As et7Exception
            ' Exceptions go straight back to the caller, whose Finally block owns and releases the
            ' reader.
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
End Namespace
