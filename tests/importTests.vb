Imports System.IO
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit
Imports focus.students

''' <summary>
''' Import of test data (a ZIP protected by the licence ID, through frmFeedbackImport) and of the
''' student and teacher CSV files (studentCtrl.importData, teacherItem.importData, as frmMenu calls them).
''' </summary>
Public Class importTests

    ''' <summary>
    ''' The ZIP for the accepted import is encrypted with this ID as its password, and
    ''' ImportThroughForm puts the same ID on the contract before the import.
    ''' </summary>
    Private Const LICENCE_ID As String = "ID01"

    ''' <summary>
    ''' Two subjects of grade 5 taken by the same two students: the question master (小問), one
    ''' score file per subject, the review file (復習), KTcfg.dat and a point PDF under fkpo.
    ''' </summary>
    <Fact>
    Public Sub ImportOfTwoSubjectsFillsTestsPeriodsStudentsScoresAndReviews()
        ' StartBehindLicence returns the open connection, which each test closes in its Finally
        ' block.
        Dim vConn = testEnv.StartBehindLicence()
        Try
            ' The subject names of the score file names come with the customer's master data.
            For Each vSubject In {({10, "国語"}), ({20, "算数"})}
                Dim vCmd = vConn.CreateCommand()
                vCmd.CommandText = "INSERT INTO m_test_subject (subject_code, subject_name) VALUES (@p_subject_code, @p_subject_name)"
                focus.modDB.setDbParameter(vCmd, "p_subject_code", vSubject(0))
                focus.modDB.setDbParameter(vCmd, "p_subject_name", vSubject(1))
                vCmd.ExecuteNonQuery()
            Next
            Dim vSrc As String = NewFolder("zipsrc")
            ' The header has fourteen columns before the first question, so in each data row the
            ' scores start at the fifteenth field.
            Dim vHead As String = "a,b,c,d,個人,学校コード,学校名,学年,組,番,性別,氏名,e,f,"
            ' Each master row gives 小問 as period_code, 小問名 as period_name, 大問 and 中問 as the big
            ' and sub names, and 平均 as average_correct.
            WriteCsv(Path.Combine(vSrc, "S_小問マスタ.csv"), "回,区分,テスト名,校種,学年,科目,小問,大問,中問,問題数,g,小問名,h,i,j,平均",
                     "1,1,小5国語,0,5,10,1,読む,物語,1,,漢字,,,,80.5",
                     "1,1,小5国語,0,5,10,2,読む,物語,1,,語句,,,,60",
                     "1,1,小5国語,0,5,10,3,書く,作文,1,,表現,,,,40",
                     "1,1,小5算数,0,5,20,1,数,計算,1,,たし算,,,,90",
                     "1,1,小5算数,0,5,20,2,図形,面積,1,,面積,,,,70")
            ' A non-numeric score counts as 0 and the later scores stay on their questions.
            WriteCsv(Path.Combine(vSrc, "小5国語_成績.csv"), vHead & "問1,問2,問3",
                     ",,,,P1,S01,本校,5,1,1,1,山田太郎,,,1,0,1",
                     ",,,,P2,S01,本校,5,1,2,2,佐藤花子,,,*,1,1")
            WriteCsv(Path.Combine(vSrc, "小5算数_成績.csv"), vHead & "問1,問2",
                     ",,,,P1,S01,本校,5,1,1,1,山田太郎,,,1,1",
                     ",,,,P2,S01,本校,5,1,2,2,佐藤花子,,,0,1")
            ' Rows past the test's last question and rows short of the seven fields are left out.
            WriteCsv(Path.Combine(vSrc, "復習データ.csv"), "テスト,小問,順,科目,校種,区分,単元",
                     "1010510,1,1,15,0,1,2",
                     "1010510,2,1,15,0,1",
                     "1010520,2,1,12,0,3,4",
                     "1010520,3,1,12,0,3,4")
            WriteCsv(Path.Combine(vSrc, "KTcfg.dat"), "comment=none")
            Directory.CreateDirectory(Path.Combine(vSrc, "fkpo"))
            ' The PDF is named fk plus the test code, under a folder fkpo inside the ZIP.
            File.WriteAllText(Path.Combine(vSrc, "fkpo", "fk1010510.pdf"), "%PDF-1.4")
            Dim vZip As String = MakeZip(vSrc, LICENCE_ID)
            ' LsdtPath is kept so the test can check that the import left it unchanged and copied
            ' the PDF into it.
            Dim vLsdtPath As String = focus.modPublic.LsdtPath

            Dim vMessages As List(Of String) = ImportThroughForm(vZip)

            Assert.Contains(vMessages, Function(m) m.Contains("インポート処理がすべて完了しました。"))
            Assert.Equal({"1010510|0|小5国語|0|5|15|10", "1010520|0|小5算数|0|5|12|20"},
                         Rows(vConn, "SELECT test_code, test_div, test_name, sch_code, level_code, subject_code, test_subject_code FROM fb_test ORDER BY test_code"))
            Assert.Equal({"1010510|1|漢字|読む|物語|80.5", "1010510|2|語句|読む|物語|60", "1010510|3|表現|書く|作文|40",
                          "1010520|1|たし算|数|計算|90", "1010520|2|面積|図形|面積|70"},
                         Rows(vConn, "SELECT test_code, period_code, period_name, period_big_name, period_sub_name, average_correct FROM fb_period ORDER BY test_code, period_code"))
            Assert.Equal({"1|山田太郎|0|5|1|1|1|P1|S01|本校", "2|佐藤花子|0|5|1|2|2|P2|S01|本校"},
                         Rows(vConn, "SELECT unq_code, name, sch_code, level_code, class, sheet_no, sex, person_code, school_code, school_name FROM t_student ORDER BY unq_code"))
            ' The student's * under question 1 is stored as 0, while questions 2 and 3 keep their
            ' scores of 1 and 1.
            Assert.Equal({"1|1010510|1|1", "1|1010510|2|0", "1|1010510|3|1", "1|1010520|1|1", "1|1010520|2|1",
                          "2|1010510|1|0", "2|1010510|2|1", "2|1010510|3|1", "2|1010520|1|0", "2|1010520|2|1"},
                         Rows(vConn, "SELECT unq_code, test_code, period_code, score FROM fb_result ORDER BY unq_code, test_code, period_code"))
            Assert.Equal({"1010510|1|1|15|0|1|2", "1010520|2|1|12|0|3|4"},
                         Rows(vConn, "SELECT test_code, period_code, seq_no, subject_code, sch_level, division_code, section_code FROM t_review ORDER BY test_code"))
            ' The point PDF goes to the print data folder, which stays as it was.
            Assert.Equal(vLsdtPath, focus.modPublic.LsdtPath)
            Assert.True(File.Exists(Path.Combine(vLsdtPath, "fkpo", "fk1010510.pdf")))
            ' The import is expected not to leave a licence file in the focus folder.
            Assert.False(File.Exists(Path.Combine(testEnv.SystemDrive(), "focus", "focus-s.vxd")))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    <Fact>
    Public Sub ZipForAnotherLicenceIdIsRefused()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vSrc As String = NewFolder("zipsrc")
            WriteCsv(Path.Combine(vSrc, "S_小問マスタ.csv"), "h", "1,1,小5国語,0,5,10,1,読む,物語,1,,漢字,,,,80")
            Dim vZip As String
            ' ZipCrypto lets one wrong password in 256 pass its check byte: make one that it stops.
            Do
                vZip = MakeZip(vSrc, "ID02")
            Loop While OpensWith(vZip, LICENCE_ID)

            Dim vMessages As List(Of String) = ImportThroughForm(vZip)

            Assert.Contains(vMessages, Function(m) m.Contains("このインポートデータは、この教室用のものではありません。"))
            ' When the ZIP is refused, nothing is written to fb_test.
            Assert.Empty(Rows(vConn, "SELECT test_code FROM fb_test"))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    <Fact>
    Public Sub StudentCsvAddsThenUpdatesAndReportsAShortRow()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vCsv As String = Path.Combine(NewFolder("csv"), "students.csv")
            WriteCsv(vCsv, "コード,氏名,学校,学年,クラス,席番,性別", "1001,山田太郎,0,5,1組,3,1", "1002,佐藤花子,0,5")

            ' Rows are counted from 1 below the header, so the four-field second row is reported
            ' as 2人目, while the valid first row is still stored.
            Assert.Equal("2人目：項目数が正しくありません。", studentCtrl.importData(vConn, vCsv))
            Assert.Equal({"1001|山田太郎|0|5|1組|3|1"}, Rows(vConn, "SELECT unq_code, name, sch_code, level_code, class, sheet_no, sex FROM t_student"))

            ' The same code 1001 comes again with new values, and the test expects the existing
            ' row to be updated rather than a second one added.
            WriteCsv(vCsv, "コード,氏名,学校,学年,クラス,席番,性別", "1001,山田次郎,1,2,2組,4,1")

            Assert.Equal(String.Empty, studentCtrl.importData(vConn, vCsv))
            Assert.Equal({"1001|山田次郎|1|2|2組|4"}, Rows(vConn, "SELECT unq_code, name, sch_code, level_code, class, sheet_no FROM t_student"))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    <Fact>
    Public Sub TeacherCsvAddsThenUpdatesAndReportsAShortRow()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vCsv As String = Path.Combine(NewFolder("csv"), "teachers.csv")
            ' The second row has a code but no name, so it has too few fields.
            WriteCsv(vCsv, "コード,氏名", "7,鈴木一郎", "8")

            Assert.Equal("2人目：項目数が正しくありません。", teacherItem.importData(vConn, vCsv))

            WriteCsv(vCsv, "コード,氏名", "7,鈴木次郎", "9,高橋三郎")

            Assert.Equal(String.Empty, teacherItem.importData(vConn, vCsv))
            ' Code 7 is updated, code 9 is added, and code 8 is absent because its short row was
            ' never stored.
            Assert.Equal({"7|鈴木次郎", "9|高橋三郎"}, Rows(vConn, "SELECT teacher_code, teacher_name FROM m_teacher ORDER BY teacher_code"))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' Seven fields, school codes 0 to 3, grades 1 to 6 at primary school and 1 to 3 elsewhere; a
    ''' row with errors is reported (rows counted from 1 below the header) and left out; reading
    ''' stops at the first blank line.
    ''' </summary>
    <Fact>
    Public Sub StudentCsvRules()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vCsv As String = Path.Combine(NewFolder("csv"), "students.csv")
            ' Row 3 has school 1 with grade 4, above 3; row 4 has school 4, outside 0 to 3; row 5
            ' has a non-numeric school; row 6 has eight fields; the blank line ends reading, so
            ' code 7 is never read.
            WriteCsv(vCsv, "コード,氏名,学校,学年,クラス,席番,性別",
                     "1,小六,0,6,1,1,1",
                     "2,高三,2,3,1,1,2",
                     "3,中四,1,4,1,1,1",
                     "4,学校四,4,1,1,1,1",
                     "5,学校x,x,1,1,1,1",
                     "6,八項目,0,1,1,1,1,1",
                     "",
                     "7,空行の後,0,1,1,1,1")

            ' The errors are joined with vbCrLf in row order, and the row after the blank line
            ' adds none.
            Assert.Equal(String.Join(vbCrLf, {"3人目：学校に対し学年の値が正しくありません。",
                                              "4人目：学校コードが正しくありません。",
                                              "5人目：学校コードが数値ではありません。",
                                              "6人目：項目数が正しくありません。"}),
                         studentCtrl.importData(vConn, vCsv))
            Assert.Equal({"1|0|6", "2|2|3"}, Rows(vConn, "SELECT unq_code, sch_code, level_code FROM t_student ORDER BY unq_code"))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    ''' <summary>
    ''' Opens データのインポート with the licence ID set, enters the ZIP, presses インポート and answers
    ''' Yes to its question; returns the messages shown.
    ''' </summary>
    Private Shared Function ImportThroughForm(ByVal pZip As String) As List(Of String)
        Dim vMessages As List(Of String) = Nothing
        ' The ID is set on the shared contract before the form opens, so the ZIP must open with it
        ' as its password.
        focus.modPublic.oSys.UserInfo("ID") = LICENCE_ID
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vForm As New focus.frmFeedbackImport
                                   ' Yes is queued before the click, because pressing インポート asks a
                                   ' question that has to be answered.
                                   vWatcher.Answers.Enqueue(DialogResult.Yes)
                                   ' Show is used rather than ShowDialog, so this code keeps
                                   ' running and can fill in the path, click and close the form
                                   ' within one UI call.
                                   vForm.Show()
                                   vForm.txtImportPath.Text = pZip
                                   vForm.btnImport.PerformClick()
                                   vForm.Close()
                                   ' The messages are taken before the watcher is disposed at the
                                   ' end of the Using block.
                                   vMessages = vWatcher.Messages
                               End Using
                           End Sub)
        Return vMessages
    End Function

    Private Shared Function NewFolder(ByVal pName As String) As String
        Dim vPath As String = Path.Combine(Path.GetTempPath(), "importTests", pName)
        ' The folder is deleted and created again, so files from an earlier run do not end up in
        ' the ZIP.
        If Directory.Exists(vPath) Then Directory.Delete(vPath, True)
        Directory.CreateDirectory(vPath)
        Return vPath
    End Function

    Private Shared Sub WriteCsv(ByVal pPath As String, ByVal ParamArray pLines() As String)
        File.WriteAllText(pPath, String.Join(vbCrLf, pLines) & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    Private Shared Function MakeZip(ByVal pFolder As String, ByVal pPassword As String) As String
        ' data.zip is written outside the source folder, so it is never packed into itself.
        Dim vZip As String = Path.Combine(Path.GetTempPath(), "importTests", "data.zip")
        Dim vFastZip As New FastZip With {.Password = pPassword}
        ' Recursion is on and the filter is empty, so fkpo and its PDF are packed as well.
        vFastZip.CreateZip(vZip, pFolder, True, String.Empty)
        Return vZip
    End Function

    Private Shared Function OpensWith(ByVal pZip As String, ByVal pPassword As String) As Boolean
        Using vZipFile As New ZipFile(pZip) With {.Password = pPassword}
            Try
                ' Opening the first entry checks the password; a ZipException means it was
                ' rejected, but with ZipCrypto True only means the check byte passed.
                vZipFile.GetInputStream(0).Close()
                Return True
            Catch ex As ZipException
                Return False
            End Try
        End Using
    End Function

    ''' <summary>The rows of a query, each as its values joined by "|".</summary>
    Private Shared Function Rows(ByVal pConn As Object, ByVal pSql As String) As List(Of String)
        Dim vRows As New List(Of String)
        ' pConn is an Object, so CreateCommand and ExecuteReader are resolved late, at run time.
        Dim vCmd = pConn.CreateCommand()
        vCmd.CommandText = pSql
        Dim vReader = vCmd.ExecuteReader()
        Try
            While vReader.Read()
                Dim vValues(vReader.FieldCount - 1) As Object
                vReader.GetValues(vValues)
                ' Each value goes through its own ToString, so a DBNull becomes an empty field and
                ' a decimal such as 80.5 follows the current culture.
                vRows.Add(String.Join("|", vValues))
            End While
        Finally
            ' The reader is closed in Finally, so a failing read still releases it before the next
            ' query runs on the same connection.
            vReader.Close()
        End Try
        Return vRows
    End Function

End Class
