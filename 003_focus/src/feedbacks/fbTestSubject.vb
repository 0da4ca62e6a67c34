' Holds one test subject as a code and name pair, and loads it from the m_test_subject table over
' an OleDb connection that the caller supplies already open. getTestSubject runs a parameterised
' SELECT on subject_code, reads only the first row and passes it to getItem, which copies the two
' columns into a new instance. Only the command is handed to DestroyDB afterwards, so the
' connection stays with the caller.
Option Explicit On 
Imports System.Data.OleDb

Namespace feedbacks
Public Class fbTestSubject

    '科目コード
    Private vSubjectCode As Integer = 0
    '科目名
    Private vSubjectName As String = String.Empty

    '科目コード
    Public Property SubjectCode() As Integer
        Get
            Return Me.vSubjectCode
        End Get
        Set(ByVal Value As Integer)
            Me.vSubjectCode = Value
        End Set
    End Property

    '科目名
    Public Property SubjectName() As String
        Get
            Return Me.vSubjectName
        End Get
        Set(ByVal Value As String)
            Me.vSubjectName = Value
        End Set
    End Property


    '****************************************************************************
    '* Name             :getTestSubject
    '* Description      :テスト科目情報取得
    '* Scope            :Public
    '* Arguments        :pConn          DBコネクション
    '*                   pSubjectCode   科目コード
    '* Return           :科目オブジェクト
    '****************************************************************************
    Public Shared Function getTestSubject(ByVal pConn As OleDbConnection, _
                                            ByVal pSubjectCode As Integer _
                                            ) As fbTestSubject

        Dim cmd As OleDbCommand = Nothing

        Try

            cmd = pConn.CreateCommand

            'SQL組み立て
            cmd.CommandText = "SELECT * FROM m_test_subject" & _
                " WHERE subject_code = @p_subject_code "

            ' setDbParameter returns the command, and cmd is reassigned to that result so the
            ' bound subject code goes with the command that is executed.
            cmd = setDbParameter(cmd, "p_subject_code", pSubjectCode)

            Using reader As OleDbDataReader = cmd.ExecuteReader()

                ' If there is no matching row the function returns Nothing, so callers must check
                ' for it before reading properties. Returning from inside Using still disposes the
                ' reader.
                If reader.Read Then

                    Return getItem(reader)

                Else

                    Return Nothing

                End If

            End Using

        Catch ex As et7Exception

            Throw ex

        Catch ex As Exception

            Throw ex

        Finally

            ' This runs after a found row, a missing row and an error alike, so the command is
            ' released however the function exits.
            Call DestroyDB(Nothing, cmd, Nothing)

        End Try

    End Function

    '****************************************************************************
    '* Name             :getItem
    '* Description      :テスト科目情報取得
    '* Scope            :Private
    '* Arguments        :DataReader    データリーダー
    '* Returns          :科目オブジェクト
    '****************************************************************************
    Private Shared Function getItem(ByVal pDr As OleDbDataReader _
                                    ) As fbTestSubject

        Dim vItem As fbTestSubject = Nothing

        Try

            vItem = New fbTestSubject

            '科目コード
            vItem.SubjectCode = getDataFromDataReader(pDr, "subject_code", False, 0)
            '科目名
            vItem.SubjectName = getDataFromDataReader(pDr, "subject_name", True, String.Empty)

            Return vItem

        Catch ex As et7Exception

            Throw ex

        Catch ex As Exception

            Throw ex

        End Try

    End Function

End Class
End Namespace
