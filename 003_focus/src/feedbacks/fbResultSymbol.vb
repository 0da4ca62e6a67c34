' Turns numeric scores into one of three mark symbols (◯, △, ×) using cut-off points held in a
' single-row fb_rate table. getData builds an instance from the first row, the getResultSymbol
' overloads grade a score or a judgement with those cut-offs, and setData writes the instance's
' cut-offs back. getResultFromSymbol goes the other way, from a symbol to the RESULT_JUDGE value,
' without needing an instance.
Imports System.Data.OleDb
Namespace feedbacks
Public Class fbResultSymbol

    Public Const SYMBOL_RESULT_GOOD As String = "◯"
    Public Const SYMBOL_RESULT_NORMAL As String = "△"
    Public Const SYMBOL_RESULT_BAD As String = "×"

    '成績判定用の基準点
    Private vRateGood As Integer = 0
    Private vRateNormal As Integer = 0
    Private vRateBad As Integer = 0

    Public Enum RESULT_JUDGE
        Good
        Normal
        Bad
    End Enum

    Public Sub New()
    End Sub
    Public Property RateGood() As Integer
        Get
            Return vRateGood
        End Get
        Set(ByVal Value As Integer)
            vRateGood = Value
        End Set
    End Property
    Public Property RateNormal() As Integer
        Get
            Return vRateNormal
        End Get
        Set(ByVal Value As Integer)
            vRateNormal = Value
        End Set
    End Property
    Public Property RateBad() As Integer
        Get
            Return vRateBad
        End Get
        Set(ByVal Value As Integer)
            vRateBad = Value
        End Set
    End Property

    ''' <summary>
    ''' Bands are inclusive upper limits checked from the bottom up: with RateBad 40 and RateNormal
    ''' 70, a score of -1 gives an empty string, 40 gives ×, 41 and 70 give △, and 71 gives ◯.
    ''' RateGood is not part of the comparison. If RateNormal is not above RateBad, the △ band never
    ''' matches.
    ''' </summary>
    Public Overloads Function getResultSymbol(ByVal pRate As Integer) As String
        Try
            If pRate < 0 Then
                Return String.Empty
            ElseIf pRate <= vRateBad Then
                Return SYMBOL_RESULT_BAD
            ElseIf pRate <= vRateNormal Then
                Return SYMBOL_RESULT_NORMAL
            Else
                Return SYMBOL_RESULT_GOOD
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Overloads Function getResultSymbol(ByVal pJudge As RESULT_JUDGE) As String
        Try
            Select Case pJudge
                Case RESULT_JUDGE.Good
                    Return SYMBOL_RESULT_GOOD
                Case RESULT_JUDGE.Normal
                    Return SYMBOL_RESULT_NORMAL
                Case RESULT_JUDGE.Bad
                    Return SYMBOL_RESULT_BAD
                ' Reached only when an integer outside the three members has been cast to
                ' RESULT_JUDGE.
                Case Else
                    Return String.Empty
            End Select

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Any other string, including an empty one, matches no case and falls out of the Select, so
    ''' the function returns the enum default 0, which is Good.
    ''' </summary>
    Public Shared Function getResultFromSymbol(ByVal pSymbol As String) As RESULT_JUDGE
        Select Case pSymbol
            Case SYMBOL_RESULT_GOOD
                Return RESULT_JUDGE.Good
            Case SYMBOL_RESULT_NORMAL
                Return RESULT_JUDGE.Normal
            Case SYMBOL_RESULT_BAD
                Return RESULT_JUDGE.Bad
        End Select
    End Function

    Public Shared Function getData(ByVal pConn As OleDbConnection) As fbResultSymbol
        Dim fbCmd As OleDbCommand = Nothing
        Dim fbDr As OleDbDataReader = Nothing
        Dim rtn_data As fbResultSymbol = Nothing
        Try
            fbCmd = pConn.CreateCommand()
            ' Only the first row returned is read; if the table has no rows the result is Nothing.
            fbCmd.CommandText = "SELECT * FROM fb_rate "
            fbDr = fbCmd.ExecuteReader()
            If fbDr.Read Then
                Return getItem(fbDr)
            Else
                Return Nothing
            End If
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs even after the Return inside the Try, so the reader and command are handed to
            ' DestroyDB on every path.
            DestroyDB(fbDr, fbCmd)
        End Try
    End Function
    Private Shared Function getItem(ByVal pDr As OleDbDataReader) As fbResultSymbol
        Dim rtn_data As fbResultSymbol = Nothing
        Try
            rtn_data = New fbResultSymbol
            ' Each column is read with 0 passed as the helper's fallback value.
            rtn_data.RateGood = getDataFromDataReader(pDr, "rate_good", False, 0)
            rtn_data.RateNormal = getDataFromDataReader(pDr, "rate_normal", False, 0)
            rtn_data.RateBad = getDataFromDataReader(pDr, "rate_bad", False, 0)
            Return rtn_data
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Sub setData(ByVal pConn As OleDbConnection)
        Dim fbCmd As OleDbCommand = Nothing
        Try
            fbCmd = pConn.CreateCommand()
            ' No WHERE clause, so every row of fb_rate receives the same three values.
            fbCmd.CommandText = "UPDATE fb_rate " & _
            "SET rate_good = @p_rate_good, rate_normal = @p_rate_normal, rate_bad = @p_rate_bad "
            ' OleDb binds parameters by position rather than by name, so these three calls must
            ' stay in the same order as the placeholders in the SQL.
            fbCmd = setDbParameter(fbCmd, "p_rate_good", Me.vRateGood)
            fbCmd = setDbParameter(fbCmd, "p_rate_normal", Me.vRateNormal)
            fbCmd = setDbParameter(fbCmd, "p_rate_bad", Me.vRateBad)
            fbCmd.ExecuteNonQuery()
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(Nothing, fbCmd)
        End Try
    End Sub

End Class
End Namespace
