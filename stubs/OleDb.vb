' Stand-in for System.Data.OleDb (Jet/Access), which Mono lacks (its own throws "not implemented",
' even from its finalizer): hands the SQL to SQLite through Mono.Data.Sqlite, by way of the shared
' core in stubs/SqliteCore.vb; the Data Source path is the SQLite file and the password is ignored.
' Only the members the code calls. A type declared in source wins over the same name in System.Data.
Option Strict On
Option Explicit On

Imports System.Data.Common
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits CoreConnection

        ''' <summary>"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=path;Jet OLEDB:Database Password=..."</summary>
        Public Sub New(connectionString As String)
            MyBase.New(connectionString, True)
        End Sub

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return DirectCast(BeginDbTransaction(IsolationLevel.Unspecified), OleDbTransaction)
        End Function

        ''' <summary>
        ''' Only OleDbSchemaGuid.Columns with the table name as the third restriction: one row per
        ''' column of that table, with TABLE_NAME and COLUMN_NAME; none for a table that does not exist.
        ''' </summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions() As Object) As DataTable
            If schema <> OleDbSchemaGuid.Columns OrElse restrictions Is Nothing OrElse restrictions.Length < 3 OrElse restrictions(2) Is Nothing Then
                Throw New NotSupportedException("Only the columns of a named table are available.")
            End If
            Dim table As String = CStr(restrictions(2))
            Dim result As New DataTable("Columns")
            result.Columns.Add("TABLE_NAME", GetType(String))
            result.Columns.Add("COLUMN_NAME", GetType(String))
            Using c As OleDbCommand = CreateCommand()
                c.CommandText = "PRAGMA table_info('" & table.Replace("'", "''") & "')"
                Using r As OleDbDataReader = c.ExecuteReader()
                    While r.Read()
                        result.Rows.Add(table, r.GetString(r.GetOrdinal("name")))
                    End While
                End Using
            End Using
            Return result
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Friend Overrides Function NewTransaction(transaction As SqliteTransaction) As CoreTransaction
            Return New OleDbTransaction(Me, transaction)
        End Function

        ''' <summary>Every SQLite failure comes out as an OleDbException, as Jet's do.</summary>
        Protected Friend Overrides Function ProviderError(ex As Exception) As Exception
            Return New OleDbException(ex.Message, ex)
        End Function
    End Class

    Public Class OleDbCommand
        Inherits CoreCommand

        Public Sub New(Optional commandText As String = "", Optional connection As OleDbConnection = Nothing, Optional transaction As OleDbTransaction = Nothing)
            Me.CommandText = commandText
            Me.Connection = connection
            Me.Transaction = transaction
        End Sub

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return DirectCast(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function

        Protected Friend Overrides Function NewReader(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader) As CoreDataReader
            Return New OleDbDataReader(connection, command, reader)
        End Function
    End Class

    Public Class OleDbDataReader
        Inherits CoreDataReader

        Friend Sub New(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader)
            MyBase.New(connection, command, reader)
        End Sub
    End Class

    Public Class OleDbTransaction
        Inherits CoreTransaction

        Friend Sub New(connection As OleDbConnection, transaction As SqliteTransaction)
            MyBase.New(connection, transaction)
        End Sub
    End Class

    ''' <summary>Jet binds parameters by position: the name is not matched against the SQL.</summary>
    Public Class OleDbParameter
        Inherits CoreParameter

        Public Sub New(name As String, value As Object)
            MyBase.New(name, value)
        End Sub
    End Class

    ''' <summary>Fill comes from DbDataAdapter, reading through SelectCommand.</summary>
    Public Class OleDbDataAdapter
        Inherits DbDataAdapter
    End Class

    Public Class OleDbException
        Inherits DbException

        ''' <summary>ErrorCode is E_FAIL, never Jet's bad-password code: SQLite has no password.</summary>
        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
            HResult = &H80004005
        End Sub
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
