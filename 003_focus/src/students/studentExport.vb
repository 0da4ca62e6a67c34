' Exports every row of the student table to a late-bound Excel worksheet or to a CSV StreamWriter,
' in two layouts. The full layout rebuilds each student through studentItem.getData. The judge
' layout takes fixed columns straight from a padded SQL query. Each public export first writes its
' header through a private helper that reads the matching heading array, then writes the records
' below it while moving the supplied ProgressBar toward studentCtrl.getStudentCount. An
' et7Exception passes through unchanged, any other failure is wrapped as error 216, and Finally
' blocks release the database objects on either path; the caller owns the connection, sheet and
' writer.
Imports focus.Model

Namespace students
    ''' <summary>
    ''' The sheet names and heading arrays are instance fields shared by the header helpers.
    ''' COLUMN_HEAD_JP drives both full-layout headers. COLUMN_HEAD_JUDGE drives both judge headers
    ''' and also sets the width the judge exports compare against the query result, so a heading
    ''' added there needs a matching column in both judge SELECT statements.
    ''' </summary>
    Public Class studentExport
        ''' <summary>
        ''' 日本語のシート名
        ''' </summary>
        Private SHEET_NAME As String = "生徒"
        ''' <summary>
        ''' 判定用のシート名
        ''' </summary>
        Private SHEET_NAME_JUDGE As String = "生徒情報"
        ''' <summary>
        ''' 日本語の列見出し
        ''' </summary>
        Private COLUMN_HEAD_JP As String() = _
                New String() {"No.", _
                              "氏名（姓）", _
                              "氏名（名）", _
                              "氏名（姓カナ）", _
                              "氏名（名カナ）", _
                              "氏名（姓アルファベット）", _
                              "氏名（名アルファベット）", _
                              "氏名（印刷用）", _
                              "郵便番号（上3桁）", _
                              "郵便番号（下4桁）", _
                              "住所", _
                              "電話番号", _
                              "学校コード", _
                              "学年コード", _
                              "学校名", _
                              "クラス", _
                              "学籍番号", _
                              "種別", _
                              "保護者氏名", _
                              "メモ1", _
                              "メモ2", _
                              "受講中止日付", _
                              "受講中", _
                              "コースコード", _
                              "満点時メッセージ", _
                              "合格時メッセージ", _
                              "不合格時メッセージ"}
        ''' <summary>
        ''' 判定用の列見出し
        ''' </summary>
        Private COLUMN_HEAD_JUDGE As String() = _
                        New String() {"No.", _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      "学年1", _
                                      "学年", _
                                      "学校", _
                                      String.Empty, _
                                      "保護者氏名", _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      String.Empty, _
                                      "生徒氏名", _
                                      "生徒氏名カナ"}

        ''' <summary>
        ''' EXCELに出力する
        ''' </summary>
        ''' <param name="pConn">DB接続</param>
        Public Function exportResultByExcel(ByVal pConn As System.Data.OleDb.OleDbConnection, _
                                  ByVal pSheet As Object, _
                                  ByVal pBar As ProgressBar) As Object

            ' Writes the full layout: headings in row 1, then one row per student in columns 1 to
            ' 27, in the order of COLUMN_HEAD_JP. The same sheet object is returned so the caller
            ' can keep working with it; pSheet is late-bound, so Cells, Range and Name are
            ' resolved at run time.
            Dim lCmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim lDR As System.Data.OleDb.OleDbDataReader = Nothing
            Dim iRow As Integer
            Dim item As studentItem
            Dim lNewRange As Object

            exportResultByExcel = Nothing

            '変数設定
            iRow = 0
            item = Nothing
            lNewRange = Nothing

            Try

                ' The bar's range comes from a separate count query; each record read below adds
                ' one step.
                pBar.Value = 0
                pBar.Maximum = studentCtrl.getStudentCount(pConn)

                'シート生成
                pSheet = exportResultHeaderByExcel(pSheet)

                'コマンド設定
                lCmd = pConn.CreateCommand
                ' This ORDER BY alone decides the row order on the sheet, grouping students by
                ' school, level and class.
                lCmd.CommandText = "SELECT * FROM t_student ORDER BY sch_code,level_code,class_name,sheet_no "
                lDR = lCmd.ExecuteReader


                ' The reader supplies only the unq_code key of each row; studentItem.getData then
                ' loads the full student over the same connection, so every row costs a further
                ' lookup. Sheet row iRow + 2 is used because row 1 holds the headings and Excel
                ' rows start at 1, so the first student (iRow = 0) lands in row 2.
                While lDR.Read

                    '生徒情報を生成
                    item = studentItem.getData(pConn, getDataFromDataReader(lDR, "unq_code", False, String.Empty))

                    '共通設定
                    pSheet.Cells(iRow + 2, 1) = item.UnqCode                            'No.
                    pSheet.Cells(iRow + 2, 2) = item.Lname                              '氏名（姓）
                    pSheet.Cells(iRow + 2, 3) = item.Fname                              '氏名（名）
                    pSheet.Cells(iRow + 2, 4) = item.LnameKana                          '氏名（姓カナ）
                    pSheet.Cells(iRow + 2, 5) = item.FnameKana                          '氏名（名カナ）
                    pSheet.Cells(iRow + 2, 6) = item.LnameAlpha                         '氏名（姓アルファベット）
                    pSheet.Cells(iRow + 2, 7) = item.FnameAlpha                         '氏名（名アルファベット）
                    pSheet.Cells(iRow + 2, 8) = item.NamePrint                          '氏名（印刷用）
                    ' A leading apostrophe makes Excel store the value as text without showing the
                    ' apostrophe, so leading zeros in postal codes, phone numbers and the number
                    ' written below survive; a postal part "012" would otherwise become 12.
                    pSheet.Cells(iRow + 2, 9) = "'" & item.Zip1                         '郵便番号（上3桁）
                    pSheet.Cells(iRow + 2, 10) = "'" & item.Zip2                        '郵便番号（下4桁）
                    pSheet.Cells(iRow + 2, 11) = item.Address                           '住所
                    pSheet.Cells(iRow + 2, 12) = "'" & item.Tel                         '電話番号
                    ' The school code goes through CInt before ToString, so any leading zeros are
                    ' dropped here, unlike the apostrophe-prefixed columns.
                    pSheet.Cells(iRow + 2, 13) = CInt(item.SchoolLevel.SchCode).ToString                                     '学校コード
                    pSheet.Cells(iRow + 2, 14) = item.SchoolLevel.Level.ToString                              '学年コード
                    pSheet.Cells(iRow + 2, 15) = item.SchoolName                        '学校名
                    pSheet.Cells(iRow + 2, 16) = item.ClassName                         'クラス
                    pSheet.Cells(iRow + 2, 17) = "'" & item.SeqNo                       '学籍番号
                    pSheet.Cells(iRow + 2, 18) = item.Div.ToString()                             '種別
                    pSheet.Cells(iRow + 2, 19) = item.ParentName                        '保護者氏名
                    pSheet.Cells(iRow + 2, 20) = item.Memo1                             'メモ1
                    pSheet.Cells(iRow + 2, 21) = item.Memo2                             'メモ2
                    ' DateTime.MinValue means no stop date, and the cell is then left untouched,
                    ' which is blank on a new sheet.
                    If item.StopDate <> DateTime.MinValue Then
                        pSheet.Cells(iRow + 2, 22) = item.StopDate.ToString("yyyy/MM/dd")   '受講中止日付
                    End If
                    ' The active flag is written as the text "1" or "0" rather than a Boolean.
                    If item.IsActive Then                                               '受講中
                        pSheet.Cells(iRow + 2, 23) = "1"
                    Else
                        pSheet.Cells(iRow + 2, 23) = "0"
                    End If

                    pSheet.Cells(iRow + 2, 24) = item.ProgressCode.ToString()                            'コースコード
                    pSheet.Cells(iRow + 2, 25) = item.CommentPerfect                    '満点時メッセージ
                    pSheet.Cells(iRow + 2, 26) = item.CommentPassed                     '合格時メッセージ
                    pSheet.Cells(iRow + 2, 27) = item.CommentRejected                   '不合格時メッセージ

                    ' iRow counts the rows written, so after the loop the data ends at sheet row
                    ' iRow + 1; with three students the rows are 2 to 4 and iRow is 3.
                    iRow = iRow + 1
                    pBar.Value = pBar.Value + 1
                    ' DoEvents lets the form repaint the bar during the long loop; it also lets
                    ' other UI events run in the middle of the export.
                    Application.DoEvents()
                End While

                '列幅を自動でセット
                lNewRange = pSheet.Range(pSheet.Cells(1, 1), pSheet.Cells(iRow + 1, 28))
                ' Auto-fitting covers every column touched by the range, with the header row
                ' included in the width measurement.
                lNewRange.EntireColumn.AutoFit()

                ' The bar is forced full even if the count query and the rows actually read
                ' differ.
                pBar.Value = pBar.Maximum

                Return pSheet

            Catch et7 As et7Exception

                ' An et7Exception already carries its own code and message, so it is passed on as
                ' is; any other exception becomes a Critical error 216 that receives the original
                ' exception as its last argument.
                Throw et7

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 216, False, "生徒情報の書き出し中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                '解放
                DestroyDB(lDR, lCmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' EXCELにヘッダを出力する
        ''' </summary>
        Private Function exportResultHeaderByExcel(pSheet As Object) As Object
            ' Renames the sheet and writes COLUMN_HEAD_JP across row 1; column i + 1 is used
            ' because Excel columns start at 1, so heading 0 goes to column A.
            Dim i As Integer = 0

            Try
                ' シート名を設定
                pSheet.Name = SHEET_NAME

                '見出し列を出力
                For i = 0 To COLUMN_HEAD_JP.Length - 1
                    pSheet.Cells(1, i + 1) = COLUMN_HEAD_JP(i)
                Next

                Return pSheet

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                ' Other errors are rethrown here and reach the caller's catch, which wraps them as
                ' error 216.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' 判定用のBOOKにEXCEL形式で書式出力する
        ''' </summary>
        Public Function exportResultForJudgeByExcel(ByVal pConn As System.Data.OleDb.OleDbConnection, _
                                                    ByVal pSheet As Object, _
                                                    ByVal pBar As ProgressBar) As Object
            ' Writes the judge layout without studentItem: values come straight from a DataSet,
            ' and the whole result is loaded into memory by Fill before any cell is written,
            ' unlike the reader-based full export.
            Dim i As Integer = 0
            Dim lCmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim lDA As System.Data.OleDb.OleDbDataAdapter = Nothing
            Dim lDS As System.Data.DataSet = Nothing
            Dim lDR As System.Data.DataRow
            Dim iRow As Integer = 0
            Dim lNewRange As Object = Nothing

            Try

                pBar.Value = 0
                pBar.Maximum = studentCtrl.getStudentCount(pConn)

                'シート生成
                pSheet = exportResultHeaderForJudgeByExcel(pSheet)

                'コマンド設定
                lCmd = pConn.CreateCommand
                ' The empty string literals pad the result so each real column sits under its
                ' heading in COLUMN_HEAD_JUDGE: st_no under "No.", sch_code, level_code and
                ' sch_name under 学年1, 学年 and 学校, parent_name under 保護者氏名, and the two joined names
                ' last. Each joined name is surname, a space, then given name.
                lCmd.CommandText = "SELECT st_no,'','','','','','','','','','',sch_code,level_code,sch_name,'',parent_name,'','','','','','','','','','','','','','','','','','','','','','',l_name & ' ' & f_name,l_name_kana & ' ' & f_name_kana FROM t_student ORDER BY st_no "
                lDA = New System.Data.OleDb.OleDbDataAdapter()
                lDA.SelectCommand = lCmd
                lDS = New System.Data.DataSet()
                lDA.Fill(lDS)

                '列数のチェック
                If COLUMN_HEAD_JUDGE.Length <> lDS.Tables(0).Columns.Count Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 213, True, "データベースの列情報が一致しません。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                End If

                'データを出力
                For Each lDR In lDS.Tables(0).Rows
                    For i = 0 To lDS.Tables(0).Columns.Count - 1
                        ' Values whose TypeName is "Date" are written as yyyy/MM/dd text; every
                        ' other value uses ToString, which turns a database null into empty text.
                        If TypeName(lDR.Item(i)) = "Date" Then
                            pSheet.Cells(iRow + 2, i + 1) = CDate(lDR.Item(i)).ToString("yyyy/MM/dd")
                        Else
                            ' Rows again start at sheet row 2 under the headings, so the first
                            ' DataRow fills row 2.
                            pSheet.Cells(iRow + 2, i + 1) = lDR.Item(i).ToString()
                        End If
                    Next
                    iRow = iRow + 1
                    pBar.Value = pBar.Value + 1
                    Application.DoEvents()
                Next

                '列幅を自動でセット
                lNewRange = pSheet.Range(pSheet.Cells(1, 1), pSheet.Cells(lDS.Tables(0).Rows.Count + 1, lDS.Tables(0).Columns.Count))
                lNewRange.EntireColumn.AutoFit()

                pBar.Value = pBar.Maximum

                Return pSheet

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 216, False, "生徒情報の書き出し中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                '解放
                lDS = DestroyObject(lDS)
                lDA = DestroyObject(lDA)
                ' DestroyDB receives Nothing for the reader because this path reads through a
                ' DataAdapter; the DataSet and adapter were handed to DestroyObject above and
                ' their variables take its result.
                DestroyDB(Nothing, lCmd, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' EXCELにヘッダを出力する
        ''' </summary>
        Private Function exportResultHeaderForJudgeByExcel(pSheet As Object) As Object
            ' Same as the full-layout header helper but with SHEET_NAME_JUDGE and
            ' COLUMN_HEAD_JUDGE, including the blank headings, so every data column has a header
            ' cell.
            Dim i As Integer = 0

            Try
                ' シート名を設定
                pSheet.Name = SHEET_NAME_JUDGE

                '見出し列を出力
                For i = 0 To COLUMN_HEAD_JUDGE.Length - 1
                    pSheet.Cells(1, i + 1) = COLUMN_HEAD_JUDGE(i)
                Next

                Return pSheet

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw ex
            End Try

        End Function

#Region "CSVファイル"

#Region "日付あり"

        ''' <summary>
        ''' CSVファイルに出力する
        ''' </summary>
        ''' <param name="pConn">DB接続</param>
        Public Sub exportResultByCSV(ByVal pConn As System.Data.OleDb.OleDbConnection, _
                                     ByVal pWriter As System.IO.StreamWriter, _
                                     ByVal pBar As ProgressBar)
            ' Writes the full layout as CSV text, one line per student, with the same fields and
            ' order as the Excel export. Records are ordered and keyed by unq_no with 0L as the
            ' fallback, rather than unq_code. The writer is not flushed or closed here; that stays
            ' with the caller.
            Dim lCmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim lDR As System.Data.OleDb.OleDbDataReader = Nothing
            Dim iRow As Integer = 0
            Dim lBuf As System.Text.StringBuilder = Nothing
            Dim item As studentItem = Nothing

            Try

                pBar.Value = 0
                pBar.Maximum = studentCtrl.getStudentCount(pConn)

                'シート生成
                exportResultHeaderByCSV(pWriter)

                'コマンド設定
                lCmd = pConn.CreateCommand
                ' Ordering by unq_no means the CSV rows come out in a different order from the
                ' Excel export's school and class grouping.
                lCmd.CommandText = "SELECT * FROM t_student ORDER BY unq_no "
                lDR = lCmd.ExecuteReader


                While lDR.Read

                    '生徒情報を生成
                    item = studentItem.getData(pConn, getDataFromDataReader(lDR, "unq_no", False, 0L))

                    ' A new builder for each record joins the fields with commas, with no trailing
                    ' comma after the last field.
                    lBuf = New Text.StringBuilder()

                    'データを出力
                    lBuf.Append(getAppendedDoubleQuote(item.UnqCode))                                           'No.
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Lname))                                             '氏名（姓）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Fname))                                             '氏名（名）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.LnameKana))                                         '氏名（姓カナ）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.FnameKana))                                         '氏名（名カナ）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.LnameAlpha))                                        '氏名（姓アルファベット）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.FnameAlpha))                                        '氏名（名アルファベット）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.NamePrint))                                         '氏名（印刷用）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Zip1))                                              '郵便番号（上3桁）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Zip2))                                              '郵便番号（下4桁）
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Address))                                           '住所
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Tel))                                               '電話番号
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(CInt(item.SchoolLevel.SchCode).ToString()))              '学校コード
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.SchoolLevel.Level.ToString()))                      '学年コード
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.SchoolName))                                        '学校名
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.ClassName))                                         'クラス
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.SeqNo))                                             '学籍番号
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Div.ToString()))                                    '種別
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.ParentName))                                        '保護者氏名
                    lBuf.Append(",")
                    ' CRLF pairs in the memos are replaced by a space so a memo cannot split one
                    ' record across lines; "a", CRLF, "b" becomes "a b". No other field gets this
                    ' treatment.
                    lBuf.Append(getAppendedDoubleQuote(item.Memo1.Replace(vbCrLf, " ")))                        'メモ1
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.Memo2.Replace(vbCrLf, " ")))                        'メモ2
                    lBuf.Append(",")

                    ' A missing stop date leaves an empty, unquoted field, so the field count
                    ' stays the same, as in …,"memo",,"1",….
                    If item.StopDate <> DateTime.MinValue Then
                        lBuf.Append(getAppendedDoubleQuote(item.StopDate.ToString("yyyy/MM/dd")))               '受講中止日付
                    Else
                        lBuf.Append(String.Empty)
                    End If
                    lBuf.Append(",")
                    ' The active flag is written as "1" or "0", like the Excel column.
                    If item.IsActive Then                                                                       '受講中
                        lBuf.Append(getAppendedDoubleQuote("1"))
                    Else
                        lBuf.Append(getAppendedDoubleQuote("0"))
                    End If
                    lBuf.Append(",")

                    lBuf.Append(getAppendedDoubleQuote(item.ProgressCode.ToString()))                           'コースコード
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.CommentPerfect))                                    '満点時メッセージ
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.CommentPassed))                                     '合格時メッセージ
                    lBuf.Append(",")
                    lBuf.Append(getAppendedDoubleQuote(item.CommentRejected))                                   '不合格時メッセージ

                    'ファイル設定
                    pWriter.WriteLine(lBuf.ToString())

                    iRow = iRow + 1
                    pBar.Value = pBar.Value + 1
                    Application.DoEvents()
                End While

                ' The bar is set full at the end, as in the Excel exports.
                pBar.Value = pBar.Maximum

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 216, False, "生徒情報の書き出し中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                '解放
                DestroyDB(lDR, lCmd, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' CSVファイルにヘッダーを出力する
        ''' </summary>
        Private Sub exportResultHeaderByCSV(pWriter As System.IO.StreamWriter)
            ' Builds one header line with each heading wrapped in double quotes and separated by
            ' commas, so it starts "No.","氏名（姓）",…; the headings contain no quote characters, so
            ' nothing is escaped.
            Dim i As Integer = 0
            Dim lBuf As System.Text.StringBuilder = Nothing

            Try

                lBuf = New Text.StringBuilder()

                '見出し列を出力
                For i = 0 To COLUMN_HEAD_JP.Length - 1
                    If i > 0 Then
                        lBuf.Append(",")
                    End If
                    lBuf.Append("""")
                    lBuf.Append(COLUMN_HEAD_JP(i))
                    lBuf.Append("""")
                Next

                pWriter.WriteLine(lBuf.ToString())

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' 判定用BOOKへのCSV書き出し
        ''' </summary>
        Public Sub exportResultForJudgeByCSV(ByVal pConn As System.Data.OleDb.OleDbConnection, _
                                             ByVal pWriter As System.IO.StreamWriter, _
                                             ByVal pBar As ProgressBar)
            ' Writes the judge layout as CSV, using the same padded query and width check as the
            ' Excel judge export, so the two formats share column positions.
            Dim i As Integer = 0
            Dim lCmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim lDA As System.Data.OleDb.OleDbDataAdapter = Nothing
            Dim lDS As System.Data.DataSet = Nothing
            Dim lDR As System.Data.DataRow
            Dim iRow As Integer = 0
            Dim lBuf As System.Text.StringBuilder = Nothing

            Try

                pBar.Value = 0
                pBar.Maximum = studentCtrl.getStudentCount(pConn)

                'シート生成
                exportResultHeaderForJudgeByCSV(pWriter)

                'コマンド設定
                lCmd = pConn.CreateCommand
                lCmd.CommandText = "SELECT st_no,'','','','','','','','','','',sch_code,level_code,sch_name,'',parent_name,'','','','','','','','','','','','','','','','','','','','','','',l_name & ' ' & f_name,l_name_kana & ' ' & f_name_kana FROM t_student ORDER BY st_no "
                lDA = New System.Data.OleDb.OleDbDataAdapter()
                lDA.SelectCommand = lCmd
                lDS = New System.Data.DataSet()
                lDA.Fill(lDS)

                '列数のチェック
                If COLUMN_HEAD_JUDGE.Length <> lDS.Tables(0).Columns.Count Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 213, True, "データベースの列情報が一致しません。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                End If

                'データを出力
                For Each lDR In lDS.Tables(0).Rows
                    ' Every field, empty padding included, is wrapped in double quotes, so a blank
                    ' column is written as "".
                    lBuf = New Text.StringBuilder()
                    For i = 0 To lDS.Tables(0).Columns.Count - 1
                        If i > 0 Then
                            lBuf.Append(",")
                        End If
                        lBuf.Append("""")
                        ' Dates are formatted as yyyy/MM/dd, which contains no quotes, so that
                        ' branch needs no escaping.
                        If TypeName(lDR.Item(i)) = "Date" Then
                            lBuf.Append(CDate(lDR.Item(i)).ToString("yyyy/MM/dd"))
                        Else
                            ' Embedded double quotes are doubled to keep the field intact, so ab"c
                            ' is written as "ab""c".
                            lBuf.Append(lDR.Item(i).ToString().Replace("""", """"""))
                        End If
                        lBuf.Append("""")
                    Next
                    ' Each DataRow becomes exactly one line; the writer is left open for the
                    ' caller.
                    pWriter.WriteLine(lBuf.ToString())
                    iRow = iRow + 1
                    pBar.Value = pBar.Value + 1
                    Application.DoEvents()
                Next

                pBar.Value = pBar.Maximum

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 216, False, "生徒情報の書き出し中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Finally
                '解放
                lDS = DestroyObject(lDS)
                ' The DataSet and adapter are handed to DestroyObject and their variables take its
                ' result, as in the Excel judge export.
                lDA = DestroyObject(lDA)
                DestroyDB(Nothing, lCmd, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' 判定用BOOKのCSVにヘッダーを出力する
        ''' </summary>
        Private Sub exportResultHeaderForJudgeByCSV(pWriter As System.IO.StreamWriter)
            ' Writes COLUMN_HEAD_JUDGE as one quoted, comma-separated line; blank headings come
            ' out as "" so the header is as wide as each data line.
            Dim i As Integer = 0
            Dim lBuf As System.Text.StringBuilder = Nothing

            Try

                lBuf = New Text.StringBuilder()

                '見出し列を出力
                For i = 0 To COLUMN_HEAD_JUDGE.Length - 1
                    If i > 0 Then
                        lBuf.Append(",")
                    End If
                    lBuf.Append("""")
                    lBuf.Append(COLUMN_HEAD_JUDGE(i))
                    lBuf.Append("""")
                Next

                pWriter.WriteLine(lBuf.ToString())

            Catch et7 As et7Exception

                Throw et7

            Catch ex As Exception
                Throw ex
            End Try

        End Sub
#End Region

#End Region
    End Class
End Namespace
