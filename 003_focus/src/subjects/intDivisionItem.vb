' Reads m_int_division rows into intDivisionItem objects, which add a school level code, a
' division code and a description to what subjectItem supplies. getAllDivisionData returns every
' row matching a subject code and school level. getDivisionData returns the one row that also
' matches a division code, or Nothing. Both build each object through the private getItem. Each
' query runs on the caller's open OleDb connection with its own command and reader, and hands them
' to modDB.DestroyDB when done.
Namespace subjects
    Public Class intDivisionItem
        Inherits subjectItem

#Region "クラス内変数宣言"
        Protected vDivisionCode As Integer = 0
        Protected vSchLvlCode As Integer = 0  '学校レベル
        Protected vDivisionDescription As String = String.Empty
#End Region

#Region "プロパティ設定"
        Public Property SchLvlCode As Integer
            Get
                Return vSchLvlCode
            End Get
            Set(value As Integer)
                vSchLvlCode = value
            End Set
        End Property

        Public Property DivisionCode As Integer
            Get
                Return vDivisionCode
            End Get
            Set(value As Integer)
                vDivisionCode = value
            End Set
        End Property

        Public Property DivisionDescription As String
            Get
                Return vDivisionDescription
            End Get
            Set(value As String)
                vDivisionDescription = value
            End Set
        End Property

#End Region

#Region "データ取得"
        ''' <summary>
        ''' Returns an ArrayList of intDivisionItem, one per matching row, in reader order because
        ''' the query has no ORDER BY. When nothing matches, the result is an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Shared Function getAllDivisionData(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvlCode As Integer) As ArrayList
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim objItems As ArrayList = Nothing

            Try
                cmd = pConn.CreateCommand

                cmd.CommandText = _
                "SELECT * FROM m_int_division " _
                & "WHERE subject_code = @p_subject_code " _
                & "AND sch_level_code = @p_sch_level_code "

                ' Parameters are added in the order their placeholders appear in the SQL. OleDb
                ' binds parameters by position, so keep the two orders together when editing
                ' either one.
                cmd = modDB.setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_sch_level_code", pSchLvlCode)

                dr = cmd.ExecuteReader

                objItems = New ArrayList
                While dr.Read
                    objItems.Add(intDivisionItem.getItem(dr))
                End While


                Return objItems

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                ' Finally runs after the Return as well as on error, so the reader and command
                ' reach DestroyDB in every case.
                modDB.DestroyDB(dr, cmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' Maps the reader's current row onto a new object. SubjectCode and Name are inherited
        ''' members. Each column is read through getDataFromDataReader with a zero or empty-string
        ''' argument typed to match the property it fills.
        ''' </summary>
        Private Shared Function getItem(ByVal pDr As OleDb.OleDbDataReader) As intDivisionItem
            Dim objItem As intDivisionItem = Nothing

            Try
                objItem = New intDivisionItem

                objItem.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
                objItem.SchLvlCode = getDataFromDataReader(pDr, "sch_level_code", False, 0)
                objItem.DivisionCode = getDataFromDataReader(pDr, "division_code", False, 0)
                objItem.Name = getDataFromDataReader(pDr, "division_name", False, String.Empty)
                objItem.DivisionDescription = getDataFromDataReader(pDr, "description", True, String.Empty)

                Return objItem
            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            End Try
        End Function

        Public Shared Function getDivisionData(ByVal pConn As OleDb.OleDbConnection, ByVal pSubjectCode As Integer, ByVal pSchLvlCode As Integer, ByVal pDivisionCode As Integer) As intDivisionItem
            Dim cmd As OleDb.OleDbCommand = Nothing
            Dim dr As OleDb.OleDbDataReader = Nothing

            Try
                cmd = pConn.CreateCommand

                cmd.CommandText = _
                "SELECT * FROM m_int_division " _
                & "WHERE subject_code = @p_subject_code " _
                & "AND sch_level_code = @p_sch_level_code " _
                & "AND division_code = @p_division_code "

                cmd = modDB.setDbParameter(cmd, "p_subject_code", pSubjectCode)
                cmd = modDB.setDbParameter(cmd, "p_sch_level_code", pSchLvlCode)
                cmd = modDB.setDbParameter(cmd, "p_division_code", pDivisionCode)

                dr = cmd.ExecuteReader

                ' Only the first matching row is read. When there is none, the caller gets Nothing
                ' and must check for it.
                If dr.Read Then
                    Return intDivisionItem.getItem(dr)
                Else
                    Return Nothing
                End If

            Catch ex As et7Exception
                Throw ex

            Catch ex As Exception
                Throw ex

            Finally
                modDB.DestroyDB(dr, cmd, Nothing)
            End Try
        End Function
#End Region
    End Class
End Namespace
