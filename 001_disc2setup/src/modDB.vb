''' <summary>
''' Builds the password-protected connection string, opens and closes OleDb connections to a
''' database file, and wraps command parameters and typed reads from data readers. ConnectToMDB
''' takes the string from getMDBconnectionPhrase, which has only the password filled in, and then
''' fills in the file path, so the two placeholders are replaced in that order. Connection failures
''' and disallowed nulls are rethrown as plain Exceptions with Japanese messages for display.
''' DestroyDB releases readers, commands and transactions and swallows errors, while DisconnectMDB
''' closes connections and rethrows errors.
''' </summary>
Module modDB

    ''' <summary>
    ''' Relative path, so any file operation using it resolves against the process's current
    ''' directory.
    ''' </summary>
    Public Const DEFAULT_DB_PATH As String = "focus\focus-s.mdb"
    Public Const MDB_PASSWD As String = "YOUR_MDB_PASSWORD"
    ''' <summary>
    ''' These placeholders must appear verbatim in MDB_CONNECT_PREFIX, since they are substituted by
    ''' plain String.Replace; renaming one means editing the prefix too.
    ''' </summary>
    Public Const MDB_REPLACE_PATH As String = "***MDB_PATH***"
    Public Const MDB_REPLACE_PASS As String = "***MDB_PASS***"
    Public Const MDB_CONNECT_PREFIX As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=***MDB_PATH***;Jet OLEDB:Database Password=***MDB_PASS***"

    ''' <summary>
    ''' ConnectToMDB compares OleDbException.ErrorCode against this value to choose a separate
    ''' message from other OleDb failures.
    ''' </summary>
    Private Const INVALID_PASSWD_ERROR As Integer = -2147217843

    ''' <summary>
    ''' デフォルトでDBへ接続するための文字列を得る
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMDBconnectionPhrase() As String
        ' The result still contains MDB_REPLACE_PATH, and ConnectToMDB substitutes the real file
        ' path for it.
        Return MDB_CONNECT_PREFIX.Replace(MDB_REPLACE_PASS, MDB_PASSWD)
    End Function

    ''' <summary>
    ''' Returns Nothing without connecting when the file is missing, otherwise a newly opened
    ''' connection. A passed-in pConn is closed and disposed first, but it is ByVal, so the caller's
    ''' variable must take the returned value.
    ''' </summary>
    Public Function ConnectToMDB(ByVal pConn As OleDb.OleDbConnection, ByVal path As String) As OleDb.OleDbConnection
        Dim fi As IO.FileInfo = Nothing
        Try
            ' Checking existence first turns a missing file into a Nothing result rather than an
            ' OleDb error.
            fi = New IO.FileInfo(path)
            '対象データベースが存在しないと何を言っても駄目
            If fi.Exists = False Then
                '>>20080426～ Return FalseからReturn Nothingへ変更
                Return Nothing
                '<<
            End If

            '接続の参照がすでに存在しているようならこれを破棄する
            If pConn IsNot Nothing Then
                If pConn.State <> ConnectionState.Closed Then pConn.Close()
                pConn.Dispose()
                pConn = Nothing
            End If

            'DB接続
            Try
                ' Example: path "D:\data\a.mdb" yields "...Data Source=D:\data\a.mdb;..." with the
                ' password already in place.
                pConn = New OleDb.OleDbConnection(getMDBconnectionPhrase.Replace(MDB_REPLACE_PATH, path))
                pConn.Open()
            Catch exp As OleDb.OleDbException
                ' A matching ErrorCode reports the database as incorrect; any other OleDb error
                ' reports it as damaged. Neither message includes the original error text.
                If exp.ErrorCode = INVALID_PASSWD_ERROR Then
                    '>>20080705～ メッセージを細分化
                    Throw New Exception("focusのデータベースが正しくありません。")
                    '<<
                Else
                    Throw New Exception("focusのデータベースに異常が発見されました。")
                End If
            Catch exp As Exception
                ' Non-OleDb failures, such as a malformed connection string, keep their message
                ' after a line break.
                Throw New Exception("データベースへのログインに失敗しました。" & vbCrLf & exp.Message)
            End Try

            ' The Finally below runs on this path and on the early Nothing return. It passes fi to
            ' DestroyObject, which finds no Dispose on FileInfo and only returns Nothing.
            Return pConn
        Catch exp As Exception
            Throw exp
        Finally
            '後始末
            fi = DestroyObject(fi)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when pConn is Nothing or already closed; otherwise it closes and then disposes
    ''' the connection.
    ''' </summary>
    Public Sub DisconnectMDB(ByVal pConn As OleDb.OleDbConnection)
        Try
            If pConn Is Nothing Then Return
            If pConn.State = ConnectionState.Closed Then Return
            pConn.Close()
            pConn.Dispose()
            pConn = Nothing
        Catch exp As Exception
            Throw exp
        Finally
            ' After a normal close pConn is already Nothing, so this cleanup runs only when Close
            ' or Dispose threw.
            If pConn IsNot Nothing Then
                If pConn.State <> ConnectionState.Closed Then pConn.Close()
                pConn.Dispose()
                pConn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' OleDbCommandへ変数を設定する
    ''' </summary>
    ''' <param name="pCmd">操作対象のOleDbCommand</param>
    ''' <param name="pName">変数の変換名</param>
    ''' <param name="pValue">設定する値</param>
    ''' <returns>引数で渡したOleDbCommand参照</returns>
    ''' <remarks></remarks>
    Public Function setDbParameter(ByVal pCmd As OleDb.OleDbCommand, ByVal pName As String, ByVal pValue As Object) As OleDb.OleDbCommand
        ' Returns the same command so calls can be nested. OleDb binds parameters by position, not
        ' name, so calls must follow the order of the ? markers in the SQL.
        Try
            pCmd.Parameters.Add(New OleDb.OleDbParameter(pName, pValue))
            Return pCmd
        Catch exp As Exception
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' The type of DefaultValue selects the overload and return type. A null column returns
    ''' DefaultValue when isIgnoreNull is True and throws otherwise. Every failure, including an
    ''' unknown column name, is rewrapped with the global-error message.
    ''' </summary>
    Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As String) As String
        Try
            If IsDBNull(pDr(pName)) = True Then
                If isIgnoreNull = True Then
                    Return DefaultValue
                Else
                    Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                End If
            Else
                ' GetString needs a text column; a numeric column raises an invalid-cast error,
                ' which the Catch rewraps.
                Return pDr.GetString(pDr.GetOrdinal(pName))
            End If
        Catch exp As Exception
            Throw New Exception("getDataFromDataReaderにてグローバルエラーが発生しました。" & vbCrLf & exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Example: a null column with isIgnoreNull True and DefaultValue 0 returns 0; with
    ''' isIgnoreNull False it throws the null-field message.
    ''' </summary>
    Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Integer) As Integer
        Try
            If IsDBNull(pDr(pName)) = True Then
                If isIgnoreNull = True Then
                    Return DefaultValue
                Else
                    Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                End If
            Else
                ' GetInt32 needs a 32-bit integer column; other numeric types fail the cast.
                Return pDr.GetInt32(pDr.GetOrdinal(pName))
            End If
        Catch exp As Exception
            Throw New Exception("getDataFromDataReaderにてグローバルエラーが発生しました。" & vbCrLf & exp.Message)
        End Try
    End Function

    Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Long) As Long
        Try
            If IsDBNull(pDr(pName)) = True Then
                If isIgnoreNull = True Then
                    Return DefaultValue
                Else
                    Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                End If
            Else
                ' GetValue returns Object, which is converted to Long on return, so any numeric
                ' column convertible to Long is accepted.
                Return pDr.GetValue(pDr.GetOrdinal(pName))
            End If
        Catch exp As Exception
            Throw New Exception("getDataFromDataReaderにてグローバルエラーが発生しました。" & vbCrLf & exp.Message)
        End Try
    End Function

    Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Boolean) As Boolean
        Try
            If IsDBNull(pDr(pName)) = True Then
                If isIgnoreNull = True Then
                    Return DefaultValue
                Else
                    Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                End If
            Else
                Return pDr.GetBoolean(pDr.GetOrdinal(pName))
            End If
        Catch exp As Exception
            Throw New Exception("getDataFromDataReaderにてグローバルエラーが発生しました。" & vbCrLf & exp.Message)
        End Try
    End Function

    Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Date) As Date
        Try
            If IsDBNull(pDr(pName)) = True Then
                If isIgnoreNull = True Then
                    Return DefaultValue
                Else
                    Throw New Exception("フィールド[" & pName & "]に許容できないNull項目がありました。")
                End If
            Else
                Return pDr.GetDateTime(pDr.GetOrdinal(pName))
            End If
        Catch exp As Exception
            Throw New Exception("getDataFromDataReaderにてグローバルエラーが発生しました。" & vbCrLf & exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Disposes the transaction, closes the reader and disposes the command in that order. Errors
    ''' are discarded so the method can run in cleanup code without hiding an earlier exception.
    ''' </summary>
    Public Sub DestroyDB(ByVal pDr As OleDb.OleDbDataReader, ByVal pCmd As OleDb.OleDbCommand, Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)
        Try
            If pTr IsNot Nothing Then
                pTr.Dispose()
                pTr = Nothing
            End If
            If pDr IsNot Nothing Then
                If pDr.IsClosed = False Then pDr.Close()
                pDr = Nothing
            End If
            If pCmd IsNot Nothing Then
                pCmd.Dispose()
                pCmd = Nothing
            End If
        Catch exp As Exception
            'エラー処理無し
        End Try
    End Sub

End Module
