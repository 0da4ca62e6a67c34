Imports focus.utils

Namespace users
''' <summary>
''' ユーザー情報クラス
''' </summary>
''' <remarks></remarks>
Public Class userInfo
    ''' <summary>
    ''' Levels are compared numerically. getAllData filters with authority &lt;= operator level, so
    ''' the numbers, not the names, decide who can see whom.
    ''' </summary>
    Public Enum USER_AUTHORITIES
        Restricted = 0         'Master以外が新規ユーザー登録を行う際に選択できる最下位権限
        Normaluser = 1
        Superuser = 2
        Master = 3
    End Enum

    ''' <summary>
    ''' Display names that getUserAuthName returns for each level. AUTH_MASTER holds the same text
    ''' as MASTER_USERNAME.
    ''' </summary>
    Private Const AUTH_NORMAL As String = "一般ユーザー"
    Private Const AUTH_SUPER As String = "管理者ユーザー"
    Private Const AUTH_RESTRICT As String = "制限ユーザー"
    Private Const AUTH_MASTER As String = "focus"

    ''' <summary>
    ''' Built-in master credentials compared in isExists before any database access. A match never
    ''' consults t_user.
    ''' </summary>
    Private Const MASTER_USERID As String = "<MASTER_USERID>"
    Private Const MASTER_PASSWD As String = "<MASTER_PASSWD>"
    Private Const MASTER_USERNAME As String = "focus"

    ''' <summary>起動時画面</summary>
    ''' <remarks></remarks>
    Public Enum USER_STARTUP_FORM
        ''' <summary>
        ''' Stored as an integer in t_user.start_code. AddData writes CInt(StartCode), and isExists
        ''' and getAllData assign the column value back to this enum.
        ''' </summary>
        Classic = 0
        BatchForm = 1
    End Enum

#Region "プロパティ"
    ''' <summary>ユーザーID</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserID() As String
        Get
            Return vUserID
        End Get
        Set(ByVal value As String)
            vUserID = value
        End Set
    End Property
    ''' <summary>
    ''' Field initializers give every new instance empty strings, Normaluser authority and the
    ''' Classic start form, including instances made with the two-argument constructor.
    ''' </summary>
    Private vUserID As String = String.Empty

    ''' <summary>パスワード</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Passwd() As String
        Get
            Return vPasswd
        End Get
        Set(ByVal value As String)
            vPasswd = value
        End Set
    End Property
    ''' <summary>
    ''' The password is kept and compared as given. isExists passes it unchanged as the pw
    ''' parameter, and AddData stores it the same way.
    ''' </summary>
    Private vPasswd As String = String.Empty

    ''' <summary>ユーザー権限</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Authority() As USER_AUTHORITIES
        Get
            Return vAuthority
        End Get
        Set(ByVal value As USER_AUTHORITIES)
            vAuthority = value
        End Set
    End Property
    Private vAuthority As USER_AUTHORITIES = USER_AUTHORITIES.Normaluser

    ''' <summary>ユーザー名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserName() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property
    Private vName As String = String.Empty

    ''' <summary>起動時画面</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartCode() As USER_STARTUP_FORM
        Get
            Return vStartCode
        End Get
        Set(ByVal value As USER_STARTUP_FORM)
            vStartCode = value
        End Set
    End Property
    Private vStartCode As USER_STARTUP_FORM = USER_STARTUP_FORM.Classic

    ''' <summary>ユーザー権限名称</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AuthorityName() As String
        Get
            ' Computed on every read from the current level, so it follows changes made by
            ' isExists or the Authority setter.
            Return getUserAuthName(vAuthority)
        End Get
    End Property
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal pID As String, _
                   ByVal pPasswd As String)
        ' Calling MyBase.New explicitly changes nothing. Field initializers still run before
        ' UserID and Passwd are assigned.
        MyBase.New()
        UserID = pID
        Passwd = pPasswd
    End Sub
#End Region

#Region "データ取得"
    ''' <summary>データの取得が可能かを返す</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <returns>取得可能ならtrue</returns>
    ''' <remarks></remarks>
    Public Function isExists(ByVal pConn As OleDb.OleDbConnection) As Boolean
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim sbSql As Text.StringBuilder = Nothing

        Try
            'Masterなら即true
            If Me.vUserID = MASTER_USERID AndAlso Me.vPasswd = MASTER_PASSWD Then
                ' The master account is filled in from constants, and the method returns True
                ' without using pConn on this path.
                Me.UserName = MASTER_USERNAME
                Me.Authority = USER_AUTHORITIES.Master
                Me.StartCode = USER_STARTUP_FORM.Classic
                Return True
            End If

            cmd = pConn.CreateCommand
            sbSql = New Text.StringBuilder
            ' ID and password must both match a stored row exactly. They are passed as parameters
            ' in the same order as their markers.
            sbSql.Append("SELECT name, authority, start_code FROM t_user ")
            sbSql.Append("WHERE ")
            sbSql.Append("id = @p_id AND ")
            sbSql.Append("pw = @p_pw ")
            cmd.CommandText = sbSql.ToString
            cmd = setDbParameter(cmd, "p_id", Me.UserID)
            cmd = setDbParameter(cmd, "p_pw", Me.Passwd)
            dr = cmd.ExecuteReader

            ' Only the first matching row is read. A miss throws a Warning et7Exception rather
            ' than returning False, so the function either returns True or throws, and callers
            ' detect a failed login by catching.
            If dr.Read = True Then
                Me.UserName = getDataFromDataReader(dr, "name", True, String.Empty)
                Me.Authority = getDataFromDataReader(dr, "authority", True, 0)
                Me.StartCode = getDataFromDataReader(dr, "start_code", True, 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 6, , "ユーザー名またはパスワードが違います。", MessageBoxIcon.Exclamation, , Nothing)
            End If

            Return True

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            ' Any other failure, such as a connection or SQL error, is rewrapped as Critical error
            ' 25 with ex attached. An et7Exception raised in the Try block passes through
            ' unchanged.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 25, , "ログイン処理中にエラーが発生しました。", MessageBoxIcon.Error, , ex)
        Finally
            DestroyDB(dr, cmd)
        End Try

    End Function

    ''' <summary>ユーザー情報を取得する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="pOperationUserAuth">操作ユーザー権限</param>
    ''' <returns>userInfoのColection</returns>
    ''' <remarks></remarks>
    Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection, _
                                       ByVal pOperationUserAuth As USER_AUTHORITIES) As ArrayList
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim RetArr As ArrayList = Nothing

        Try

            cmd = pConn.CreateCommand
            ' Returns users at or below the operator's level. A Superuser (2) sees Restricted,
            ' Normaluser and Superuser rows but not Master (3); a Restricted operator (0) sees
            ' only Restricted users.
            cmd.CommandText = "SELECT * FROM t_user " & _
                                " WHERE authority <= @p_authority ORDER BY id "
            cmd = setDbParameter(cmd, "p_authority", pOperationUserAuth)
            dr = cmd.ExecuteReader

            RetArr = New ArrayList
            Do While dr.Read

                Dim item As New userInfo
                item.UserID = getDataFromDataReader(dr, "id", False, String.Empty)
                ' Every column, including pw, is copied into the item, so these objects can go
                ' straight to DeleteData or serve as the source of UpdateData.
                item.Passwd = getDataFromDataReader(dr, "pw", False, String.Empty)
                item.UserName = getDataFromDataReader(dr, "name", False, String.Empty)
                item.Authority = getDataFromDataReader(dr, "authority", False, 0)
                item.StartCode = getDataFromDataReader(dr, "start_code", False, 0)
                RetArr.Add(item)

            Loop

            Return RetArr

        Catch ex4eAppExcept As et7Exception
            Throw ex4eAppExcept
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 284, , "ログインユーザー情報の取得時にエラーが発生しました。", MessageBoxIcon.Error, , ex)
        Finally
            DestroyDB(dr, cmd)
        End Try
    End Function
#End Region

#Region "データ保存"
    ''' <summary>ユーザー情報を追加する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal pConn As OleDb.OleDbConnection, _
                       Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim tr As OleDb.OleDbTransaction = Nothing

        Try

            ' The method owns a transaction only when none is passed. It then begins, commits or
            ' rolls back, and releases it itself; when pTr is given, commit and rollback are the
            ' caller's job.
            tr = pTr
            If tr Is Nothing = True Then
                tr = pConn.BeginTransaction
            End If

            cmd = pConn.CreateCommand
            cmd.Transaction = tr
            ' The INSERT has no column list, so the five values are matched to t_user's columns by
            ' position: id, pw, name, authority, start_code.
            cmd.CommandText = "INSERT INTO t_user VALUES ( @p_id,@p_pw,@p_name,@p_authority,@p_start_code ) "
            cmd = setDbParameter(cmd, "p_id", Me.UserID)
            cmd = setDbParameter(cmd, "p_pw", Me.Passwd)
            cmd = setDbParameter(cmd, "p_name", Me.UserName)
            ' Enums are written as their integer values, for example Superuser as 2 and BatchForm
            ' as 1.
            cmd = setDbParameter(cmd, "p_authority", CInt(Me.Authority))
            cmd = setDbParameter(cmd, "p_start_code", CInt(Me.StartCode))
            cmd.ExecuteNonQuery()

            If pTr Is Nothing = True Then
                tr.Commit()
            End If

        Catch ex4eAppExcept As et7Exception
            If pTr Is Nothing = True Then
                tr.Rollback()
            End If
            Throw ex4eAppExcept
        Catch ex As Exception
            If pTr Is Nothing = True Then
                tr.Rollback()
            End If
            ' Non-et7 failures, such as a database error on the insert, are rolled back when the
            ' transaction is owned here and rewrapped as Critical error 291.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 291, , "ユーザー情報の保存時にエラーが発生しました。", MessageBoxIcon.Error, , ex)
        Finally
            ' The transaction reaches DestroyDB only when this method created it. A caller's pTr
            ' is left open for the caller.
            If pTr Is Nothing = True Then
                modDB.DestroyDB(Nothing, cmd, tr)
            Else
                modDB.DestroyDB(Nothing, cmd, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>ユーザー情報を削除する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <remarks></remarks>
    Public Sub DeleteData(ByVal pConn As OleDb.OleDbConnection, _
                          Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim tr As OleDb.OleDbTransaction = Nothing

        Try

            tr = pTr
            If tr Is Nothing = True Then
                tr = pConn.BeginTransaction
            End If

            cmd = pConn.CreateCommand
            cmd.Transaction = tr
            ' Deletes by ID alone, so the password and other fields of this instance play no part.
            ' An ID that does not exist affects no rows and raises no error.
            cmd.CommandText = "DELETE FROM t_user WHERE id = @p_id "
            cmd = setDbParameter(cmd, "p_id", Me.UserID)
            cmd.ExecuteNonQuery()

            If pTr Is Nothing = True Then
                tr.Commit()
            End If

        Catch ex4eAppExcept As et7Exception
            If pTr Is Nothing = True Then
                tr.Rollback()
            End If
            Throw ex4eAppExcept
        Catch ex As Exception
            If pTr Is Nothing = True Then
                tr.Rollback()
            End If
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 292, , "ユーザー情報の削除時にエラーが発生しました。", MessageBoxIcon.Error, , ex)
        Finally
            If pTr Is Nothing = True Then
                modDB.DestroyDB(Nothing, cmd, tr)
            Else
                modDB.DestroyDB(Nothing, cmd, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>ユーザー情報を更新する</summary>
    ''' <param name="pConn">DBコネクション</param>
    ''' <param name="srcData">更新対象ユーザー</param>
    ''' <param name="dstData">更新後ユーザー</param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateData(ByVal pConn As OleDb.OleDbConnection, _
                                 ByVal srcData As userInfo, _
                                 ByVal dstData As userInfo)
        Dim tr As OleDb.OleDbTransaction = Nothing

        Try

            ' The update is a delete followed by an insert in one transaction, which lets the ID
            ' itself change. With source ID "a" and destination ID "b", row a is removed and row b
            ' inserted; if the insert fails, the delete is rolled back too.
            tr = pConn.BeginTransaction

            ' Passing tr makes DeleteData and AddData skip their own begin and commit, so only
            ' this method commits.
            srcData.DeleteData(pConn, tr)
            dstData.AddData(pConn, tr)

            tr.Commit()

        Catch ex4eAppExcept As et7Exception
            ' tr is Nothing only if BeginTransaction itself failed, and then there is nothing to
            ' roll back.
            If tr Is Nothing = False Then tr.Rollback()
            Throw ex4eAppExcept
        Catch ex As Exception
            If tr Is Nothing = False Then tr.Rollback()
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 293, , "ユーザー情報の更新時にエラーが発生しました。", MessageBoxIcon.Error, , ex)
        Finally
            modDB.DestroyDB(Nothing, Nothing, tr)
        End Try
    End Sub
#End Region

#Region "その他の関数"
    ''' <summary>
    ''' ユーザー権限名称を返す
    ''' </summary>
    ''' <param name="pAuth">ユーザー権限</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getUserAuthName(ByVal pAuth As USER_AUTHORITIES) As String

        Try
            ' Values outside 0 to 3, such as CType(5, USER_AUTHORITIES), fall to Case Else and get
            ' a placeholder name instead of an exception.
            Select Case pAuth
                Case USER_AUTHORITIES.Restricted
                    Return AUTH_RESTRICT
                Case USER_AUTHORITIES.Normaluser
                    Return AUTH_NORMAL
                Case USER_AUTHORITIES.Superuser
                    Return AUTH_SUPER
                Case USER_AUTHORITIES.Master
                    Return AUTH_MASTER
                Case Else
                    Return "?????ユーザー"
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
