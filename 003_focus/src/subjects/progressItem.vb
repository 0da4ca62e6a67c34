' Loads, saves and transfers learning courses, each stored as a t_progress row (code and name)
' with t_progress_rec rows (one per step), and feeds course names to combo boxes. The shared
' readers (getData, getAllNameData, getAllProgressData, getPatternName, getMaxNo, isHavingPlan)
' query the connection and release their reader and command through DestroyDB. The instance
' writers AddData and DeleteData touch both tables and join a caller's transaction or open their
' own, and UpdateData chains them into one replace. Export writes courses to a Shift_JIS text file
' with a version header, and Import checks that header before ImportInfo inserts each row as a new
' course.
Namespace subjects
Public Class progressItem
    Public Const UNDEFINED_PROGRESS_CODE As Integer = -1
    Public Const BASIC_PATTERN_CODE As Integer = 0
    Public Const CHECK_RECHECK_CODE As Integer = 1
    Public Const FOR_TEST_CODE As Integer = 2
    ''' <summary>
    ''' Expected field count of one exported row: two leading fields (code, name) plus one flag per
    ''' step level from STEP_LEVEL.Learning through 3 inclusive, matching what Export writes and
    ''' what ImportInfo requires before it accepts a row.
    ''' </summary>
    Public Const ITEMS_COUNT_CURRENT As Integer = 2 + (3 - CInt(STEP_LEVEL.Learning) + 1)

    ''' <summary>
    ''' New instances default to BASIC_PATTERN_CODE until a loader or caller assigns a code.
    ''' </summary>
    Private vProgressCode As Integer = progressItem.BASIC_PATTERN_CODE
    Public Property ProgressCode As Integer
        Get
            Return vProgressCode
        End Get
        Set(ByVal value As Integer)
            vProgressCode = value
        End Set
    End Property

    Private vProgressName As String = String.Empty
    Public Property ProgressName As String
        Get
            Return vProgressName
        End Get
        Set(ByVal value As String)
            vProgressName = value
        End Set
    End Property

    ''' <summary>
    ''' Step numbers of the course as boxed Integers, Nothing until a loader or caller assigns a
    ''' list; AddData and Export enumerate it, so it must be set before they run.
    ''' </summary>
    Private vItems As ArrayList = Nothing
    Public Property Items As ArrayList
        Get
            Return vItems
        End Get
        Set(ByVal value As ArrayList)
            vItems = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one course from a join of t_progress and t_progress_rec, so a course with no step
    ''' rows yields Nothing even when its t_progress row exists.
    ''' </summary>
    Public Shared Function getData( _
        ByVal pConn As OleDb.OleDbConnection, _
        ByVal pProgressCode As Integer) As progressItem

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing
        Dim cnt As Integer = 0

        Dim pItem As progressItem = Nothing

        Try
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT t_progress.progress_name,t_progress_rec.* " + _
                                "FROM t_progress,t_progress_rec " + _
                                "WHERE t_progress.progress_code = t_progress_rec.progress_code " + _
                                "AND t_progress.progress_code = @p_progress_code " + _
                                "ORDER BY t_progress_rec.step "
            myCmd = setDbParameter(myCmd, "p_progress_code", pProgressCode)
            myData = myCmd.ExecuteReader
            Do While myData.Read
                ' Only the first row creates the item and reads the name, because every joined row
                ' repeats the same progress_name; later rows add only their step.
                If cnt < 1 Then
                    pItem = New progressItem
                    pItem.Items = New ArrayList
                    pItem.ProgressCode = pProgressCode
                    pItem.ProgressName = getDataFromDataReader(myData, "progress_name", False, String.Empty)
                End If
                ' Rows arrive ordered by step, so Items holds the steps in ascending order.
                pItem.Items.Add(getDataFromDataReader(myData, "step", False, 0))
                cnt += 1
            Loop
            ' Stays Nothing when the query returns no rows.
            Return pItem
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw New focus.et7Exception(et7Exception.ERROR_DIV.Warning, 23, False, "学習コース情報取得時にエラーが発生しました。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns clsCodeName pairs for every course in code order, without loading steps; the combo
    ''' box initializers depend on this order.
    ''' </summary>
    Public Shared Function getAllNameData(ByVal pConn As OleDb.OleDbConnection) As ArrayList

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing

        Dim pItem As clsCodeName
        Dim recItem As ArrayList = Nothing

        Try
            recItem = New ArrayList
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT progress_code,progress_name FROM t_progress ORDER BY progress_code "
            myData = myCmd.ExecuteReader
            Do While myData.Read
                pItem = New clsCodeName
                pItem.Code = getDataFromDataReader(myData, "progress_code", False, 0)
                pItem.Name = getDataFromDataReader(myData, "progress_name", False, String.Empty)
                recItem.Add(pItem)
            Loop
            Return recItem
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Each entry is a full progressItem from getData, so this runs one extra query per course
    ''' while the outer reader is still open on the same connection; a course without step rows adds
    ''' a Nothing entry.
    ''' </summary>
    Public Shared Function getAllProgressData(ByVal pConn As OleDb.OleDbConnection) As ArrayList

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing

        Dim recItem As ArrayList = Nothing

        Try
            recItem = New ArrayList
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT progress_code,progress_name FROM t_progress ORDER BY progress_code "
            myData = myCmd.ExecuteReader
            Do While myData.Read
                recItem.Add(getData(pConn, getDataFromDataReader(myData, "progress_code", False, 0)))
            Loop
            Return recItem
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Uses the shared conn rather than a passed connection. Tag keeps the clsCodeName list in the
    ''' same order as the displayed names, so SelectedIndex also indexes Tag to recover a course
    ''' code.
    ''' </summary>
    Public Shared Function initializeProgressComboBox(ByVal pCmb As ComboBox) As ComboBox

        Dim pData As ArrayList = Nothing
        Dim pItem As clsCodeName

        Try
            pCmb.Items.Clear()
            pData = getAllNameData(conn)
            For Each pItem In pData
                pCmb.Items.Add(pItem.Name)
            Next
            pCmb.Tag = pData
            ' Selects the first course when any exist; with none, index -1 leaves the box empty.
            If pCmb.Items.Count > 0 Then
                pCmb.SelectedIndex = 0
            Else
                pCmb.SelectedIndex = -1
            End If

            Return pCmb
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same steps as initializeProgressComboBox for a ToolStripComboBox; Tag again holds the
    ''' clsCodeName list aligned with the displayed names.
    ''' </summary>
    Public Shared Function initializeProgressToolStripComboBox(ByVal pCmb As ToolStripComboBox) As ToolStripComboBox

        Dim pData As ArrayList = Nothing
        Dim pItem As clsCodeName

        Try
            pCmb.Items.Clear()
            pData = getAllNameData(conn)
            For Each pItem In pData
                pCmb.Items.Add(pItem.Name)
            Next
            pCmb.Tag = pData
            If pCmb.Items.Count > 0 Then
                pCmb.SelectedIndex = 0
            Else
                pCmb.SelectedIndex = -1
            End If

            Return pCmb
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads only t_progress, so the name is found even for a course with no steps; an unknown code
    ''' gives String.Empty instead of an error.
    ''' </summary>
    Public Shared Function getPatternName( _
        ByVal pConn As OleDb.OleDbConnection, _
        ByVal pProgressCode As Integer) As String

        Dim ans As String = Nothing
        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing

        Try
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT progress_name FROM t_progress WHERE progress_code = @p_progress_code "
            myCmd = setDbParameter(myCmd, "p_progress_code", pProgressCode)
            myData = myCmd.ExecuteReader
            If myData.Read Then
                ans = getDataFromDataReader(myData, "progress_name", False, String.Empty)
                Return ans
            Else
                Return String.Empty
            End If
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw New focus.et7Exception(et7Exception.ERROR_DIV.Critical, 141, _
                                False, _
                                "学習コース情報の取得時にエラーが発生しました。", _
                                MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Used by ImportInfo to issue the next free code as MAX + 1; the result of the empty-table
    ''' case comes from getDataFromDataReader with the default 0.
    ''' </summary>
    Public Shared Function getMaxNo(ByVal pConn As OleDb.OleDbConnection) As Integer
        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing

        Try
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT MAX(progress_code) AS maxno FROM t_progress "
            myData = myCmd.ExecuteReader
            ' An aggregate query yields one row, so the else branch covers a reader that returns
            ' nothing, reported with the same error as a query failure.
            If myData.Read Then
                Return getDataFromDataReader(myData, "maxno", True, 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 240, _
                                        False, _
                                        "学習コースデータ取得中にエラーが発生しました。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 240, _
                                    False, _
                                    "学習コースデータ取得中にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Removes the course identified by ProgressCode from both tables. With pTr given, the work
    ''' joins that transaction and the caller commits or rolls back; without it, this method opens,
    ''' commits or rolls back, and disposes its own.
    ''' </summary>
    Public Sub DeleteData( _
        ByVal pConn As OleDb.OleDbConnection, _
        Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myTransaction As OleDb.OleDbTransaction = Nothing

        Try
            myTransaction = pTr
            If myTransaction Is Nothing Then
                myTransaction = pConn.BeginTransaction
            End If
            myCmd = pConn.CreateCommand
            myCmd.Transaction = myTransaction
            myCmd.CommandText = "DELETE FROM t_progress WHERE progress_code = @p_progress_code "
            myCmd = setDbParameter(myCmd, "p_progress_code", Me.ProgressCode)
            myCmd.ExecuteNonQuery()
            ' The command is reused, so the parameter added for the first DELETE is still in its
            ' collection when the second statement runs.
            myCmd.CommandText = "DELETE FROM t_progress_rec WHERE progress_code = @p_proress_code "
            myCmd.ExecuteNonQuery()
            ' Commits only a transaction this method opened; a caller's transaction stays open for
            ' the caller's later steps.
            If pTr Is Nothing Then
                myTransaction.Commit()
            End If
        Catch ex As et7Exception
            If pTr Is Nothing AndAlso myTransaction IsNot Nothing Then
                myTransaction.Rollback()
            End If
            Throw ex
        Catch ex As Exception
            If pTr Is Nothing AndAlso myTransaction IsNot Nothing Then
                myTransaction.Rollback()
            End If
            Throw ex
        Finally
            ' Only a transaction owned here goes to DestroyDB, so a caller's transaction stays
            ' usable after return.
            If pTr Is Nothing Then
                DestroyDB(Nothing, myCmd, myTransaction)
            Else
                DestroyDB(Nothing, myCmd, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the t_progress row and then one t_progress_rec row per entry in Items, all in one
    ''' transaction that is either the caller's or opened here. Items must not be Nothing; an empty
    ''' list inserts the course with no steps, which getData then cannot load back.
    ''' </summary>
    Public Sub AddData( _
        ByVal pConn As OleDb.OleDbConnection, _
        Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myTransaction As OleDb.OleDbTransaction = Nothing

        Try
            myTransaction = pTr
            If myTransaction Is Nothing Then
                myTransaction = pConn.BeginTransaction
            End If
            myCmd = pConn.CreateCommand
            myCmd.Transaction = myTransaction
            ' Both INSERTs use positional VALUES without column names, so the parameter order must
            ' follow the table column order.
            myCmd.CommandText = "INSERT INTO t_progress VALUES ( " + _
                                        "@p_progress_code, @p_progress_name ) "
            myCmd = setDbParameter(myCmd, "p_progress_code", Me.ProgressCode)
            myCmd = setDbParameter(myCmd, "p_progress_name", Me.ProgressName)
            myCmd.ExecuteNonQuery()
            myCmd.CommandText = "INSERT INTO t_progress_rec VALUES ( " + _
                                        "@p_progress_code, @p_step ) "
            Dim itm As Integer
            For Each itm In Me.Items
                ' setDbParameter adds to the collection, so clearing before each row stops earlier
                ' parameters from piling up on the reused command.
                myCmd.Parameters.Clear()
                myCmd = setDbParameter(myCmd, "p_progress_code", Me.ProgressCode)
                myCmd = setDbParameter(myCmd, "p_step", itm)
                myCmd.ExecuteNonQuery()
            Next
            If pTr Is Nothing Then
                myTransaction.Commit()
            End If
        Catch ex As et7Exception
            If pTr Is Nothing AndAlso myTransaction IsNot Nothing Then
                myTransaction.Rollback()
            End If
            Throw ex
        Catch ex As Exception
            If pTr Is Nothing AndAlso myTransaction IsNot Nothing Then
                myTransaction.Rollback()
            End If
            Throw ex
        Finally
            If pTr Is Nothing Then
                DestroyDB(Nothing, myCmd, myTransaction)
            Else
                DestroyDB(Nothing, myCmd, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces a stored course by deleting its rows and inserting the current state in one
    ''' transaction: if AddData fails after DeleteData, the rollback restores the old rows. Passing
    ''' the transaction keeps both helpers from committing on their own.
    ''' </summary>
    Public Sub UpdateData(ByVal pConn As OleDb.OleDbConnection)
        Dim myTransaction As OleDb.OleDbTransaction = Nothing

        Try
            myTransaction = pConn.BeginTransaction
            DeleteData(pConn, myTransaction)
            AddData(pConn, myTransaction)
            myTransaction.Commit()
        Catch ex As et7Exception
            If myTransaction IsNot Nothing Then myTransaction.Rollback()
            Throw ex
        Catch ex As Exception
            If myTransaction IsNot Nothing Then myTransaction.Rollback()
            Throw ex
        Finally
            ' The transaction was always opened here, so it is always disposed here.
            DestroyDB(Nothing, Nothing, myTransaction)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Shift_JIS file that starts with the version line Import checks, then one row per
    ''' course: quoted code, trimmed quoted name, then a quoted "1" or "0" for each step level from
    ''' Learning to 3, according to whether Items holds that step. For example, Items {Learning}
    ''' gives "1" in the first flag and "0" in the rest. Any existing file is overwritten.
    ''' </summary>
    Public Shared Sub Export(ByVal path As String, ByVal items As ArrayList)
        Dim enc As Text.Encoding = Nothing
        Dim sr As IO.StreamWriter = Nothing
        Dim step_level As STEP_LEVEL = STEP_LEVEL.Learning
        Dim prog As progressItem = Nothing
        Dim output As Text.StringBuilder = Nothing


        Try
            enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            sr = New IO.StreamWriter(path, False, enc)
            sr.WriteLine("focus Export prData ver 1.1")
            For Each prog In items
                output = New Text.StringBuilder
                output.Append(getAppendedDoubleQuote(prog.ProgressCode.ToString))
                output.Append(",")
                output.Append(getAppendedDoubleQuote(prog.ProgressName.Trim))
                For step_level = STEP_LEVEL.Learning To CType(3, STEP_LEVEL)
                    output.Append(",")
                    If prog.Items.Contains(Convert.ToInt32(step_level)) Then
                        output.Append(getAppendedDoubleQuote("1"))
                    Else
                        output.Append(getAppendedDoubleQuote("0"))
                    End If
                Next
                sr.WriteLine(output.ToString)
            Next
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New focus.et7Exception(et7Exception.ERROR_DIV.Critical, 244, _
                                                False, "学習コースのファイル出力中にエラーが発生しました。", _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' Close errors are swallowed so they cannot replace an exception already thrown from
            ' the Try block.
            If Not sr Is Nothing Then
                Try
                    sr.Close()
                Catch ex2 As Exception
                End Try
                sr = DestroyObject(sr)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first line to check the format, closes the reader, then lets ImportInfo
    ''' reopen the file and do the inserts; a missing file or any other header raises a
    ''' warning-level et7Exception.
    ''' </summary>
    Public Shared Sub Import(ByVal path As String, ByVal pConn As OleDb.OleDbConnection)
        Dim enc As Text.Encoding = Nothing
        Dim finfo As IO.FileInfo = Nothing
        Dim sr As IO.StreamReader = Nothing
        Dim version As String = String.Empty

        Try
            'ファイル存在チェック
            finfo = New System.IO.FileInfo(path)
            If Not finfo.Exists Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 69, _
                                        False, _
                                        "ファイル[" + path + "]が存在しません。", _
                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If

            'ファイルを開く
            enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            sr = New System.IO.StreamReader(path, enc)

            'バージョン確認
            version = sr.ReadLine
            ' Sets sr to Nothing right after disposing it so the Finally block does not close it a
            ' second time.
            sr.Close()
            sr.Dispose()
            sr = Nothing

            'バージョンに対応した出力
            If version = "focus Export prData ver 1.1" Then
                ImportInfo(path, pConn)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 76, _
                                        False, _
                                        "ファイル[" + path + "]は学習コースファイルではありません。ご確認ください。", _
                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            If Not sr Is Nothing Then
                Try
                    sr.Close()
                Catch ex As Exception

                End Try
                DestroyObject(sr)
            End If
            DestroyObject(finfo)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts each valid row of the file as a new course. Reading stops at the first empty line or
    ''' at end of file, the header line is skipped, and rows with a field count other than
    ''' ITEMS_COUNT_CURRENT are ignored without error.
    ''' </summary>
    Private Shared Sub ImportInfo(ByVal path As String, ByVal pConn As OleDb.OleDbConnection)
        Dim sr As IO.StreamReader = Nothing
        Dim enc As Text.Encoding = Nothing
        Dim line As String = String.Empty
        Dim dataItems() As String = Nothing
        Dim itm As progressItem = Nothing
        Dim step_level As STEP_LEVEL = STEP_LEVEL.Learning

        Try
            enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            sr = New System.IO.StreamReader(path, enc)
            line = sr.ReadLine
            Do Until line = String.Empty
                If line <> "focus Export prData ver 1.1" Then
                    dataItems = SplitByComma(line, True)
                    If dataItems.Count = ITEMS_COUNT_CURRENT Then
                        itm = New progressItem
                        itm.Items = New ArrayList
                        ' The code field of the row is not used; the course gets a fresh code
                        ' below, so importing the same file twice creates duplicate courses under
                        ' new codes.
                        itm.ProgressName = dataItems(1)
                        For step_level = STEP_LEVEL.Learning To CType(3, STEP_LEVEL)
                            ' Reads the flag for each step level from field index step_level + 1
                            ' and keeps the step only when the flag is exactly "1".
                            If dataItems(step_level + 1) = "1" Then
                                itm.Items.Add(CInt(step_level))
                            End If
                        Next
                        ' The code comes from MAX + 1 just before the insert, so each imported row
                        ' gets the next number after the previous one.
                        itm.ProgressCode = getMaxNo(pConn) + 1
                        ' Called without a transaction, so each course commits separately; if a
                        ' later row fails, the rows already inserted remain.
                        itm.AddData(pConn)
                    End If
                End If
                line = sr.ReadLine
            Loop
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New focus.et7Exception(et7Exception.ERROR_DIV.Critical, 245, _
                                                False, "学習コースデータのインポート中にエラーが発生しました。", _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            If Not sr Is Nothing Then
                Try
                    sr.Close()
                Catch ex As Exception

                End Try
                DestroyObject(sr)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether any t_plan row refers to the course through pattern_code, which lets callers
    ''' see whether a course is in use by plans; a missing reader row counts as no plans.
    ''' </summary>
    Public Shared Function isHavingPlan(ByVal pConn As OleDb.OleDbConnection, _
                                        ByVal pProgressCode As Integer) As Boolean

        Dim myCmd As OleDb.OleDbCommand = Nothing
        Dim myData As OleDb.OleDbDataReader = Nothing

        Try
            myCmd = pConn.CreateCommand
            myCmd.CommandText = "SELECT COUNT(*) AS cnt FROM t_plan WHERE pattern_code = @p_pattern_code"
            myCmd = setDbParameter(myCmd, "p_pattern_code", pProgressCode)
            myData = myCmd.ExecuteReader
            If myData.Read Then
                If getDataFromDataReader(myData, "cnt", True, 0) > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As focus.et7Exception
            Throw ex
        Catch ex As Exception
            Throw New focus.et7Exception(et7Exception.ERROR_DIV.Critical, 360, _
                                    False, _
                                    "学習コースレコードの検査時にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(myData, myCmd, Nothing)
        End Try
    End Function

End Class
End Namespace
