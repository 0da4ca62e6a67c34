' Holds one row of the m_step table (step code, name, print mode and score mode) and provides
' shared methods that read and update that table over a connection the caller supplies. getAllData
' and getData build stepItem objects from rows. setPrintMode and setScoreMode each write one
' column back for one step without needing an instance. Every method follows the same pattern: an
' et7Exception passes through unchanged, any other exception is wrapped in a Critical
' et7Exception, and DestroyDB in Finally releases the reader and command whether or not the query
' succeeded.
Imports focus.modDB

Namespace subjects
Public Class stepItem

    ''' <summary>
    ''' Stored as an integer in m_step.print_div; a new instance defaults to Both (0).
    ''' </summary>
    Enum PRINTING_MODE As Integer
        Both = 0        '両方
        Questioning = 1 '出題用のみ
        Scoring = 2     '採点用のみ
    End Enum

    ''' <summary>
    ''' Stored as an integer in m_step.score_div; Allow (0) is the default for a new instance.
    ''' </summary>
    Enum SCORE_MODE As Integer
        Allow = 0           '採点する
        Nallow = 1          '採点しない
    End Enum

    ''' <summary>
    ''' These defaults make a new instance mean step 0 with an empty name, Both printing and scoring
    ''' allowed, until a loader fills it from a row.
    ''' </summary>
    Private vStepCode As Integer = 0                            'ステップコード
    Private vStepName As String = String.Empty                  'ステップ名称
    Private vPrintMode As PRINTING_MODE = PRINTING_MODE.Both    'プリント種別
    Private vScoreMode As SCORE_MODE = SCORE_MODE.Allow         '採点種別

    'ステップコード
    Public Property StepCode() As Integer
        Get
            Return vStepCode
        End Get
        Set(ByVal value As Integer)
            vStepCode = value
        End Set
    End Property

    'ステップ名称
    Public Property StepName() As String
        Get
            Return vStepName
        End Get
        Set(ByVal value As String)
            vStepName = value
        End Set
    End Property

    'プリント種別
    Public Property PrintMode() As PRINTING_MODE
        Get
            Return vPrintMode
        End Get
        Set(ByVal value As PRINTING_MODE)
            vPrintMode = value
        End Set
    End Property

    '採点種別
    Public Property ScoreMode() As SCORE_MODE
        Get
            Return vScoreMode
        End Get
        Set(ByVal value As SCORE_MODE)
            vScoreMode = value
        End Set
    End Property

    '============================================================
    '[概  要]ステップ情報の取得
    '[説  明]ステップ情報を取得する
    '[備  考]
    '============================================================
    Public Shared Function getAllData(ByVal pConn As OleDb.OleDbConnection) As ArrayList
        ' cm and dr start as Nothing so the Finally block can pass them to DestroyDB even when
        ' CreateCommand or ExecuteReader throws early.
        Dim cm As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim rtn As ArrayList = Nothing

        Try
            cm = pConn.CreateCommand()
            ' Rows come back in ascending step order, so callers get the list already sorted by
            ' step code.
            cm.CommandText = "SELECT * FROM m_step ORDER BY step "
            dr = cm.ExecuteReader()

            ' An empty m_step table yields an empty list, not Nothing.
            rtn = New ArrayList

            Do While (dr.Read())
                Dim tmpData As New stepItem
                tmpData.StepCode = getDataFromDataReader(dr, "step", False, 0)
                tmpData.StepName = getDataFromDataReader(dr, "name", False, String.Empty)
                ' CType to an enum does not check the range, so a print_div value outside 0 to 2,
                ' such as 5, becomes an undefined PRINTING_MODE rather than an error.
                tmpData.PrintMode = CType(getDataFromDataReader(dr, "print_div", False, 0), PRINTING_MODE)
                tmpData.ScoreMode = CType(getDataFromDataReader(dr, "score_div", False, 0), SCORE_MODE)

                rtn.Add(tmpData)
            Loop

            Return rtn

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   179, _
                                   False, _
                                   "プリント種別情報取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' Runs after Return as well, so the reader is closed before the caller gets the list
            ' of already filled stepItem objects.
            DestroyDB(dr, cm, Nothing)
        End Try
    End Function

    '============================================================
    '[概  要]プリント種別情報の更新
    '[説  明]ステップ別のプリント種別を更新する
    '[備  考]
    '============================================================
    Public Shared Sub setPrintMode(ByVal pConn As OleDb.OleDbConnection, ByVal pStepCode As Integer, ByVal pPrintMode As PRINTING_MODE)
        Dim cm As OleDb.OleDbCommand = Nothing

        Try
            cm = pConn.CreateCommand()
            ' OleDb binds parameters by position, so the two setDbParameter calls below must stay
            ' in the same order as the placeholders in this text, print_div first and step second.
            cm.CommandText = "UPDATE m_step SET print_div = @p_print_div WHERE step = @p_step "
            cm = setDbParameter(cm, "p_print_div", pPrintMode)
            cm = setDbParameter(cm, "p_step", pStepCode)
            ' The affected row count is ignored, so a step code with no row in m_step updates
            ' nothing and raises no error.
            cm.ExecuteNonQuery()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   180, _
                                   False, _
                                   "プリント種別情報の更新時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, cm, Nothing)
        End Try
    End Sub

    '============================================================
    '[概  要]ステップ別採点情報設定
    '[説  明]ステップ別採点情報を設定する
    '[備  考]
    '============================================================
    Public Shared Sub setScoreMode(ByVal pConn As OleDb.OleDbConnection, ByVal pStepCode As Integer, ByVal pScoreMode As SCORE_MODE)
        Dim cm As OleDb.OleDbCommand = Nothing

        Try
            cm = pConn.CreateCommand()
            ' Same shape as setPrintMode but writes score_div; the parameter order again matches
            ' the placeholder order.
            cm.CommandText = "UPDATE m_step SET score_div = @p_score_div WHERE step = @p_step "
            cm = setDbParameter(cm, "p_score_div", pScoreMode)
            cm = setDbParameter(cm, "p_step", pStepCode)
            ' As in setPrintMode, an unknown step code silently changes no rows.
            cm.ExecuteNonQuery()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   263, _
                                   False, _
                                   "プリント種別情報の更新時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, cm, Nothing)
        End Try
    End Sub

    '============================================================
    '[概  要]難易情報の取得
    '[説  明]難易情報を取得する
    '[備  考]
    '============================================================
    Public Shared Function getData(ByVal pConn As OleDb.OleDbConnection, _
                                   ByVal pStepCode As Integer) As stepItem
        Dim rtn As stepItem = Nothing
        Dim cm As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing

        Try
            cm = pConn.CreateCommand()
            ' The step is filtered by the parameter, and only the first row the reader returns is
            ' used below.
            cm.CommandText = "SELECT * FROM m_step WHERE step = @p_step "
            cm = setDbParameter(cm, "p_step", pStepCode)

            dr = cm.ExecuteReader()

            If (dr.Read()) Then
                rtn = New stepItem
                ' StepCode is taken from the argument rather than the row; the WHERE clause makes
                ' the two equal.
                rtn.StepCode = pStepCode
                rtn.StepName = getDataFromDataReader(dr, "name", False, String.Empty)
                rtn.PrintMode = CType(getDataFromDataReader(dr, "print_div", False, 0), PRINTING_MODE)
                rtn.ScoreMode = CType(getDataFromDataReader(dr, "score_div", False, 0), SCORE_MODE)
                Return rtn
            Else
                ' A missing step is an error here, unlike the empty list from getAllData:
                ' getData(conn, 99) with no step 99 throws this Critical et7Exception, which the
                ' next Catch passes on unchanged after Finally has closed the reader.
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   278, _
                                   False, _
                                   "難易情報の取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, _
                                   278, _
                                   False, _
                                   "難易情報の取得時にエラーが発生しました。", _
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(dr, cm, Nothing)
        End Try
    End Function
End Class
End Namespace
