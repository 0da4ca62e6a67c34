' Shared helpers build and run SQL on a DbConnection that the caller supplies. getRecordCount and
' executeSQL each create a command, attach the optional transaction and parameters, run it, and
' release the command through DestroyDB. The typed getters read one named column from an open
' DbDataReader. They turn DBNull into a default or an exception, and they wrap every failure in a
' message that starts with getFieldItem. An instance holds a launcher, a form, a theme and a
' connection, and getNewCommand creates commands only from that held connection once it is open.
Imports System.Data.Common
Imports drabeTia.dbItems.dbModifies

Namespace dbItems
    ''' <summary>
    ''' データアクセスに関わる基幹クラスです。
    ''' よって<c>DbConnection</c>をインスタンス変数にてもっており、
    ''' それを利用した様々なアクションを担う事が責務となっておりますが、
    ''' これら全てのアクションは<c>static</c>にて実装されており、
    ''' データアクセスを行う際は個別インスタンスを介する事なく処理を実行する事ができます。
    ''' 
    ''' MDBをクエリ発行する際に、バックスラッシュ(\)を８つ書く必要がある問題を解決しようとコレまで対応しておりますが、
    ''' 暗黙的な置き換えを行った際のミスが多いため、一旦、バックスラッシュ４つの表記を採用する事とします。
    ''' 以下、２つの選択肢より完全に後者の表現のみを採用する方を記録しておきます。
    ''' ・生SQLを書く場合はバックスラッシュ１０個で表記し、MDB_REPLACE_PATH定数で置き換える。
    ''' ・生SQLを書く場合はバックスラッシュ４つ(二重エスケープ)で表記し、置き換えは行わない。
    ''' </summary>
    Public Class dbItem
        ''' <summary>
        ''' 一覧取得系処理を行う際にLike検索を行う時に最初に指定してもらう比較文字をプロパティ定義しておきます。
        ''' </summary>
        ''' <remarks>Like比較を行う場合は以下の様に書く事ができます「${QUERY_WILD_CARD}%」。</remarks>
        Public Const QUERY_WILD_CARD = "%"

        ' 以下の定数はマスターメンテナンスを行う際に使用します。
        ''' <summary>MDBファイルの置き換え対象パス文字定数</summary>
        Public Const MDB_REPLACE_PATH = "***DB_PATH***"
        ''' <summary>MDBファイルの置き換え対象パスワード文字定数</summary>
        Public Const MDB_REPLACE_PASS = "***DB_PASS***"
        ''' <summary>
        ''' This is a placeholder token like the two above, but getMDBconnectionPhrase replaces only
        ''' the password and path tokens, not this one.
        ''' </summary>
        Public Const MDB_REPLACE_ID = "***DB_ID***"

        ''' <summary>
        ''' SQLServerの場合、ここが置き換えポイント
        ''' </summary>
        Public Const DB_NAME = "***DB_NAME***"

        ' 独自解釈を行う文字列を分離しております。

        Public Const BACKUP_EXT = ".bk0"

        ''' <summary>
        ''' MDBへ接続する際のプレフィックス文字部を定数化しております。
        ''' </summary>
        Public Const MDB_CONNECT_PREFIX = ""


        ''' <summary>
        ''' パスワードが不正であった場合にスローする例外の識別子
        ''' </summary>
        Protected Const INVALID_PASSWD_ERROR = 0


        ''' <summary>
        ''' データベースマスター更新クラスを管理ペインの戻ってくる
        ''' デリゲートにて設定しておく。
        ''' </summary>
        Protected vDbModifyLaunch As dbModifyLaunch = Nothing
        ''' <summary>
        ''' There is no setter, so outside code cannot change the launcher after construction; only
        ''' the constructor or a subclass writing the protected field can.
        ''' </summary>
        Public ReadOnly Property dbModifyItem() As dbModifyLaunch
            Get
                Return vDbModifyLaunch
            End Get
        End Property

        ''' <summary>
        ''' 呼び出し元のフォームを設定しておりますが、
        ''' DB層での使用は想定しておりません。
        ''' あくまでも後方互換性を保つために残している変数のため、
        ''' できればstaticメソッドを使用して欲しいのです。
        ''' </summary>
        Protected vFrmUtil As frmUtil = Nothing
        ''' <summary>
        ''' Read-only for callers, like dbModifyItem; the value is whatever form the constructor
        ''' received, Nothing included.
        ''' </summary>
        Public ReadOnly Property FrmUtil() As frmUtil
            Get
                Return vFrmUtil
            End Get
        End Property

        ''' <summary>
        ''' テーマ情報を保持しております。
        ''' 主に参照用にもっている情報のため外部からこの値を操作されては困るため
        ''' プロパティとしてはPublicでＦＲＩＥＮＤ定義しておきます。
        ''' ただし、set自体はprotected定義としインスタンス設定の際に一度だけ行う様に作成しております。
        ''' </summary>
        Protected vTheme As themeItem = Nothing
        ''' <summary>
        ''' Set once through the constructor; callers can read the theme reference but cannot
        ''' replace it.
        ''' </summary>
        Public ReadOnly Property Theme() As themeItem
            Get
                Return vTheme
            End Get
        End Property

        ''' <summary>
        ''' コネクションをもっている事は確かなのですが、
        ''' ほとんどのメソッドがstatic定義とした理由が、
        ''' グローバル変数どこからでもアクセス可能にするという設計から始まったため、
        ''' これは普通にインスタンスからアクセスする方が便利であるため
        ''' 基本的に開始メソッドにて設定し、終了メソッドにて解除するという手にて、
        ''' インスタンスのメソッドだけ間接的にコネクションを使用する事ができればいいかな
        ''' というのが今現在の狙った動きである。
        ''' gridの実装を最近、行っておりますが、staticで作った方がいらん事をしているのではないかと
        ''' 思う事があります。
        ''' </summary>
        Protected vConn As DbConnection = Nothing
        ''' <summary>
        ''' This is the only writable property, and getNewCommand reads its backing field, so an
        ''' open connection must be assigned here before any instance command is requested.
        ''' </summary>
        Public Property Conn() As DbConnection
            Get
                Return vConn
            End Get
            Set(ByVal value As DbConnection)
                vConn = value
            End Set
        End Property


        ''' <summary>
        ''' The three references are stored as given, with no Nothing checks; the connection is not
        ''' part of construction and stays Nothing until Conn is assigned.
        ''' </summary>
        Public Sub New(ByVal pDbModifyLaunch As dbModifyLaunch, ByVal pFrmUtil As frmUtil, ByVal pTheme As themeItem)
            Me.vDbModifyLaunch = pDbModifyLaunch
            Me.vFrmUtil = pFrmUtil
            Me.vTheme = pTheme
        End Sub


        ''' <summary>
        ''' システムで使用しております独自の書式のコネクション文字列を返却します。
        ''' 事前に置き換えバックスラッシュはエスケープ済みの文字列を引数にて受け取る事としております。
        ''' </summary>
        ''' <remarks>どのようなシーンを想定しているかはコメントを見てください。</remarks>
        Public Shared Function getMDBconnectionPhrase(ByVal pPath As String, ByVal pPassword As String) As String
            ' 環境毎に異なり置き換えパスがでてくる事や、パスワードが暗黙的に定義される事が考えられる為、
            ' そのような場合、コネクション文字列をコードには書かず、外部ファイルに管理した場合を想定し、
            ' それらを置き換える文字列をするという事を行おうとしている・・・つもりだった。
            ' しかし外部にファイル化した場合に置き換え文字が文字列で置換された場合に
            ' 正しくパスの設定が行われないという問題に今さらながら気づいてしまう。
            getMDBconnectionPhrase = MDB_CONNECT_PREFIX.Replace(MDB_REPLACE_PASS, pPassword).Replace(MDB_REPLACE_PATH, pPath)
        End Function

        ''' <summary>
        ''' データベースファイルの存在を確認し、受け取ったコネクションを返却します。
        ''' </summary>
        Public Shared Function Connect(ByVal pConn As DbConnection, ByVal pPath As String, ByVal pPass As String, ByVal pSystemName As String, Optional ByVal pDbModifies As ArrayList = Nothing) As DbConnection
            ' Only the existence of a file at pPath is checked; pConn is handed back exactly as
            ' received and is not opened here.
            Try
                If Not System.IO.File.Exists(pPath) Then
                    ' A missing file raises an exception whose message contains the path, and the
                    ' catch below passes it on to the caller.
                    Throw New Exception("データベースファイル[" & pPath & "]がありません。")
                End If
                Connect = pConn
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' データベース接続オブジェクトを保持している場合はクローズ処理を行います
        ''' </summary>
        Public Shared Sub Disconnect(ByVal pConn As DbConnection)
            ' Trace for an already closed connection: the early exit is taken, but the Finally
            ' block still runs, sees a non-Nothing closed connection, skips Close and disposes it.
            ' For Nothing, both parts do nothing.
            Try
                If pConn Is Nothing Then
                    Exit Sub
                ElseIf pConn.State = ConnectionState.Closed Then
                    Exit Sub
                End If
                ' Close comes before Dispose; once the parameter is set to Nothing on this normal
                ' path, the Finally block finds Nothing and skips its own cleanup.
                pConn.Close()
                pConn.Dispose()
                pConn = Nothing
            Catch ex As Exception
                Throw ex
            Finally
                ' On the normal path this test fails; it is reached with a live reference after
                ' the closed-connection early exit, or after Close or Dispose above threw, and
                ' then closes only if still open before disposing.
                If Not pConn Is Nothing Then
                    If Not pConn.State = ConnectionState.Closed Then
                        pConn.Close()
                    End If
                    pConn.Dispose()
                    pConn = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' パラメータを設定するメソッドです
        ''' </summary>
        Public Shared Function setDbParameter(ByVal pCmd As DbCommand, ByVal pName As String, ByVal pValue As Object) As DbCommand
            Try
                Return pCmd
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' パラメータを設定するメソッドです
        ''' </summary>
        ''' <remarks>staticメソッドとする事にします。変更する側で気をつけよう</remarks>
        Public Shared Function setDbParameter(ByVal pItems As ArrayList, ByVal pName As String, ByVal pValue As Object) As ArrayList
            Try
                Return pItems
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' データベースアクセス結果データを取得するのに、文字列として情報を取得し連結などの処理を行う場合を想定し、
        ''' getFieldItemをより簡便化する様に定義しました。
        ''' </summary>
        ''' <param name="pDr">データ取得元オブジェクト</param>
        ''' <param name="pName">取得対象フィールド名</param>
        ''' <param name="pIsIgnoreNull">NULLのフィールドを保持していた場合にエラーを起こさずするか否か。
        ''' NGな場合に発生する例外はｇｅｔFieldItemに依存します。
        ''' </param>
        ''' <param name="pDefaultValue">NULL発生時に、エラーを発生させず場合に設定するデフォルト値を設定します</param>
        ''' <returns>加工を終了した文字列</returns>
        Public Overloads Shared Function getStringField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As String = "") As String
            ' The column is looked up by name twice, through Item to test for DBNull and through
            ' GetOrdinal for the typed read. Example: a NULL with pIsIgnoreNull True returns
            ' pDefaultValue, while with False the null exception is thrown. That exception, like
            ' any other failure here such as an unknown column name, is rewrapped with the
            ' getFieldItem prefix, so callers only see a plain Exception.
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    ' GetString requires the column to actually hold a string; a numeric column
                    ' raises an invalid-cast error, which is rewrapped rather than converted.
                    Return pDr.GetString(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' 指定さえたインデックスの項目を取得します
        ''' </summary>
        ''' <param name="pDr">データ取得元オブジェクト</param>
        ''' <param name="pName">取得対象フィールド名</param>
        ''' <param name="pDefaultValue">NULL発生時に、エラーを発生させず場合に設定するデフォルト値を設定します</param>
        Public Overloads Shared Function getIntField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As Integer = 0) As Integer
            ' Same flow as getStringField, but GetInt32 needs an Int32-compatible column;
            ' getRecordCount reads its cnt column through here, passing True so a NULL count
            ' becomes 0.
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    Return pDr.GetInt32(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the Int and String getters, this one reads with GetValue and returns the Object
        ''' through VB's implicit conversion to Long. For example, an Int32 value 7 comes back as
        ''' 7L, while a value that cannot convert throws and is rewrapped.
        ''' </summary>
        Public Overloads Shared Function getLongField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As Long = 0) As Long
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    Return pDr.GetValue(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' getFieldItemを若干簡略化した見た目にしたメソッド。
        ''' </summary>
        ''' <param name="pDr">データ取得元オブジェクト</param>
        ''' <param name="pName">取得対象フィールド名</param>
        ''' <param name="pDefaultValue">NULL発生時に、エラーを発生させず場合に設定するデフォルト値を設定します</param>
        Public Overloads Shared Function getBoolField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As Boolean = False) As Boolean
            ' GetBoolean requires a Boolean column; a NULL becomes pDefaultValue, which is False
            ' unless the caller passes another value.
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    Return pDr.GetBoolean(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' getFieldItemを若干簡略化した見た目にしたメソッド。
        ''' </summary>
        ''' <param name="pDr">データ取得元オブジェクト</param>
        ''' <param name="pName">取得対象フィールド名</param>
        ''' <param name="pDefaultValue">NULL発生時に、エラーを発生させず場合に設定するデフォルト値を設定します</param>
        Public Overloads Shared Function getDateField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As Date = #12:00:00 AM#) As Date
            ' The default #12:00:00 AM# has no date part, so it equals an uninitialised Date.
            ' Non-null values come from GetValue and are implicitly converted to Date.
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    Return pDr.GetValue(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' getFieldItemを若干簡略化した見た目にしたメソッド。
        ''' </summary>
        ''' <param name="pDr">データ取得元オブジェクト</param>
        ''' <param name="pName">取得対象フィールド名</param>
        ''' <param name="pDefaultValue">NULL発生時に、エラーを発生させず場合に設定するデフォルト値を設定します</param>
        Public Overloads Shared Function getSingleField(ByVal pDr As DbDataReader, ByVal pName As String, ByVal pIsIgnoreNull As Boolean, Optional ByVal pDefaultValue As Single = 0) As Single
            ' GetValue plus implicit conversion lets a Double or Decimal column narrow to Single,
            ' so digits beyond Single precision are lost; for example, a Decimal 0.1 comes back as
            ' the nearest Single.
            Try
                If IsDBNull(pDr.Item(pName)) Then
                    If pIsIgnoreNull Then
                        Return pDefaultValue
                    Else
                        Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                    End If
                Else
                    Return pDr.GetValue(pDr.GetOrdinal(pName))
                End If
            Catch ex As Exception
                Throw New Exception("getFieldItemにてエラーが発生しました。" + ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Releases the transaction, then the reader, then the command, skipping each argument that
        ''' is Nothing. Any exception raised while releasing is swallowed, so calling this from a
        ''' Finally block never throws. A transaction passed here is disposed, so the caller must
        ''' commit it before this call.
        ''' </summary>
        Public Overloads Shared Sub DestroyDB(ByVal pDr As DbDataReader, Optional ByVal pCmd As DbCommand = Nothing, Optional ByVal pTr As DbTransaction = Nothing)
            Try
                If Not pTr Is Nothing Then
                    pTr.Dispose()
                    pTr = Nothing
                End If
                If Not pDr Is Nothing Then
                    ' The reader is closed only when still open; it is not disposed.
                    If Not pDr.IsClosed Then
                        pDr.Close()
                    End If
                    pDr = Nothing
                End If
                If Not pCmd Is Nothing Then
                    pCmd.Dispose()
                    pCmd = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Overload for commands run without a reader; the transaction, if any, is disposed first,
        ''' as in the reader overload.
        ''' </summary>
        Public Overloads Shared Sub DestroyDB(ByVal pCmd As DbCommand, Optional ByVal pTr As DbTransaction = Nothing)
            Try
                If Not pTr Is Nothing Then
                    pTr.Dispose()
                    pTr = Nothing
                End If
                If Not pCmd Is Nothing Then
                    pCmd.Dispose()
                    pCmd = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' 指定されたテーブルでカウント処理に該当する処理を行うメソッド
        ''' </summary> 
        ''' <param name="pFrom">カウント対象となるテーブル、及び結合表現</param>
        ''' <param name="pWhere">条件（"aa = ?"といった指定部分）</param>
        ''' <param name="pExtend">メソッド末尾に表現拡張したい処理を追加するための文字列表現(GROUP BYや端数処理等)</param>
        ''' <param name="pParameters">パラメータを管理する配列オブジェクト</param>
        ''' <returns>該当するレコードの件数</returns>
        Public Overloads Shared Function getRecordCount(ByVal pConn As DbConnection, ByVal pFrom As String, Optional ByVal pWhere As String = "", Optional ByVal pExtend As String = "", Optional ByVal pParameters As ArrayList = Nothing, Optional ByVal pTr As DbTransaction = Nothing) As Integer
            ' Example: pFrom "items", pWhere "kind = ?" and no pExtend give the command text
            ' "SELECT COUNT(*) AS cnt FROM items WHERE kind = ?". Empty pWhere or pExtend strings
            ' leave out the WHERE keyword or the extra clause.
            Dim cmd As DbCommand = Nothing
            Dim dr As DbDataReader = Nothing
            Dim sq As System.Text.StringBuilder = Nothing
            Try
                cmd = pConn.CreateCommand
                ' When the caller works inside a transaction, the command is enlisted in it so the
                ' count runs as part of that transaction; providers generally refuse a command on
                ' a connection with a pending transaction unless this is set.
                If Not pTr Is Nothing Then
                    cmd.Transaction = pTr
                End If

                sq = New System.Text.StringBuilder
                sq.Append("SELECT COUNT(*) AS cnt FROM ")
                sq.Append(pFrom)
                If pWhere <> String.Empty Then
                    sq.Append(" WHERE ")
                    sq.Append(pWhere)
                End If
                ' pExtend is appended after WHERE with one space; with a GROUP BY the query
                ' returns one count per group, and only the first row is read below.
                If pExtend <> String.Empty Then
                    sq.Append(" ")
                    sq.Append(pExtend)
                End If
                cmd.CommandText = sq.ToString
                ' Parameters are added in list order, so with positional ? markers the list must
                ' follow the order of the markers across pWhere and pExtend.
                If (pParameters Is Nothing = False) Then
                    For Each p As DbParameter In pParameters
                        cmd.Parameters.Add(p)
                    Next
                End If
                dr = cmd.ExecuteReader
                ' No row gives 0, and a NULL cnt also gives 0 because getIntField is called with
                ' pIsIgnoreNull True.
                If dr.Read Then
                    getRecordCount = getIntField(dr, "cnt", True)
                Else
                    getRecordCount = 0
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on both success and failure: the reader is closed, then the command
                ' disposed; the connection and transaction are left to the caller.
                DestroyDB(dr, cmd)
            End Try
        End Function

        ''' <summary>
        ''' 汎用的なＳＱＬ発行処理を担う実処理を行うメソッドです。
        ''' </summary>
        ''' <param name="pConn">DB接続コネクションオブジェクト。自身であるisConnected状態は前提となる。</param>
        ''' <param name="pSQL">発行すべきSQL文字列</param>
        ''' <param name="pParameters">パラメータオブジェクトを指定できない場合に設定がされるArrayListインスタンス</param>
        Public Shared Sub executeSQL(ByVal pConn As DbConnection, ByVal pSQL As String, Optional ByVal pParameters As ArrayList = Nothing, Optional ByVal pTr As DbTransaction = Nothing)
            ' Uses the same command setup as getRecordCount, but pSQL is used whole and the
            ' affected-row count from ExecuteNonQuery is not returned.
            Dim cmd As DbCommand = Nothing
            Try
                cmd = pConn.CreateCommand
                If Not pTr Is Nothing Then
                    cmd.Transaction = pTr
                End If
                cmd.CommandText = pSQL
                If Not pParameters Is Nothing Then
                    For Each p As DbParameter In pParameters
                        cmd.Parameters.Add(p)
                    Next
                End If
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            Finally
                ' With Nothing as the first argument this resolves to the reader overload, because
                ' cmd cannot convert to the DbTransaction parameter of the other overload.
                DestroyDB(Nothing, cmd)
            End Try
        End Sub

        ''' <summary>
        ''' データリーダー形式でデータを取得します
        ''' 終了処理は外ですること
        ''' </summary>
        Public Function getDataReader(ByVal pConn As DbConnection, ByVal pSQL As String, ByVal pParameters As ArrayList, Optional ByVal pTr As DbTransaction = Nothing) As DbDataReader
            ' The reader is returned still open and the caller must close it, for example through
            ' DestroyDB; this method keeps no reference to it.
            Dim c As DbCommand = Nothing
            Dim rs As DbDataReader
            Try
                c = pConn.CreateCommand
                If Not pTr Is Nothing Then
                    c.Transaction = pTr
                End If
                c.CommandText = pSQL
                If Not pParameters Is Nothing Then
                    For Each p As DbParameter In pParameters
                        c.Parameters.Add(p)
                    Next
                End If
                ' ExecuteReader uses the default behaviour, so closing the returned reader leaves
                ' pConn open.
                rs = c.ExecuteReader
                getDataReader = rs
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Nothing, c)
            End Try
        End Function


        ''' <summary>
        ''' CREATE,UPDATE,DELETE,SELECTカウント処理の実行時に扱うコマンドを発行するメソッドです。
        ''' </summary>
        ''' <returns>取得オブジェクト</returns>
        Public Overridable Function getNewCommand() As DbCommand
            ' Works from the instance field, not from a parameter, so Conn must be assigned and
            ' opened first. Nothing and every state other than Open, such as Closed or Broken,
            ' raise different messages.
            Try
                If Me.vConn Is Nothing Then
                    ' コネクションのオブジェクトが存在していない場合には、例外を発生させる。
                    Throw New Exception("コネクションが存在しない状態でコマンドを発行しようとしました。")
                Else
                    If Me.vConn.State = ConnectionState.Open Then
                        Dim dc As DbCommand
                        dc = Me.vConn.CreateCommand
                        getNewCommand = dc
                    Else
                        Throw New Exception("コネクションが開いていない状態でコマンドを発行しようとしました。")
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' ロールバック処理を行うメソッドです
        ''' </summary>
        Public Shared Sub rollbackTransaction(ByVal pTr As DbTransaction)
            ' Nothing is ignored, and any error from Rollback, such as on a transaction already
            ' committed or rolled back, is swallowed; this lets it be called inside a Catch block
            ' without replacing the exception being handled.
            Try
                If Not pTr Is Nothing Then
                    pTr.Rollback()
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class
End Namespace
