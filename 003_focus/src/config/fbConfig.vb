' Reads and writes settings in the fb_config table over an open OleDb connection that the caller
' supplies and keeps. The review rate uses fixed SQL. The selected-status pair takes a column name
' at run time, so both of those methods pass it through checkFieldName before it is put into the
' SQL text. Getters read only the first row and return 0 or False when there is none.
Imports System
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Imports focus.modCommon
Imports focus.modMessage
Imports focus.modDB
Imports focus.modFile

Namespace config

    Public Class fbConfig

        ''' <summary>
        ''' Takes review_rate from the first row read. If fb_config has no rows, Read is False and 0
        ''' is returned.
        ''' </summary>
        Public Shared Function getReviewRate(ByVal pConn As OleDbConnection) As Integer
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing

            Try
                cmd = pConn.CreateCommand
                cmd.CommandText = "SELECT review_rate FROM fb_config "

                dr = cmd.ExecuteReader
                If dr.Read Then
                    Return getDataFromDataReader(dr, "review_rate", True, 0)
                End If

                Return 0

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                ' Runs on every exit, including the early Return inside the If, so the reader and
                ' command always reach DestroyDB.
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function


        Public Shared Sub setReviewRate(ByVal pConn As OleDbConnection, ByVal pValue As Integer)
            Dim cmd As OleDbCommand = Nothing

            Try
                cmd = pConn.CreateCommand
                ' There is no WHERE clause, so if fb_config holds several rows, every one of them
                ' gets the new value.
                cmd.CommandText = "UPDATE fb_config SET review_rate = @p_review_rate "
                cmd = setDbParameter(cmd, "p_review_rate", pValue)

                cmd.ExecuteNonQuery()
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Nothing, cmd, Nothing)
            End Try
        End Sub


        Public Shared Function getSelectedStatus(ByVal pConn As OleDbConnection, ByVal pFieldName As String) As Boolean
            Dim cmd As OleDbCommand = Nothing
            Dim dr As OleDbDataReader = Nothing

            Try
                ' This must run before the SQL text is built, because a column name cannot be a
                ' parameter and is joined straight into the SELECT.
                checkFieldName(pFieldName)

                cmd = pConn.CreateCommand
                cmd.CommandText = "SELECT " & pFieldName & " FROM fb_config "

                dr = cmd.ExecuteReader
                If dr.Read Then
                    Return getDataFromDataReader(dr, pFieldName, True, False)
                End If

                Return False

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                DestroyDB(dr, cmd, Nothing)
            End Try
        End Function


        Public Shared Sub setSelectedStatus(ByVal pConn As OleDbConnection, ByVal pFieldName As String, _
                                            ByVal pValue As Boolean)
            Dim cmd As OleDbCommand = Nothing

            Try
                checkFieldName(pFieldName)

                cmd = pConn.CreateCommand
                ' The name has already passed checkFieldName. The UPDATE has no WHERE, so it sets
                ' the column in every row.
                cmd.CommandText = "UPDATE fb_config SET " & pFieldName & " = @p_value "
                cmd = setDbParameter(cmd, "p_value", pValue)

                cmd.ExecuteNonQuery()
            Catch ex As et7Exception
                Throw ex
            Catch ex As Exception
                Throw ex
            Finally
                DestroyDB(Nothing, cmd, Nothing)
            End Try
        End Sub


        Private Shared Sub checkFieldName(ByVal pFieldName As String)
            ' For example, "review_rate" passes, while "a,b", "x y" or "" fail, since ^\w+$ allows
            ' only one or more word characters. Nothing is tested first so that IsMatch is never
            ' given a null.
            If pFieldName Is Nothing OrElse Not Regex.IsMatch(pFieldName, "^\w+$") Then
                Throw New ArgumentException("Invalid field name.", "pFieldName")
            End If
        End Sub

    End Class

End Namespace
