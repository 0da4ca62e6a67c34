Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite
Imports Xunit
Imports commandItemType = disc2setup.commandItem.COMMAND_TYPE

''' <summary>
''' The setup program is run end to end: the tests write setup.cfg and the source files, run frmMain
''' until it closes, and check the files it left under the drive. prepare and cleanUp bracket each
''' run in Try/Finally, and dialogWatcher answers the message boxes.
''' </summary>
Public Class disc2setupTests

    ''' <summary>
    ''' The text of the one box a successful run shows; the tests compare it exactly.
    ''' </summary>
    Private Const COMPLETE_MSG As String = "セットアップが完了しました。"

    ''' <summary>
    ''' A setup run as the user starts it: setup.cfg beside the exe (here the test host's folder),
    ''' the public folders from m_config of focus-s.mdb, every two- and three-field step kind in file order.
    ''' </summary>
    <Fact>
    Public Sub SetupRunsEveryStepAndReportsCompletion()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vSrc As String = Application.StartupPath
        Try
            prepare(vSrc, vDrive)
            File.WriteAllText(Path.Combine(vSrc, "d2s-readme.txt"), "readme")
            File.WriteAllText(Path.Combine(vSrc, "d2s-conf.ini"), "new")
            Directory.CreateDirectory(Path.Combine(vSrc, "d2s-data", "sub"))
            File.WriteAllText(Path.Combine(vSrc, "d2s-data", "sub", "b.txt"), "data")
            File.WriteAllText(Path.Combine(vSrc, "d2s-data", "README"), "plain")
            ' The script writes its first argument into ex.txt under $SystemDrive/d2s, so the EX
            ' line's "one" can be checked afterwards.
            File.WriteAllText(Path.Combine(vSrc, "d2s-ex.sh"), "#!/bin/sh" & vbLf & "echo ""$1"" > ""$SystemDrive/d2s/ex.txt""" & vbLf)
            ' The EX step starts the script directly, so it needs the execute bit; WaitForExit
            ' makes sure the mode is set before setup runs.
            Process.Start("chmod", "+x """ & Path.Combine(vSrc, "d2s-ex.sh") & """").WaitForExit()
            ' olddir and old.txt are there for DD and FD to delete, and conf.ini holds "kept" so
            ' that FC1 is seen not to overwrite an existing file, while the missing conf2.ini gets
            ' "new".
            Directory.CreateDirectory(Path.Combine(vDrive, "d2s", "olddir"))
            File.WriteAllText(Path.Combine(vDrive, "d2s", "olddir", "x.txt"), "x")
            File.WriteAllText(Path.Combine(vDrive, "d2s", "old.txt"), "old")
            File.WriteAllText(Path.Combine(vDrive, "d2s", "conf.ini"), "kept")
            ' m_config sends the LSDT copy into d2s\dblsdt and the MTRL copy into d2s\dbmat, each
            ' into the subfolder its line names (l and m).
            makeConfigDB(vDrive & "\d2s\dblsdt", vDrive & "\d2s\dbmat")
            writeSetupCfg("DC,d2s-data,d2s\data", "FC,d2s-readme.txt,d2s\readme.txt", "FC1,d2s-conf.ini,d2s\conf.ini",
                          "FC1,d2s-conf.ini,d2s\conf2.ini", "DD,d2s\olddir", "FD,d2s\old.txt", "EX,d2s-ex.sh one",
                          "LSDT,d2s-lsdt,l", "MTRL,d2s-mtrl,m")

            ' The watcher must exist before Application.Run, so that its Idle handler is attached
            ' when the first box appears.
            Using vWatcher As New dialogWatcher
                Application.Run(New disc2setup.frmMain)
                ' Only the completion message may appear: any error box would add a second entry
                ' and fail this check.
                Assert.Equal({COMPLETE_MSG}, vWatcher.Messages)
            End Using

            Dim vDst As String = Path.Combine(vDrive, "d2s")
            Assert.Equal("data", File.ReadAllText(Path.Combine(vDst, "data", "sub", "b.txt")))
            Assert.Equal("plain", File.ReadAllText(Path.Combine(vDst, "data", "README")))
            Assert.Equal("readme", File.ReadAllText(Path.Combine(vDst, "readme.txt")))
            Assert.Equal("kept", File.ReadAllText(Path.Combine(vDst, "conf.ini")))
            Assert.Equal("new", File.ReadAllText(Path.Combine(vDst, "conf2.ini")))
            Assert.False(Directory.Exists(Path.Combine(vDst, "olddir")))
            Assert.False(File.Exists(Path.Combine(vDst, "old.txt")))
            Assert.Equal("one", File.ReadAllText(Path.Combine(vDst, "ex.txt")).Trim())
            Assert.True(File.Exists(Path.Combine(vDst, "dblsdt", "l", "l.txt")))
            Assert.True(File.Exists(Path.Combine(vDst, "dbmat", "m", "m.txt")))
        Finally
            ' cleanUp also runs after a failure, so the next test starts without these files or
            ' public folders.
            cleanUp(vSrc, vDrive)
        End Try
    End Sub

    ''' <summary>
    ''' A line that gives no step is passed over: the valid lines after it still run.
    ''' </summary>
    <Fact>
    Public Sub SetupPassesOverALineThatGivesNoStep()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vSrc As String = Application.StartupPath
        Try
            prepare(vSrc, vDrive)
            File.WriteAllText(Path.Combine(vSrc, "d2s-readme.txt"), "readme")
            ' XX is no known keyword, so this line gives no step, yet the FC line after it must
            ' still run and only the completion box may show.
            writeSetupCfg("XX,foo,bar", "FC,d2s-readme.txt,d2s\readme.txt")

            Using vWatcher As New dialogWatcher
                Application.Run(New disc2setup.frmMain)
                Assert.Equal({COMPLETE_MSG}, vWatcher.Messages)
            End Using

            Assert.Equal("readme", File.ReadAllText(Path.Combine(vDrive, "d2s", "readme.txt")))
        Finally
            cleanUp(vSrc, vDrive)
        End Try
    End Sub

    ''' <summary>
    ''' A five-field line opens frmSelectDirectory while setup.cfg is read: an empty path is
    ''' refused, the chosen one gets \plsdt, is copied to and is recorded in focus-sdata.cfg.
    ''' </summary>
    <Fact>
    Public Sub FolderChoiceRefusesEmptyPathAppendsPlsdtAndIsRecorded()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vSrc As String = Application.StartupPath
        Try
            prepare(vSrc, vDrive)
            writeSetupCfg("DS,d2s-lsdt,d2s\def,公開データ,pubdata")

            ' folderChoice first answers with an empty path, which brings the refusal box that the
            ' watcher closes with OK. On a later Idle it answers with d2s\pub.
            Using vWatcher As New dialogWatcher, vChoice As New folderChoice("", vDrive & "\d2s\pub")
                Application.Run(New disc2setup.frmMain)
                ' The refusal comes before the completion, which shows that setup went on with the
                ' second answer.
                Assert.Equal({"保存するフォルダを指定してください。", COMPLETE_MSG}, vWatcher.Messages)
            End Using

            ' The chosen folder d2s\pub becomes d2s\pub\plsdt, and the files of d2s-lsdt land
            ' directly in it.
            Assert.True(File.Exists(Path.Combine(vDrive, "d2s", "pub", "plsdt", "l.txt")))
            ' The record is the fifth field, "=", and the full chosen path, read back as
            ' Shift_JIS.
            Assert.Equal({"pubdata=" & vDrive & "\d2s\pub\plsdt"},
                         File.ReadAllLines(Path.Combine(vDrive, "focus", "focus-sdata.cfg"), Encoding.GetEncoding("Shift_JIS")))
        Finally
            cleanUp(vSrc, vDrive)
        End Try
    End Sub

    ''' <summary>
    ''' focus-sdata.cfg wins over m_config; a folder neither gives falls back to its default.
    ''' </summary>
    <Fact>
    Public Sub PublicFoldersComeFromCfgThenDatabaseThenDefaults()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vSrc As String = Application.StartupPath
        Try
            prepare(vSrc, vDrive)
            ' The cfg names one lsdt folder and m_config another; material_path is NULL, so the
            ' MTRL line must use its default.
            File.WriteAllText(Path.Combine(vDrive, "focus", "focus-sdata.cfg"), "lsdt=" & vDrive & "\d2s\cfglsdt" & vbCrLf)
            makeConfigDB(vDrive & "\d2s\dblsdt", Nothing)
            writeSetupCfg("LSDT,d2s-lsdt,l", "MTRL,d2s-mtrl,m")

            Using vWatcher As New dialogWatcher
                Application.Run(New disc2setup.frmMain)
            End Using

            Assert.True(File.Exists(Path.Combine(vDrive, "d2s", "cfglsdt", "l", "l.txt")))
            ' If the database value had been used, dblsdt would exist; its absence shows that the
            ' cfg line won.
            Assert.False(Directory.Exists(Path.Combine(vDrive, "d2s", "dblsdt")))
            ' The default material folder is focus資料 under the drive.
            Assert.True(File.Exists(Path.Combine(vDrive, "focus資料", "m", "m.txt")))
        Finally
            cleanUp(vSrc, vDrive)
        End Try
    End Sub

    ''' <summary>
    ''' A folder choice's record (section=folder\plsdt) holds "lsdt" but is not the lsdt line: the
    ''' lsdt folder still comes from m_config.
    ''' </summary>
    <Fact>
    Public Sub PublicFolderTakesOnlyItsOwnCfgLine()
        Dim vDrive As String = testEnv.SystemDrive()
        Dim vSrc As String = Application.StartupPath
        Try
            prepare(vSrc, vDrive)
            ' The value ends in plsdt, which contains "lsdt": a loose match on the text would
            ' wrongly take this line as the lsdt folder.
            File.WriteAllText(Path.Combine(vDrive, "focus", "focus-sdata.cfg"), "pubdata=" & vDrive & "\d2s\pub\plsdt" & vbCrLf)
            makeConfigDB(vDrive & "\d2s\dblsdt", Nothing)
            writeSetupCfg("LSDT,d2s-lsdt,l")

            Using vWatcher As New dialogWatcher
                Application.Run(New disc2setup.frmMain)
            End Using

            Assert.True(File.Exists(Path.Combine(vDrive, "d2s", "dblsdt", "l", "l.txt")))
        Finally
            cleanUp(vSrc, vDrive)
        End Try
    End Sub

    ''' <summary>
    ''' Keywords match in any case ("fc"). An EX line has one field, and the program and its
    ''' argument are split by a space.
    ''' </summary>
    <Theory>
    <InlineData("DC,a,b", commandItemType.DirectoryCopy)>
    <InlineData("fc,a,b", commandItemType.FileCopy)>
    <InlineData("FC1,a,b", commandItemType.FileCopyOnce)>
    <InlineData("DD,a", commandItemType.DirectoryDelete)>
    <InlineData("FD,a", commandItemType.FileDelete)>
    <InlineData("EX,a b", commandItemType.Execute)>
    <InlineData("LSDT,a,b", commandItemType.LSDTcopy)>
    <InlineData("MTRL,a,b", commandItemType.MaterialCopy)>
    Public Sub StepLinesTakeTheirKeywordAndFieldCount(ByVal pLine As String, ByVal pType As commandItemType)
        Assert.Equal(pType, disc2setup.commandItem.createItem(pLine, New Label).Command)
    End Sub

    ''' <summary>
    ''' Besides unknown keywords, a wrong field count gives no step: "FC,a,b," has an empty fourth
    ''' field, and DD with two fields is one too many.
    ''' </summary>
    <Theory>
    <InlineData("")>
    <InlineData("DC,a")>
    <InlineData("FC,a,b,")>
    <InlineData("DD,a,b")>
    <InlineData("LSDT,a")>
    <InlineData("XX,a,b")>
    Public Sub UnknownOrMiscountedLinesGiveNoStep(ByVal pLine As String)
        Assert.Null(disc2setup.commandItem.createItem(pLine, New Label))
    End Sub

    <Fact>
    Public Sub SpecialPathsAreReplaced()
        Dim vDrive As String = testEnv.SystemDrive()
        ' <WINDRV> becomes the system drive and <PRGPATH> becomes the drive followed by \Program
        ' Files.
        Dim vItem As disc2setup.commandItem = disc2setup.commandItem.createItem("DC,<WINDRV>\a,<PRGPATH>\b", New Label)

        Assert.Equal(vDrive & "\a", vItem.Arg1)
        Assert.Equal(vDrive & "\Program Files\b", vItem.Arg2)
    End Sub

    ''' <summary>The source folders that the LSDT, MTRL and five-field lines copy.</summary>
    Private Shared Sub prepare(ByVal pSrc As String, ByVal pDrive As String)
        ' Cleaning first removes anything left by an aborted run before the new sources are
        ' written.
        cleanUp(pSrc, pDrive)
        Directory.CreateDirectory(Path.Combine(pSrc, "d2s-lsdt"))
        File.WriteAllText(Path.Combine(pSrc, "d2s-lsdt", "l.txt"), "l")
        Directory.CreateDirectory(Path.Combine(pSrc, "d2s-mtrl"))
        File.WriteAllText(Path.Combine(pSrc, "d2s-mtrl", "m.txt"), "m")
        Directory.CreateDirectory(Path.Combine(pDrive, "d2s"))
        Directory.CreateDirectory(Path.Combine(pDrive, "focus"))
    End Sub

    ''' <summary>
    ''' Removes what the tests put beside the exe and under the drive, and empties the public
    ''' folders that frmMain keeps in modPublic (a started program begins with them empty).
    ''' </summary>
    Private Shared Sub cleanUp(ByVal pSrc As String, ByVal pDrive As String)
        ' File.Delete does nothing for a missing file, but Directory.Delete throws, hence the
        ' Exists check below.
        For Each vPath As String In {Path.Combine(pSrc, "setup.cfg"), Path.Combine(pSrc, "d2s-readme.txt"), Path.Combine(pSrc, "d2s-conf.ini"),
                                     Path.Combine(pSrc, "d2s-ex.sh"), Path.Combine(pDrive, "focus", "focus-sdata.cfg"), Path.Combine(pDrive, "focus", "focus-s.mdb")}
            File.Delete(vPath)
        Next
        For Each vPath As String In {Path.Combine(pSrc, "d2s-data"), Path.Combine(pSrc, "d2s-lsdt"), Path.Combine(pSrc, "d2s-mtrl"),
                                     Path.Combine(pDrive, "d2s"), Path.Combine(pDrive, "focus資料")}
            If Directory.Exists(vPath) Then Directory.Delete(vPath, True)
        Next
        ' modPublic's fields are shared, so they outlive one frmMain run inside the test process.
        ' They are reset by reflection, looked up by name, so the next run looks up its folders
        ' again.
        Dim vPublic As Type = GetType(disc2setup.frmMain).Assembly.GetType("disc2setup.modPublic")
        vPublic.GetField("LsdtPath").SetValue(Nothing, String.Empty)
        vPublic.GetField("materialPath").SetValue(Nothing, String.Empty)
    End Sub

    Private Shared Sub writeSetupCfg(ByVal ParamArray pLines() As String)
        ' Lines end in CRLF, including the last, and are written in Shift_JIS like the Japanese
        ' fields of a real setup.cfg.
        File.WriteAllText(Path.Combine(Application.StartupPath, "setup.cfg"), String.Join(vbCrLf, pLines) & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ''' <summary>focus-s.mdb (a SQLite file, as the OleDb stand-in reads it) with one m_config row.</summary>
    Private Shared Sub makeConfigDB(ByVal pLsdt As String, ByVal pMaterial As String)
        ' The database is made under the drive's focus folder. cleanUp deletes it, so CREATE TABLE
        ' always meets a new file.
        Using vConn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = Path.Combine(testEnv.SystemDrive(), "focus", "focus-s.mdb")}.ConnectionString)
            vConn.Open()
            Using vCmd As SqliteCommand = vConn.CreateCommand()
                vCmd.CommandText = "CREATE TABLE m_config (lsdt_path TEXT, material_path TEXT); INSERT INTO m_config VALUES (@lsdt, @material)"
                vCmd.Parameters.AddWithValue("@lsdt", pLsdt)
                ' Nothing is stored as NULL, so the material folder falls back to its default.
                vCmd.Parameters.AddWithValue("@material", If(pMaterial Is Nothing, CObj(DBNull.Value), pMaterial))
                vCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Answers frmSelectDirectory through its own controls: for each queued path, fills the text
    ''' box and clicks OK (the refusal box that an empty path brings is the dialogWatcher's).
    ''' </summary>
    Private Class folderChoice
        Implements IDisposable

        Private ReadOnly vPaths As Queue(Of String)
        ''' <summary>
        ''' PerformClick can show the refusal box, whose modal loop raises Idle again; the flag
        ''' keeps that nested call from handing over the next path while the first click is still
        ''' being handled.
        ''' </summary>
        Private vIsAnswering As Boolean = False

        Public Sub New(ByVal ParamArray pPaths() As String)
            vPaths = New Queue(Of String)(pPaths)
            AddHandler Application.Idle, AddressOf onIdle
        End Sub

        Private Sub onIdle(ByVal sender As Object, ByVal e As EventArgs)
            ' When no paths are left the handler does nothing, but it stays attached until
            ' Dispose.
            If vIsAnswering OrElse vPaths.Count = 0 Then Exit Sub
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                ' Only a shown frmSelectDirectory is answered, and only one path per Idle, so each
                ' path is used for exactly one click.
                If TypeOf f Is disc2setup.frmSelectDirectory AndAlso f.Visible Then
                    vIsAnswering = True
                    ' The controls are found by their names, so renaming txtPath or btnOK in the
                    ' form breaks this helper.
                    f.Controls("txtPath").Text = vPaths.Dequeue()
                    DirectCast(f.Controls("btnOK"), Button).PerformClick()
                    vIsAnswering = False
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' The delegate made from the same instance method matches the one added in New, so this
        ''' detaches it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler Application.Idle, AddressOf onIdle
        End Sub

    End Class

End Class
