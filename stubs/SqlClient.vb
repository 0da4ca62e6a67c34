' Stand-in for System.Data.SqlClient (SQL Server), which cannot be had here: drabeTia's sqlDbItem
' runs on SQLite through Mono.Data.Sqlite, by way of the shared core in stubs/SqliteCore.vb. The
' Server (or Data Source) of the connection string is the SQLite file; user and password are
' ignored. The SQL goes on as written and parameters are bound by name. Only the members the code
' calls. A type declared in source wins over the same name in System.Data.
Option Strict On
Option Explicit On

Imports System.Data.Common
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Inherits CoreConnection

        Public Sub New(connectionString As String)
            MyBase.New(connectionString, False)
        End Sub

        Public Shadows Function CreateCommand() As SqlCommand
            Return New SqlCommand With {.Connection = Me}
        End Function

        Public Shadows Function BeginTransaction() As SqlTransaction
            Return DirectCast(BeginDbTransaction(IsolationLevel.Unspecified), SqlTransaction)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Friend Overrides Function NewTransaction(transaction As SqliteTransaction) As CoreTransaction
            Return New SqlTransaction(Me, transaction)
        End Function
    End Class

    Public Class SqlCommand
        Inherits CoreCommand

        Public Shadows Function ExecuteReader() As SqlDataReader
            Return DirectCast(ExecuteDbDataReader(CommandBehavior.Default), SqlDataReader)
        End Function

        Protected Friend Overrides Function NewReader(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader) As CoreDataReader
            Return New SqlDataReader(connection, command, reader)
        End Function
    End Class

    Public Class SqlDataReader
        Inherits CoreDataReader

        Friend Sub New(connection As CoreConnection, command As SqliteCommand, reader As SqliteDataReader)
            MyBase.New(connection, command, reader)
        End Sub
    End Class

    Public Class SqlTransaction
        Inherits CoreTransaction

        Friend Sub New(connection As SqlConnection, transaction As SqliteTransaction)
            MyBase.New(connection, transaction)
        End Sub
    End Class

    Public Class SqlParameter
        Inherits CoreParameter

        Public Sub New(name As String, value As Object)
            MyBase.New(name, value)
        End Sub
    End Class

End Namespace
