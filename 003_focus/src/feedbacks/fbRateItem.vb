' Holds the fb_rate settings row as two Hashtables: rate thresholds keyed by RATE_DIV and level
' display names keyed by LEVEL_DIV. getItem fills them from the first row, or returns Nothing when
' the table is empty, and getRate classifies a percentage against the thresholds.
Option Explicit On
Option Strict On

Namespace feedbacks

Public Class fbRateItem

  ''' <summary>
  ''' Unknown is never stored as a key; getRate returns it only when the value exceeds every
  ''' threshold.
  ''' </summary>
  Public Enum RATE_DIV
    Unknown
    Good
    Normal
    Bad
  End Enum

  Public Enum LEVEL_DIV
    Unknown
    Easy
    Normal
    Hard
  End Enum

  Private vSubItems As Hashtable = Nothing
  Private vLevelNames As Hashtable = Nothing

  Public Property SubItems() As System.Collections.Hashtable
    Get
      Return Me.vSubItems
    End Get
    Set(ByVal value As System.Collections.Hashtable)
      Me.vSubItems = value
    End Set
  End Property

  Public Property LevelNames() As System.Collections.Hashtable
    Get
      Return Me.vLevelNames
    End Get
    Set(ByVal value As System.Collections.Hashtable)
      Me.vLevelNames = value
    End Set
  End Property

  Public Shared Function getItem(ByVal pConn As OleDb.OleDbConnection) As fbRateItem

    Dim cmd As OleDb.OleDbCommand = Nothing
    Dim dr As OleDb.OleDbDataReader = Nothing
    Dim ret As fbRateItem = Nothing

    Try

      cmd = pConn.CreateCommand
      cmd.CommandText = "SELECT * FROM fb_rate "
      dr = cmd.ExecuteReader

      ' Only the first row is used; any further rows are ignored.
      If dr.Read Then

        ret = New fbRateItem
        ret.SubItems = New Hashtable
        ret.SubItems.Add(RATE_DIV.Good, getDataFromDataReader(dr, "rate_good", True, 0))
        ret.SubItems.Add(RATE_DIV.Normal, getDataFromDataReader(dr, "rate_normal", True, 0))
        ret.SubItems.Add(RATE_DIV.Bad, getDataFromDataReader(dr, "rate_bad", True, 0))

        ret.LevelNames = New Hashtable
        ret.LevelNames.Add(LEVEL_DIV.Easy, getDataFromDataReader(dr, "level_esy_name", True, String.Empty))
        ret.LevelNames.Add(LEVEL_DIV.Normal, getDataFromDataReader(dr, "level_nml_name", True, String.Empty))
        ret.LevelNames.Add(LEVEL_DIV.Hard, getDataFromDataReader(dr, "level_dif_name", True, String.Empty))

      End If

      Return ret

    Catch ex As et7Exception
      Throw ex
    Catch ex As Exception
      Throw ex
    Finally
      DestroyDB(dr, cmd, Nothing)
    End Try

  End Function

  Public Function getRate(ByVal pRate As Integer) As RATE_DIV
    Try
      ' Thresholds are upper bounds checked from Bad upward, which assumes Bad ≤ Normal ≤ Good.
      ' With 40, 70 and 100, a rate of 55 is Normal and 101 is Unknown. SubItems must have been
      ' filled by getItem.
      If pRate <= CType(Me.SubItems(RATE_DIV.Bad), Integer) Then Return RATE_DIV.Bad
      If pRate <= CType(Me.SubItems(RATE_DIV.Normal), Integer) Then Return RATE_DIV.Normal
      If pRate <= CType(Me.SubItems(RATE_DIV.Good), Integer) Then Return RATE_DIV.Good
      Return RATE_DIV.Unknown
    Catch ex As Exception
      Throw ex
    End Try
  End Function

End Class

End Namespace
