' Adds three columns to an existing database when they are absent: display_seq on t_plan, and
' period_sub_name and average_correct on fb_period. Each ALTER runs only if the column check
' overload reports that the column is missing, so running Execute again changes nothing. The
' inherited vCmd is created on first need, reused for every statement and released in the Finally
' block.
Option Explicit On
Option Strict On

Namespace dbModifies

Public Class uTplan
  Inherits dbModifyBase

  Public Overrides Sub Execute(ByVal pConn As OleDb.OleDbConnection)
    MyBase.Execute(pConn)

    Try

      ' Existing rows get 0 in the new column, but only in the same pass that adds it; on later
      ' runs the column exists and the UPDATE is skipped.
      If isExecutable(pConn, "t_plan", "display_seq") Then
        vCmd = pConn.CreateCommand
        vCmd.CommandText = "ALTER TABLE t_plan ADD COLUMN display_seq long"
        vCmd.ExecuteNonQuery()
        vCmd.CommandText = "UPDATE t_plan SET display_seq = 0"
        vCmd.ExecuteNonQuery()
      End If

      If isExecutable(pConn, "fb_period", "period_sub_name") Then
        ' vCmd already exists if the t_plan step ran, so it is created here only when that step
        ' was skipped.
        If vCmd Is Nothing Then vCmd = pConn.CreateCommand
        vCmd.CommandText = "ALTER TABLE fb_period ADD COLUMN period_sub_name text(50)"
        vCmd.ExecuteNonQuery()
      End If

      If isExecutable(pConn, "fb_period", "average_correct") Then
        If vCmd Is Nothing Then vCmd = pConn.CreateCommand
        vCmd.CommandText = "ALTER TABLE fb_period ADD COLUMN average_correct single"
        vCmd.ExecuteNonQuery()
      End If

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      modDB.DestroyDB(Nothing, vCmd, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Returns True when the column is missing, and so needs adding, and False as soon as a column
  ''' with that exact name is found. If the table itself has no column rows, the result is also
  ''' True.
  ''' </summary>
  Protected Overloads Function isExecutable(ByVal pConn As OleDb.OleDbConnection,
                                            ByVal pTableName As String,
                                            ByVal pColumnName As String) As Boolean

    Dim dt As DataTable = Nothing
    Dim r As Integer = 0

    Try

      ' The restriction array is catalog, schema, table, column, so only the table name is
      ' filtered here.
      dt = pConn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, pTableName, Nothing})
      For r = 0 To dt.Rows.Count - 1
        If dt.Rows(r)("COLUMN_NAME").ToString = pColumnName Then
          Return False
        End If
      Next r
      Return True

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      dt = CType(modCommon.DestroyObject(dt), DataTable)
    End Try


  End Function

End Class

End Namespace
