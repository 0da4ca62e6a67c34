' Loads teacher rows from the m_teacher table into teacherItem objects, fills a ComboBox with
' their names, and writes teachers back one at a time or from a comma-separated Shift_JIS file.
' Each read opens a command and reader on the caller's connection and hands every row to getItem.
' DestroyDB releases the command and reader in the Finally block whether or not the query
' succeeds. importData drives the write path: each valid line becomes a teacherItem, and isExists
' decides whether Update or Add runs for it, so a line either replaces the name of an existing
' code or inserts a new teacher.
Imports System.Text
Imports focus.subjects
Imports focus.student

Namespace students

Public Class teacherItem

#Region "定数（インポートデータ用）"
    ''' <summary>
    ''' Number of comma-separated fields every import data line must have: the teacher code followed
    ''' by the teacher name.
    ''' </summary>
    Private Const IMPORT_FIELD_COUNT As Integer = 2                          '（インポート）項目数
#End Region

#Region "メンバ変数"
    Private vTeacherCode As Integer = 0
    Private vTeacherName As String = String.Empty
#End Region

#Region "プロパティ"

    Public Property TeacherCode() As Integer
        Get
            Return vTeacherCode
        End Get
        Set(ByVal value As Integer)
            vTeacherCode = value
        End Set
    End Property
    Public Property TeacherName() As String
        Get
            Return vTeacherName
        End Get
        Set(ByVal value As String)
            vTeacherName = value
        End Set
    End Property

#End Region

#Region "shared関数"

    ''' <summary>
    ''' 教師テーブルから、すべての教師を取得する
    ''' </summary>
    Public Shared Function getAllData(pConn As OleDb.OleDbConnection) As ArrayList
        ' Returns an empty ArrayList rather than Nothing when the table has no rows, and items
        ' come back in teacher_code order because of the ORDER BY, which is also the order
        ' initializeComboBox lists the names in.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing
        Dim wRtn As ArrayList = Nothing

        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT * FROM m_teacher ORDER BY teacher_code "

            wDr = wCmd.ExecuteReader()

            wRtn = New ArrayList()
            While wDr.Read()
                wRtn.Add(getItem(wDr))
            End While

            Return wRtn
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try

    End Function

    ''' <summary>
    ''' コンボボックスの内容を初期化する
    ''' </summary>
    Public Shared Function initializeComboBox(pConn As OleDb.OleDbConnection, pCmb As ComboBox, Optional keepName As String = "") As ComboBox
        Dim wList As ArrayList
        Dim wIdx As Integer = 0

        Try
            pCmb.Items.Clear()
            wList = getAllData(pConn)

            ' The full item list is kept in Tag so that a combo index maps back to a teacherItem;
            ' Items and the Tag list are filled in the same order, so SelectedIndex 2 corresponds
            ' to the third teacherItem in Tag.
            pCmb.Tag = wList

            For Each wData As teacherItem In CType(pCmb.Tag, ArrayList)
                pCmb.Items.Add(wData.teacherName)
            Next

            ' Only the first item whose text equals keepName is selected, so when names repeat the
            ' one with the lowest teacher_code wins; when keepName is empty or matches nothing,
            ' SelectedIndex is not set here.
            If keepName <> String.Empty Then
                For Each wItem As String In pCmb.Items
                    If wItem = keepName Then
                        pCmb.SelectedIndex = wIdx
                        Exit For
                    End If
                    wIdx += 1
                Next
            End If

            Return pCmb

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 教師データを１件取得する
    ''' </summary>
    Private Shared Function getItem(pDr As OleDb.OleDbDataReader) As teacherItem
        ' Maps the reader's current row onto a new teacherItem, so callers must already have
        ' advanced the reader with Read; 0 and an empty string are the fallback values passed to
        ' getDataFromDataReader for the two columns.
        Dim wRtn As teacherItem = Nothing

        Try
            wRtn = New teacherItem()

            wRtn.teacherCode = getDataFromDataReader(pDr, "teacher_code", False, 0)
            wRtn.teacherName = getDataFromDataReader(pDr, "teacher_name", False, String.Empty)

            Return wRtn

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 教師データを１件取得する
    ''' </summary>
    Public Shared Function getData(pConn As OleDb.OleDbConnection, pTeacherCode As Integer) As teacherItem
        ' Looks a teacher up by code and returns Nothing instead of throwing when no row matches;
        ' only the first row read is turned into an item.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing

        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT * FROM m_teacher " & _
                               "WHERE teacher_code = @p_teacher_code "
            wCmd = setDbParameter(wCmd, "p_teacher_code", pTeacherCode)

            wDr = wCmd.ExecuteReader()

            If wDr.Read() Then
                Return getItem(wDr)
            Else
                Return Nothing
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try

    End Function

    ''' <summary>
    ''' Counts matching rows instead of loading them and returns True for a count of one or more;
    ''' importData uses it to choose between Update and Add.
    ''' </summary>
    Public Shared Function isExists(pConn As OleDb.OleDbConnection, pTeacherCode As Integer) As Boolean
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wDr As OleDb.OleDbDataReader = Nothing

        Try
            wCmd = pConn.CreateCommand()
            wCmd.CommandText = "SELECT COUNT(*) AS cnt FROM m_teacher " & _
                               "WHERE teacher_code = @p_teacher_code "
            wCmd = setDbParameter(wCmd, "p_teacher_code", pTeacherCode)

            wDr = wCmd.ExecuteReader()

            If wDr.Read() Then
                Return CType(getDataFromDataReader(wDr, "cnt", True, 0), Integer) > 0
            Else
                Return False
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(wDr, wCmd)
        End Try
    End Function

    ''' <summary>
    ''' Returns all collected error messages as one string, which is empty when every data line was
    ''' imported; a line with errors is skipped while later lines are still read and written.
    ''' </summary>
    Public Shared Function importData(pConn As OleDb.OleDbConnection, pFileName As String) As String
        Dim wSR As IO.StreamReader = Nothing
        Dim wLine As String = String.Empty
        Dim wCnt As Integer = 0
        Dim wItem As teacherItem = Nothing
        Dim wSplit() As String
        Dim wErr As Boolean
        Dim wErrMessage As StringBuilder = Nothing

        Try
            wSR = New IO.StreamReader(pFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            wLine = wSR.ReadLine()

            ' One teacherItem is reused for all lines, but a line reaches Update or Add only when
            ' both of its fields were assigned from that same line, so values left over from an
            ' earlier line are never written.
            wItem = New teacherItem()
            wErrMessage = New StringBuilder()

            ' ReadLine returns Nothing at end of file, and VB compares Nothing as equal to an
            ' empty string, so the loop ends at the end of the file or at the first blank line,
            ' whichever comes first.
            While wLine <> String.Empty
                wSplit = Split(wLine, ",")
                wErr = False

                If wCnt > 0 Then
                    ''データのカラム数確認
                    If wSplit.Count = IMPORT_FIELD_COUNT Then
                        ' The code and name checks run independently, so a line such as "x,"
                        ' collects two messages, one for the non-numeric code and one for the
                        ' empty name.
                        If IsNumeric(wSplit(0)) = True Then
                            wItem.teacherCode = CInt(wSplit(0))
                        Else
                            wErrMessage = getImportError(wErrMessage, wCnt, "教師コードが数値ではありません。")
                            wErr = True
                        End If
                        If wSplit(1) = String.Empty Then
                            wErrMessage = getImportError(wErrMessage, wCnt, "教師名が空欄です。")
                            wErr = True
                        Else
                            wItem.teacherName = wSplit(1)
                        End If
                    Else
                        ' Split uses a plain comma, so a name that itself contains a comma
                        ' produces three fields and the whole line is rejected here.
                        wErrMessage = getImportError(wErrMessage, wCnt, "項目数が正しくありません。")
                        wErr = True
                    End If

                    '' エラー無しの場合、インポート実行
                    If wErr = False Then
                        ' Existing codes get their name overwritten and new codes are inserted;
                        ' when a code appears on several valid lines, the last one decides the
                        ' stored name.
                        If isExists(pConn, wItem.teacherCode) = True Then
                            wItem.Update(pConn)
                        Else
                            wItem.Add(pConn)
                        End If
                    End If
                End If
                wCnt += 1
                wLine = wSR.ReadLine()
            End While
            Return wErrMessage.ToString()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            '' ShiftJISファイルが開かれたままにならないように...
            If wSR IsNot Nothing Then
                ' The reader is closed even when reading or a database call threw, and any error
                ' from closing is swallowed so that it cannot replace the exception already
                ' propagating.
                Try
                    wSR.Close()
                    wSR.Dispose()
                    wSR = Nothing
                Catch ex As Exception

                End Try
            End If
        End Try
    End Function

#End Region

#Region "publicメソッド"

    ''' <summary>
    ''' データを更新する
    ''' </summary>
    Public Sub Update(pConn As OleDb.OleDbConnection)
        ' Changes only teacher_name for the row keyed by vTeacherCode; a code with no matching row
        ' updates nothing and raises no error here.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wstrSQL As StringBuilder = Nothing
        Try
            wCmd = pConn.CreateCommand()
            wstrSQL = New StringBuilder()

            wstrSQL.Append("UPDATE m_teacher SET " & _
                           "teacher_name = @p_teacher_name " & _
                           "WHERE teacher_code = @p_teacher_code ")
            wCmd.CommandText = wstrSQL.ToString()

            ' Parameters are added in the order their placeholders appear in the SQL, because OLE
            ' DB binds parameters by position rather than by name.
            wCmd = setDbParameter(wCmd, "p_teacher_name", vTeacherName)
            wCmd = setDbParameter(wCmd, "p_teacher_code", vTeacherCode)
            wCmd.ExecuteNonQuery()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader argument is left out because Update opens no reader; only the command is
            ' released.
            DestroyDB(, wCmd)
        End Try
    End Sub

    ''' <summary>
    ''' データを追加する
    ''' </summary>
    Public Sub Add(pConn As OleDb.OleDbConnection)
        ' Inserts a new row from the current code and name; importData calls it only after
        ' isExists found no row with that code.
        Dim wCmd As OleDb.OleDbCommand = Nothing
        Dim wstrSQL As StringBuilder = Nothing
        Try
            wCmd = pConn.CreateCommand()
            wstrSQL = New StringBuilder()

            wstrSQL.Append("INSERT INTO m_teacher ")
            wstrSQL.Append(" ( teacher_code, teacher_name ) ")
            wstrSQL.Append(" VALUES ")
            wstrSQL.Append("( @p_teacher_code, @p_teacher_name )")
            wCmd.CommandText = wstrSQL.ToString()
            wCmd = setDbParameter(wCmd, "p_teacher_code", vTeacherCode)
            wCmd = setDbParameter(wCmd, "p_teacher_name", vTeacherName)

            wCmd.ExecuteNonQuery()

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            DestroyDB(, wCmd)
        End Try
    End Sub

#End Region

End Class

End Namespace
