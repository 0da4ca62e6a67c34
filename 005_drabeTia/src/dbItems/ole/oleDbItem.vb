' Opens password-protected Access database files through the Jet OLE DB provider and reads query
' results into objects. Connect builds the connection string from MDB_CONNECT_PREFIX, replaces any
' previous connection, opens the new one and then runs the supplied schema modifications through
' dbModifyLaunch.Execute before handing it back. getAllData and getData run SQL on the connection
' held in Conn, pass each row to an oleTableItem's getItem, and close the reader in Finally
' through DestroyDB. Parameters are collected as OleDbParameter objects, either on a command or in
' an ArrayList that is later given to getDataReader.
Imports drabeTia.dbItems.dbModifies
Imports System.Data.OleDb
Imports System.IO
Namespace dbItems.ole
    ''' <summary>
    ''' OLE DATABASE Access Utility Class
    ''' </summary>
    ''' <remarks>
    ''' <para>History:2011/11/11 Created</para>
    ''' </remarks>
    Public Class oleDbItem
        Inherits dbItem

        ''' <summary>
        ''' Backup File Extension
        ''' </summary>
        Public Const BACKUP_EXT As String = "mdb00"

        ''' <summary>
        ''' MDB Connect Phrase Prefix 
        ''' </summary>
        Public Const MDB_CONNECT_PREFIX As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=***DB_PATH***;Jet OLEDB:Database Password=***DB_PASS***;Jet OLEDB:Database Locking Mode=1;"

        ''' <summary>
        ''' A Error Code when Invalid Password Was Clicked
        ''' </summary>
        Private Const INVALID_PASSWD_ERROR As Integer = &H80040E4D

        ''' <summary>
        ''' Current DB Connection
        ''' </summary>
        Protected vConn As OleDbConnection = Nothing
        ''' <summary>
        ''' getAllData, getData and getNewCommand all use this connection, so it must be set to an
        ''' open connection, usually the one Connect returns, before they are called.
        ''' </summary>
        Public Property Conn() As OleDbConnection
            Get
                Return vConn
            End Get
            Set(ByVal value As OleDbConnection)
                vConn = value
            End Set
        End Property

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Sub New(ByVal pDbModifyLaunch As dbModifyLaunch, ByVal pFrmUtil As frmUtil, ByVal pTheme As ole.themeItem)
            MyBase.New(pDbModifyLaunch, pFrmUtil, pTheme)
        End Sub
        ''' <summary>
        ''' Get DB Connection Phrase
        ''' </summary>
        Public Shared Function getMDBconnectionPhrase(ByVal pPath As String, ByVal pPassword As String) As String
            ' The password placeholder is replaced first, then the path placeholder, inside the
            ' fixed Jet connection text.
            Return MDB_CONNECT_PREFIX.Replace(MDB_REPLACE_PASS, pPassword).Replace(MDB_REPLACE_PATH, pPath)
        End Function
        ''' <summary>
        ''' Connect DB
        ''' </summary>
        ''' <param name="pConn">DB Connection</param>
        ''' <param name="pPath">DB Path</param>
        ''' <param name="pPass">Password</param>
        ''' <param name="pDbModifies">DB Modifies List</param>
        Public Shared Function Connect(ByVal pConn As OleDbConnection, ByVal pPath As String, ByVal pPass As String, ByVal pSystemName As String, Optional ByVal pDbModifies As ArrayList = Nothing) As OleDbConnection
            Try
                ' A missing file fails before any existing connection is touched.
                If Not File.Exists(pPath) Then
                    Throw New Exception("データベースファイル[" & pPath & "]がありません。")
                End If
                ' The old connection object passed in is closed and disposed; because the
                ' parameter is ByVal, the caller must use the returned connection and not its own
                ' variable.
                If Not pConn Is Nothing Then
                    If Not pConn.State = ConnectionState.Closed Then
                        pConn.Close()
                    End If
                    pConn.Dispose()
                    pConn = Nothing
                End If
                Try
                    pConn = New OleDbConnection(getMDBconnectionPhrase(pPath, pPass))
                    pConn.Open()
                Catch oEx As OleDbException
                    ' The Jet error code for a bad password gets its own message; other OLE DB
                    ' errors get a general message, and non-OLE DB errors a login-failure message.
                    If oEx.ErrorCode = INVALID_PASSWD_ERROR Then
                        Throw New Exception(pSystemName & "のデータベースが正しくありません。" & oEx.Message)
                    Else
                        Throw New Exception(pSystemName & "のデータベースに異常が発見されました。" & oEx.Message)
                    End If
                Catch ex As Exception
                    Throw New Exception("データベースへのログインに失敗しました。" & ex.Message)
                End Try
                Try
                    ' Schema modifications run on the newly opened connection before it is
                    ' returned; if they fail, that connection is disposed and a wrapped exception
                    ' is thrown.
                    dbModifyLaunch.Execute(pConn, pDbModifies)
                Catch ex As Exception
                    pConn.Dispose()
                    Throw New Exception("データベースの更新に失敗しました。" & ex.Message)
                End Try
                Return pConn
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Set A Parameter
        ''' </summary>
        ''' <param name="pCmd">DbCommand</param>
        ''' <param name="pName">Parameter Name</param>
        ''' <param name="pValue">Value</param>
        Public Shared Function setDbParameter(ByVal pCmd As OleDbCommand, ByVal pName As String, ByVal pValue As Object) As OleDbCommand
            Try
                pCmd.Parameters.Add(New OleDbParameter(pName, pValue))
                Return pCmd
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Set A Parameter
        ''' </summary>
        ''' <param name="pItems">DbParameter List</param>
        ''' <param name="pName">Parameter Name</param>
        ''' <param name="pValue">Value</param>
        Public Shared Function setDbParameter(ByVal pItems As ArrayList, ByVal pName As String, ByVal pValue As Object) As ArrayList
            ' A Nothing list is replaced by a new one, so callers can start from Nothing and must
            ' keep the returned list for the next call.
            Try
                If pItems Is Nothing Then
                    pItems = New ArrayList
                End If
                pItems.Add(New OleDbParameter(pName, pValue))
                Return pItems
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Get Data Reader
        ''' </summary>
        ''' <param name="pSQL">SQL</param>
        ''' <param name="pParameters">DbParmeters</param>
        Public Overloads Function getDataReader(ByVal pConn As OleDbConnection, ByVal pSQL As String, ByVal pParameters As ArrayList, Optional ByVal pTr As OleDbTransaction = Nothing) As OleDbDataReader
            Return DirectCast(MyBase.getDataReader(pConn, pSQL, pParameters, pTr), OleDbDataReader)
        End Function
        ''' <summary>
        ''' Get All Data From Query
        ''' </summary>
        ''' <param name="pDBitem">dbItem</param>
        ''' <param name="pTableItem">tableItem</param>
        ''' <param name="pSQL">sql</param>
        ''' <param name="pParameters">Parameter List</param>
        Shared Function getAllData(ByVal pDBitem As oleDbItem, ByVal pTableItem As oleTableItem, ByVal pSQL As String, Optional ByVal pParameters As ArrayList = Nothing) As ArrayList
            Dim iCmd As OleDbCommand = Nothing
            Dim iDr As OleDbDataReader = Nothing
            Dim oItems As ArrayList = New ArrayList
            Try
                ' Each row read is turned into an object by pTableItem.getItem; a query with no
                ' rows returns an empty list, not Nothing.
                iDr = pDBitem.getDataReader(pDBitem.Conn, pSQL, pParameters)
                Do While iDr.Read
                    oItems.Add(pTableItem.getItem(pDBitem, iDr))
                Loop
                getAllData = oItems
            Catch oEx As appException
                Throw oEx
            Catch iEx As Exception
                Throw iEx
            Finally
                DestroyDB(iDr, iCmd, Nothing)
            End Try
        End Function
        ''' <summary>
        ''' get A Column Value From Query
        ''' </summary>
        ''' <param name="pDBitem">dbItem</param>
        ''' <param name="pTableItem">tableItem</param>
        ''' <param name="pSQL">sql</param>
        ''' <param name="pParameters">Parameter List</param>
        Shared Overloads Function getData(ByVal pDBitem As oleDbItem, ByVal pTableItem As oleTableItem, ByVal pSQL As String, Optional ByVal pParameters As ArrayList = Nothing) As Object
            Dim iCmd As OleDbCommand = Nothing
            Dim iDr As OleDbDataReader = Nothing
            Try
                iDr = pDBitem.getDataReader(pDBitem.Conn, pSQL, pParameters)
                ' Only the first row is mapped and any later rows are ignored; with no rows the
                ' result is Nothing.
                If iDr.Read Then
                    getData = pTableItem.getItem(pDBitem, iDr)
                Else
                    getData = Nothing
                End If
            Catch oEx As appException
                Throw oEx
            Catch iEx As Exception
                Throw iEx
            Finally
                DestroyDB(iDr, iCmd, Nothing)
            End Try
        End Function
        ''' <summary>
        ''' Get a New DB Command
        ''' </summary>
        Public Shadows Function getNewCommand() As OleDbCommand
            Try
                ' A command is handed out only when this class's vConn exists and is Open;
                ' otherwise an exception names which condition failed.
                If vConn Is Nothing Then
                    Throw New Exception("コネクションが存在しない状態でコマンドを発行しようとしました。")
                ElseIf vConn.State = ConnectionState.Open Then
                    Return vConn.CreateCommand
                Else
                    Throw New Exception("コネクションが開いていない状態でコマンドを発行しようとしました。")
                End If
            Catch iEx As Exception
                Throw iEx
            End Try
        End Function
        ''' <summary>
        ''' RollBack Transaction
        ''' </summary>
        ''' <param name="pTr">OleDbTransaction</param>
        Shared Sub rollbackTransaction(ByVal pTr As OleDbTransaction)
            Try
                ' A Nothing transaction is ignored and any rollback exception is discarded, so
                ' this can be called from error handlers without raising a new error.
                If Not pTr Is Nothing Then
                    pTr.Rollback()
                End If
            Catch iEx As Exception
                '例外クリア
            End Try
        End Sub
    End Class
End Namespace
