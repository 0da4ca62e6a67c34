' Shared core of the stand-ins for System.Data.OleDb (stubs/OleDb.vb) and System.Data.SqlClient
' (stubs/SqlClient.vb), which cannot be had on Mono: every call is handed on to SQLite through
' Mono.Data.Sqlite. The file named by "Data Source" (or "Server") is the SQLite file. For OleDb the
' Jet SQL the code writes is turned into SQLite SQL and the parameters are bound by position, as Jet
' binds them; for SqlClient the SQL goes on as written and the parameters are bound by name.
Option Strict On
Option Explicit On

Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.SqliteStandIn

    ''' <summary>A connection to the SQLite file named in the connection string.</summary>
    Public MustInherit Class CoreConnection
        Inherits DbConnection

        Private vConnectionString As String = ""
        Private vDataSource As String = ""
        Private vSqlite As SqliteConnection
        ' True for OleDb: the SQL is Jet SQL and parameters go by position.
        Friend ReadOnly JetDialect As Boolean

        Shared Sub New()
            ' The Jet function the code's SQL calls that SQLite does not have.
            SqliteFunction.RegisterFunction(GetType(JetIsNumeric))
        End Sub

        Protected Sub New(connectionString As String, jetDialect As Boolean)
            Me.JetDialect = jetDialect
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return vConnectionString
            End Get
            Set(value As String)
                ' Setting the string on an open connection changes DataSource but not the SQLite
                ' file already open; OleDbConnection and SqlConnection throw
                ' InvalidOperationException when the connection string is set while open.
                vConnectionString = If(value, "")
                Dim b As New DbConnectionStringBuilder With {.ConnectionString = vConnectionString}
                Dim source As Object = Nothing
                vDataSource = If(b.TryGetValue("Data Source", source) OrElse b.TryGetValue("Server", source), CStr(source), "")
            End Set
        End Property

        ''' <summary>The path as the connection string gives it.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return vDataSource
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' Gives the SQLite library's version even while closed, where OleDbConnection and
                ' SqlConnection throw InvalidOperationException on a closed connection.
                Return SqliteConnection.SQLiteVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(vSqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>Opens the SQLite file; a missing file is an error, as with Jet. The password is ignored.</summary>
        Public Overrides Sub Open()
            If vSqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim file As String = vDataSource
            If IO.Path.DirectorySeparatorChar = "/"c Then file = file.Replace("\"c, "/"c)
            Dim b As New SqliteConnectionStringBuilder With {.DataSource = file, .FailIfMissing = True}
            Dim s As New SqliteConnection(b.ConnectionString)
            Try
                s.Open()
            Catch ex As SqliteException
                s.Dispose()
                Throw ProviderError(ex)
            End Try
            vSqlite = s
        End Sub

        Public Overrides Sub Close()
            If vSqlite IsNot Nothing Then
                vSqlite.Dispose()
                vSqlite = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            ' SqlConnection switches an open connection to the named database; here every call
            ' throws.
            Throw New NotSupportedException("A SQLite file has one database.")
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Try
                ' The isolation level asked for is ignored and SQLite's default transaction is
                ' begun, where OleDbConnection and SqlConnection begin one at the level given.
                Return NewTransaction(Sqlite.BeginTransaction())
            Catch ex As SqliteException
                Throw ProviderError(ex)
            End Try
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                If vSqlite Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return vSqlite
            End Get
        End Property

        Protected Friend MustOverride Function NewTransaction(transaction As SqliteTransaction) As CoreTransaction

        ''' <summary>The error this provider reports for a failure of SQLite.</summary>
        Protected Friend Overridable Function ProviderError(ex As Exception) As Exception
            Return ex
        End Function
    End Class

    Public MustInherit Class CoreTransaction
        Inherits DbTransaction

        Private ReadOnly vConnection As CoreConnection
        Friend ReadOnly Sqlite As SqliteTransaction

        Protected Sub New(connection As CoreConnection, transaction As SqliteTransaction)
            vConnection = connection
            Sqlite = transaction
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return vConnection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return Sqlite.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Sqlite.Commit()
        End Sub

        Public Overrides Sub Rollback()
            Sqlite.Rollback()
        End Sub

        ''' <summary>A transaction neither committed nor rolled back is rolled back.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Sqlite.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public MustInherit Class CoreParameter
        Inherits DbParameter

        Protected Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        ''' <summary>
        ''' DbType stays Object whatever Value is set, where the OleDb and SqlClient parameters
        ''' infer DbType from the value.
        ''' </summary>
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    ''' <summary>The parameters of a command, in the order they were added.</summary>
    Public Class CoreParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly vItems As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return vItems.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return vItems
            End Get
        End Property

        Public Overrides Function Add(value As Object) As Integer
            ' A parameter already in this or another collection is added again without complaint;
            ' the OleDb and SqlClient collections throw ArgumentException for that.
            vItems.Add(DirectCast(value, DbParameter))
            Return vItems.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            vItems.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(vItems, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return vItems.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return vItems(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            ' An unknown name gives IndexOf -1 and so ArgumentOutOfRangeException from the list,
            ' here and in RemoveAt and SetParameter by name; the OleDb and SqlClient collections
            ' throw IndexOutOfRangeException.
            Return vItems(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return vItems.IndexOf(TryCast(value, DbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return vItems.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            vItems.Insert(index, DirectCast(value, DbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            vItems.Remove(DirectCast(value, DbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            vItems.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            vItems.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            vItems(index) = value
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            vItems(IndexOf(parameterName)) = value
        End Sub
    End Class

    Public MustInherit Class CoreCommand
        Inherits DbCommand

        Private vConnection As CoreConnection
        Private vTransaction As CoreTransaction
        Private ReadOnly vParameters As New CoreParameterCollection
        ' SQLite's message for a name that is no column; Jet takes such a name for a parameter.
        Private Shared ReadOnly UnknownName As New Regex("no such column: ([A-Za-z_][A-Za-z0-9_]*)(?![A-Za-z0-9_.])")

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        ''' <summary>
        ''' Kept but never read: Build always runs CommandText as SQL, so StoredProcedure does not
        ''' call a procedure as SqlCommand would.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return vConnection
            End Get
            Set(value As DbConnection)
                vConnection = DirectCast(value, CoreConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return vTransaction
            End Get
            Set(value As DbTransaction)
                vTransaction = DirectCast(value, CoreTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return vParameters
            End Get
        End Property

        ''' <summary>A statement runs to its end within the call: there is nothing to cancel.</summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>SQLite prepares the statement when it runs.</summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            ' OleDbCommand and SqlCommand return a new parameter from CreateParameter; here every
            ' call throws.
            Throw New NotSupportedException("Create the parameter with New and add it to Parameters.")
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Run(Function(c)
                           Using c
                               Return c.ExecuteNonQuery()
                           End Using
                       End Function)
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Run(Function(c)
                           Using c
                               Return c.ExecuteScalar()
                           End Using
                       End Function)
        End Function

        ''' <summary>The SQLite command lives as long as the reader and is disposed when it closes.</summary>
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return Run(Function(c) NewReader(vConnection, c, c.ExecuteReader(behavior)))
        End Function

        Protected Friend MustOverride Function NewReader(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader) As CoreDataReader

        ''' <summary>
        ''' Runs the statement on SQLite. In Jet SQL a name that is no column is a parameter: when
        ''' SQLite reports such a name, it is taken for a placeholder and the statement is run again.
        ''' </summary>
        Private Function Run(Of T)(work As Func(Of SqliteCommand, T)) As T
            If vConnection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim bareNames As New List(Of String)
            Do
                Dim c As SqliteCommand = Build(bareNames)
                Try
                    Return work(c)
                Catch ex As SqliteException
                    c.Dispose()
                    Dim m As Match = UnknownName.Match(ex.Message)
                    If Not (vConnection.JetDialect AndAlso m.Success AndAlso Not bareNames.Contains(m.Groups(1).Value)) Then
                        Throw vConnection.ProviderError(ex)
                    End If
                    bareNames.Add(m.Groups(1).Value)
                End Try
            Loop
        End Function

        ''' <summary>The SQLite command for this statement with its parameter values bound.</summary>
        Private Function Build(bareNames As ICollection(Of String)) As SqliteCommand
            Dim sql As String = CommandText
            Dim names As New List(Of String)
            If vConnection.JetDialect Then
                ' The n-th placeholder takes the n-th parameter, whatever the names.
                Dim count As Integer = 0
                sql = JetSql.Translate(sql, bareNames, count)
                If count > vParameters.Count Then
                    Throw vConnection.ProviderError(New InvalidOperationException("No value given for one or more required parameters."))
                End If
                For i As Integer = 0 To count - 1
                    names.Add(JetSql.PlaceholderName(i))
                Next
            Else
                For Each p As DbParameter In vParameters
                    names.Add(If(p.ParameterName.StartsWith("@"), p.ParameterName, "@" & p.ParameterName))
                Next
            End If
            Dim c As New SqliteCommand(sql, vConnection.Sqlite)
            If vTransaction IsNot Nothing Then c.Transaction = vTransaction.Sqlite
            c.CommandTimeout = CommandTimeout
            For i As Integer = 0 To names.Count - 1
                ' A Value of Nothing is bound as NULL; OleDb and SqlClient treat such a parameter
                ' as not supplied and the statement fails.
                c.Parameters.Add(New SqliteParameter(names(i), If(vParameters(i).Value, DBNull.Value)))
            Next
            Return c
        End Function
    End Class

    ''' <summary>
    ''' Reads the rows SQLite returns. The typed getters convert, as the code expects Jet's types:
    ''' SQLite gives Int64 for every integer (COUNT, MAX) and Double for every real.
    ''' </summary>
    Public MustInherit Class CoreDataReader
        Inherits DbDataReader

        Private ReadOnly vConnection As CoreConnection
        Private ReadOnly vCommand As SqliteCommand
        Private ReadOnly vReader As SqliteDataReader

        Protected Sub New(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader)
            vConnection = connection
            vCommand = command
            vReader = reader
        End Sub

        Public Overrides Function Read() As Boolean
            Try
                Return vReader.Read()
            Catch ex As SqliteException
                Throw vConnection.ProviderError(ex)
            End Try
        End Function

        Public Overrides Function NextResult() As Boolean
            Return vReader.NextResult()
        End Function

        Public Overrides Sub Close()
            If Not vReader.IsClosed Then vReader.Close()
            vCommand.Dispose()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return vReader.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return vReader.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return vReader.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return vReader.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return vReader.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetName(ordinal As Integer) As String
            Return vReader.GetName(ordinal)
        End Function

        ''' <summary>
        ''' An unknown name throws IndexOutOfRangeException, as OleDb and SqlClient do; Mono.Data.Sqlite
        ''' gives -1.
        ''' </summary>
        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim ordinal As Integer = vReader.GetOrdinal(name)
            If ordinal < 0 Then Throw New IndexOutOfRangeException(name)
            Return ordinal
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return vReader.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return vReader.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return vReader.GetSchemaTable()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return vReader.IsDBNull(ordinal)
        End Function

        ''' <summary>
        ''' The value as Mono.Data.Sqlite gives it for the column's declared type (INTEGER Int64,
        ''' REAL Double, TEXT String), but a BIT column gives Boolean and a DATETIME column Date read
        ''' here from what is stored: Mono.Data.Sqlite reads the text 'True' in a BIT column as False
        ''' and fails on a date stored as a number or as text other than ISO.
        ''' </summary>
        Public Overrides Function GetValue(ordinal As Integer) As Object
            If vReader.IsDBNull(ordinal) Then Return DBNull.Value
            Select Case vReader.GetDataTypeName(ordinal).ToUpperInvariant()
                Case "BIT", "BOOL", "BOOLEAN", "YESNO"
                    Try
                        Return vReader.GetDouble(ordinal) <> 0
                    Catch stored As InvalidCastException
                        Return ToBoolean(vReader.GetString(ordinal))
                    End Try
                Case "DATE", "DATETIME"
                    Try
                        Return ToDate(vReader.GetString(ordinal))
                    Catch stored As InvalidCastException
                        Return ToDate(vReader.GetDouble(ordinal))
                    End Try
                Case Else
                    Return vReader.GetValue(ordinal)
            End Select
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            ' Any value is converted, and a NULL gives an empty string, where the OleDb and
            ' SqlClient readers throw for a NULL or for a column that is not text.
            Return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return ToDate(GetValue(ordinal))
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return vReader.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return vReader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return vReader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return vReader.GetGuid(ordinal)
        End Function

        ''' <summary>True/False text or a number (non-zero is True).</summary>
        Private Shared Function ToBoolean(value As Object) As Boolean
            Dim text As String = TryCast(value, String)
            If text Is Nothing Then Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
            Dim number As Double
            If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return number <> 0
            Return Boolean.Parse(text.Trim())
        End Function

        ''' <summary>A date as text (ISO or yyyy/MM/dd) or as a number of days, as Jet counts them.</summary>
        Private Shared Function ToDate(value As Object) As Date
            If TypeOf value Is Date Then Return DirectCast(value, Date)
            Dim text As String = TryCast(value, String)
            If text IsNot Nothing Then Return Date.Parse(text, CultureInfo.InvariantCulture)
            Return Date.FromOADate(Convert.ToDouble(value, CultureInfo.InvariantCulture))
        End Function
    End Class

    ''' <summary>Jet's IsNumeric(x): -1 (True) when x reads as a number, else 0.</summary>
    <SqliteFunction(Name:="IsNumeric", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetIsNumeric
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Return If(Microsoft.VisualBasic.IsNumeric(args(0)), -1, 0)
        End Function
    End Class

    ''' <summary>Turns the Jet SQL the code writes into SQLite SQL: only the Jet forms the code uses.</summary>
    Friend Module JetSql

        Private ReadOnly AlterAddColumn As New Regex("^\s*ALTER\s+TABLE\s+\S+\s+ADD\s+(COLUMN\s+)?\S+\s+(?<type>[A-Za-z]+(\s*\(\s*\d+\s*\))?)", RegexOptions.IgnoreCase)

        Friend Function PlaceholderName(index As Integer) As String
            Return "@p" & index.ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Returns the SQLite SQL; count is the number of parameter placeholders, each now written
        ''' as @p0, @p1, ... in order. Jet forms handled: ? and @name placeholders (and the names in
        ''' bareNames), CLng(x) and CInt(x), the True and False literals, &amp; joining text, and the
        ''' Jet type of ALTER TABLE ... ADD COLUMN. Quoted text and [names] go on unchanged.
        ''' </summary>
        Friend Function Translate(sql As String, bareNames As ICollection(Of String), ByRef count As Integer) As String
            Dim m As Match = AlterAddColumn.Match(sql)
            If m.Success Then
                Dim g As Group = m.Groups("type")
                sql = sql.Substring(0, g.Index) & SqliteType(g.Value) & sql.Substring(g.Index + g.Length)
            End If

            Dim sb As New StringBuilder(sql.Length + 16)
            ' One entry per open parenthesis: True where it opens a CAST made from CLng or CInt.
            Dim casts As New Stack(Of Boolean)
            count = 0
            Dim i As Integer = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = "["c Then
                    Dim j As Integer = sql.IndexOf(If(ch = "'"c, "'"c, "]"c), i + 1)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf ch = "?"c Then
                    sb.Append(PlaceholderName(count))
                    count += 1
                    i += 1
                ElseIf ch = "&"c Then
                    ' Jet's & treats Null as empty text, so 'a' & Null gives 'a' in Jet, while
                    ' SQLite's || gives NULL when either side is NULL.
                    sb.Append("||")
                    i += 1
                ElseIf ch = "("c Then
                    casts.Push(False)
                    sb.Append(ch)
                    i += 1
                ElseIf ch = ")"c Then
                    If casts.Count > 0 AndAlso casts.Pop() Then sb.Append(" AS INTEGER")
                    sb.Append(ch)
                    i += 1
                ElseIf ch = "@"c OrElse ch = "_"c OrElse Char.IsLetter(ch) Then
                    Dim j As Integer = i + 1
                    While j < sql.Length AndAlso (sql(j) = "_"c OrElse Char.IsLetterOrDigit(sql(j)))
                        j += 1
                    End While
                    Dim word As String = sql.Substring(i, j - i)
                    Dim k As Integer = j
                    While k < sql.Length AndAlso Char.IsWhiteSpace(sql(k))
                        k += 1
                    End While
                    Dim opensCall As Boolean = k < sql.Length AndAlso sql(k) = "("c
                    Dim qualified As Boolean = i > 0 AndAlso sql(i - 1) = "."c
                    If ch = "@"c OrElse (Not qualified AndAlso Not opensCall AndAlso bareNames.Contains(word)) Then
                        sb.Append(PlaceholderName(count))
                        count += 1
                    ElseIf opensCall AndAlso (word.Equals("CLng", StringComparison.OrdinalIgnoreCase) OrElse word.Equals("CInt", StringComparison.OrdinalIgnoreCase)) Then
                        ' CLng(x & ?) becomes CAST(x || @p0 AS INTEGER): the call's opening
                        ' parenthesis is skipped and its closing one adds AS INTEGER. Jet's CLng
                        ' and CInt round a fraction to the nearest whole number, while CAST drops
                        ' it, so CLng(2.7) gives 3 in Jet and 2 here.
                        sb.Append("CAST(")
                        casts.Push(True)
                        j = k + 1
                    ElseIf word.Equals("True", StringComparison.OrdinalIgnoreCase) Then
                        ' Jet's True is -1, but here it becomes 1, so SQL that compares a value
                        ' with -1 does not match a row stored with this literal.
                        sb.Append("1")
                    ElseIf word.Equals("False", StringComparison.OrdinalIgnoreCase) Then
                        sb.Append("0")
                    Else
                        sb.Append(word)
                    End If
                    i = j
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>The SQLite type for a Jet column type.</summary>
        Private Function SqliteType(jetType As String) As String
            Dim name As String = jetType.Split("("c)(0).Trim().ToUpperInvariant()
            Select Case name
                Case "LONG", "INTEGER"
                    Return "INTEGER"
                Case "SINGLE", "DOUBLE"
                    Return "REAL"
                Case "TEXT", "MEMO"
                    Return "TEXT"
                Case "YESNO", "BIT"
                    Return "BIT"
                Case "DATETIME"
                    Return "DATETIME"
                Case Else
                    Return jetType
            End Select
        End Function
    End Module

End Namespace
