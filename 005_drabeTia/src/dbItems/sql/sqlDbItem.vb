' Opens a SQL Server connection for the dbItem layer and reads rows through a per-table mapper.
' The connection string is built by replacing placeholder tokens in a template. Connect then
' disposes any old SqlConnection and returns a newly opened one. getAllData and getData run a
' query through getDataReader on pDBitem.Conn and turn rows into objects with a sqlTableItem's
' getItem. They release the reader through DestroyDB even when mapping throws. Conn must hold an
' open connection before getNewCommand, getAllData or getData is used. setDbParameter builds the
' parameter lists these readers take.
Imports System.Data.SqlClient
Imports drabeTia.dbItems

Namespace dbItems.sql

Public Class sqlDbItem
    Inherits dbItem

    ''' <summary>
    ''' The ***…*** tokens are the placeholders that getMDBconnectionPhrase replaces with the
    ''' server, login, password and database name.
    ''' </summary>
    Public Const MDB_CONNECT_PREFIX As String = "Persist Security Info=False;User ID=***DB_ID***;Password=***DB_PASS***;Initial Catalog=***DB_NAME***;Server=***DB_PATH***"
    Const INVALID_PASSWD_ERROR As Integer = &H80040E4D

    'DBコネクション
    Protected vConn As SqlConnection = Nothing
    Public Property Conn() As SqlConnection
        Get
            Return Me.vConn
        End Get
        Set(value As SqlConnection)
            Me.vConn = value
        End Set
    End Property

#Region " コンストラクタ "
    Public Sub New(ByVal pDbModifyLaunch As dbItems.dbModifies.dbModifyLaunch _
                 , ByVal pFrmUtil As frmUtil _
                 , ByVal pTheme As themeItem)

        MyBase.New(pDbModifyLaunch, pFrmUtil, pTheme)
    End Sub
#End Region


#Region " ＤＢ接続処理 "
    ''' <summary>
    '''MDBコネクト文字列の取得
    ''' </summary>
    ''' <param name="pPath">DBのパス</param>
    ''' <param name="pID">ログインID</param>
    ''' <param name="pPassword">パスワード</param>
    ''' <param name="pDBname">データベース名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMDBconnectionPhrase(ByVal pPath As String _
                                         , ByVal pID As String _
                                         , pPassword As String _
                                         , ByVal pDBname As String) As String

        ' String.Replace substitutes every occurrence of each token. The token constants used here
        ' are not declared in this class.
        Return MDB_CONNECT_PREFIX.Replace(MDB_REPLACE_PASS, pPassword) _
                                 .Replace(MDB_REPLACE_PATH, pPath) _
                                 .Replace(MDB_REPLACE_ID, pID) _
                                 .Replace(DB_NAME, pDBname)
    End Function

    ''' <summary>
    ''' pConn is passed ByVal, so the caller's variable still refers to the old, disposed
    ''' connection; callers must use the returned connection (for example by assigning it to Conn).
    ''' </summary>
    Public Function Connect(ByVal pConn As SqlConnection _
                          , ByVal pPath As String _
                          , ByVal pID As String _
                          , ByVal pPass As String _
                          , ByVal pDBname As String _
                          , ByVal pSystemName As String _
                          , Optional pDbModifies As ArrayList = Nothing) As SqlConnection

        Try
            If Not (pConn Is Nothing) Then
                ' An open connection is closed before it is disposed and dropped, so a new
                ' connection is always built.
                If Not (pConn.State = ConnectionState.Closed) Then pConn.Close()
                pConn.Dispose()
                pConn = Nothing
            End If

            '接続を行う
            Try
                pConn = New SqlConnection(Me.getMDBconnectionPhrase(pPath, pID, pPass, pDBname))
                pConn.Open()

            Catch ex As Exception
                ' Only the original message is kept, appended after the login-failure text.
                Throw New Exception("データベースへのログインに失敗しました。" + ex.Message)
            End Try

            Return pConn
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region " コマンド関連 "

    ''' <summary>
    ''' Returns the same command, so several parameters can be added in one chained expression.
    ''' </summary>
    Public Shared Function setDbParameter(ByVal pCmd As SqlClient.SqlCommand _
                                        , ByVal pName As String _
                                        , ByVal pValue As Object) As SqlClient.SqlCommand

        Try
            pCmd.Parameters.Add(New SqlClient.SqlParameter(pName, pValue))
            Return pCmd
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Collects parameters into a list that is later passed as pParameters to getDataReader;
    ''' returning the list lets calls be chained.
    ''' </summary>
    Public Shared Function setDbParameter(ByVal pItems As ArrayList _
                                        , ByVal pName As String _
                                        , ByVal pValue As Object) As ArrayList

        Try
            pItems.Add(New SqlClient.SqlParameter(pName, pValue))
            Return pItems
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function getDataReader(ByVal pConn As SqlClient.SqlConnection _
                                , ByVal pSQL As String _
                                , ByVal pParameters As ArrayList _
                                , Optional ByVal pTr As SqlTransaction = Nothing) As SqlClient.SqlDataReader
        Return MyBase.getDataReader(pConn, pSQL, pParameters, pTr)
    End Function


    ''' <summary>
    ''' Produces one getItem result per row, in reader order; a query with no rows yields an empty
    ''' list rather than Nothing.
    ''' </summary>
    Public Shared Function getAllData(ByVal pDBitem As sqlDbItem _
                                    , ByVal pTableItem As sqlTableItem _
                                    , ByVal pSQL As String _
                                    , Optional ByVal pParameters As ArrayList = Nothing) As ArrayList

        Dim vCmd As SqlClient.SqlCommand = Nothing
        Dim vDr As SqlClient.SqlDataReader = Nothing

        Dim vAL As ArrayList = New ArrayList

        Try
            vDr = pDBitem.getDataReader(pDBitem.Conn, pSQL, pParameters)

            Do While vDr.Read
                vAL.Add(pTableItem.getItem(pDBitem, vDr))
            Loop

            Return vAL
        Catch ex As appException
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' vCmd is never assigned in this method, so only the reader is handed to DestroyDB.
            ' Because this is a Finally block, the reader is released even when getItem throws.
            sqlDbItem.DestroyDB(CType(vDr, Common.DbDataReader), CType(vCmd, Common.DbCommand), Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Maps only the first row; any further rows are ignored, and Nothing is returned when there is
    ''' no row.
    ''' </summary>
    Public Shared Function getData(ByVal pDBitem As sqlDbItem _
                                    , ByVal pTableItem As sqlTableItem _
                                    , ByVal pSQL As String _
                                    , Optional ByVal pParameters As ArrayList = Nothing) As Object

        Dim vCmd As SqlClient.SqlCommand = Nothing
        Dim vDr As SqlClient.SqlDataReader = Nothing

        Try
            vDr = pDBitem.getDataReader(pDBitem.Conn, pSQL, pParameters)

            '取得が無い時は空を返す
            If Not (vDr.Read) Then Return Nothing

            Return pTableItem.getItem(pDBitem, vDr)

        Catch ex As appException
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            sqlDbItem.DestroyDB(CType(vDr, Common.DbDataReader), CType(vCmd, Common.DbCommand), Nothing)
        End Try
    End Function

    Public Function getNewCommand() As SqlCommand

        Try
            If (vConn Is Nothing) Then
                Throw New Exception("コネクションが存在しない状態でコマンドを発行しようとしました。")
            End If
            If (vConn.State = ConnectionState.Open) Then
                Return vConn.CreateCommand
            Else
                Throw New Exception("コネクションが開いていない状態でコマンドを発行しようとしました。")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Accepts Nothing and swallows rollback errors, so it can be called unconditionally from
    ''' error-handling paths.
    ''' </summary>
    Public Sub rollbackTransaction(ByVal pTr As SqlTransaction)

        Try
            If Not (pTr Is Nothing) Then pTr.Rollback()
        Catch ex As Exception
            '特にエラーを検知しない
        End Try
    End Sub
#End Region

End Class

Public Class sqlTableItem
    Inherits tableItem

    ''' <summary>
    ''' Shadows tableItem.getItem with an SqlDataReader signature. Which version runs depends on the
    ''' declared type of the reference. Subclasses override this method to build the object for one
    ''' row, while the base version returns Nothing.
    ''' </summary>
    Public Overridable Shadows Function getItem(ByVal pDBitem As sqlDbItem _
                                              , ByVal pDr As SqlClient.SqlDataReader) As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' テーマ情報格納クラス
''' </summary>
''' <remarks></remarks>
Public Class themeItem
    Inherits dbItems.themeItem

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="pAppCode"></param>
    ''' <param name="pName"></param>
    ''' <param name="pBack"></param>
    ''' <param name="pForeLabel"></param>
    ''' <param name="pForeButton"></param>
    ''' <param name="pBorderButton"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pAppCode As Integer _
                 , ByVal pName As String _
                 , ByVal pBack As Integer _
                 , ByVal pForeLabel As Integer _
                 , ByVal pForeButton As Integer _
                 , ByVal pBorderButton As Integer _
                 , ByVal pGridSize As Integer _
                 , ByVal pIsShowGrid As Boolean _
                 )

        ' The base class's parameterless constructor runs first, so these assignments overwrite
        ' its field defaults, including vIsShowGrid = True.
        Me.vAppCode = pAppCode
        Me.vName = pName
        Me.vBack = pBack
        Me.vForeLabel = pForeLabel
        Me.vForeButton = pForeButton
        Me.vBorderButton = pBorderButton
        Me.vGridSize = pGridSize
        Me.vIsShowGrid = pIsShowGrid
    End Sub
End Class
End Namespace
