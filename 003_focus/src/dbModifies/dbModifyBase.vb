' Base for schema-upgrade steps: subclasses override Execute and isExecutable and share the
' protected vCmd command; the base Execute does nothing, and Dispose calls Finalize.
Option Explicit On
Option Strict On

Namespace dbModifies

Public Class dbModifyBase
  Implements IDisposable

  Protected vCmd As OleDb.OleDbCommand = Nothing

  Public Overridable Sub Execute(ByVal pConn As OleDb.OleDbConnection)

  End Sub

  Protected Overridable Function isExecutable(ByVal pConn As OleDb.OleDbConnection) As Boolean

  End Function

  Public Sub Dispose() Implements System.IDisposable.Dispose
    Me.Finalize()
  End Sub

End Class

End Namespace
