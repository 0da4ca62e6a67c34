' Runs the uTplan schema upgrade on a connection inside a Using block, ignoring any exception it
' throws.
Option Explicit On
Option Strict On

Namespace dbModifies

Public Class dbModifyLaunch

  Public Shared Sub Execute(ByVal pConn As OleDb.OleDbConnection)
    Try
      Using uTplan As New uTplan
        uTplan.Execute(pConn)
      End Using
    Catch ex As Exception
      '無視
    End Try
  End Sub

End Class

End Namespace
