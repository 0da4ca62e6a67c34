Imports System.IO
Imports System.Reflection
Imports Xunit
Imports focus.contructs

Public Class focusStartTests

    <Fact>
    Public Sub StartWithoutLicenceFileShowsE003AndEnds()
        Dim vDrive As String = testEnv.SystemDrive()
        ' The licence file is removed first so that the start runs without one, and the last check
        ' confirms that the start did not create it again.
        File.Delete(Path.Combine(vDrive, "focus", "focus-s.vxd"))

        ' The assertion runs inside the UI call, before the watcher is disposed, so the messages
        ' it collected can still be read.
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher
                                   ' Application.Run returns only when frmMain's message loop
                                   ' ends, so reaching the assertion means the start ended on its
                                   ' own after the error.
                                   Application.Run(New focus.frmMain())

                                   ' Only the code at the start of the message is matched, so the
                                   ' wording after it can change without breaking the test.
                                   Assert.Contains(vWatcher.Messages, Function(m) m.StartsWith("<<E-003>>"))
                               End Using
                           End Sub)
        Assert.False(File.Exists(Path.Combine(vDrive, "focus", "focus-s.vxd")))
    End Sub

    ''' <summary>
    ''' Calls one of frmMain's own start or end routines (they are Private to it).
    ''' </summary>
    Friend Shared Function callMain(ByVal pMain As focus.frmMain, ByVal pName As String, ParamArray pArgs() As Object) As Object
        ' The method is found by name alone, so an overloaded name makes GetMethod throw an
        ' ambiguous match and an unknown name yields Nothing, which makes Invoke throw; the result
        ' is the routine's return value, boxed, or Nothing for a Sub.
        Return GetType(focus.frmMain).GetMethod(pName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pMain, pArgs)
    End Function

    <Fact>
    Public Sub StartBehindLicenceConnectsTakesFoldersFromFocusPathAndOpensMenu()
        Dim vDrive As String = testEnv.SystemDrive()
        testEnv.StartBehindLicence()
        ' The contract is built in memory with thirty days left, so its time limit is not near;
        ' saveToTable later stores it, and the query after the UI block reads it back.
        focus.modPublic.oSys = contract(Contruct.TRIAL_DIV.NotDemo, 30)
        focus.modPublic.oSys.UserInfo("Passwd") = "pw"
        focus.modPublic.oSys.UserInfo("Name") = "テスト塾"
        focus.modPublic.oSys.ContructInfo("isLimitedStudent") = 1
        focus.modPublic.oSys.SubjectInfo(27) = True
        ' Both folders exist before the start, each with a subfolder, because focusPath.cfg names
        ' them and the test expects them to become LsdtPath and MaterialPath.
        Dim vLsdt As String = Path.Combine(vDrive, "data", "plsdt")
        Dim vMaterial As String = Path.Combine(vDrive, "data", "focus資料")
        For Each vFolder As String In {vLsdt, vMaterial}
            Directory.CreateDirectory(Path.Combine(vFolder, "sub"))
        Next
        ' The config is written as key=value lines in Shift_JIS; the start is expected to read
        ' both paths from it (isResetPublicPath returns True) and then delete the file.
        File.WriteAllLines(Path.Combine(vDrive, "focus", "focusPath.cfg"), {"lsdt=" & vLsdt, "materials=" & vMaterial}, Text.Encoding.GetEncoding("Shift_JIS"))

        ' The shown handler sets this flag on the UI thread, and it is checked only after
        ' OnUiThread has returned.
        Dim vMenuShown As Boolean = False
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vMain As New focus.frmMain
                                   ' frmMain.Load from isAuthorized on, up to the menu
                                   focus.modPublic.StartUpType = callMain(vMain, "getStartUpForm")
                                   ' saveToTable runs before Connect, so t_contruct is expected to
                                   ' hold the ID TEST-ID with kk 1 and ek 0 when it is queried at
                                   ' the end.
                                   focus.modPublic.oSys.saveToTable()
                                   callMain(vMain, "Connect")
                                   Assert.True(callMain(vMain, "isResetPublicPath"))
                                   ' Both paths are read through modPublic.conn, so these calls
                                   ' only work once Connect has run and set it.
                                   focus.modPublic.LsdtPath = focus.config.clsConfig.getLsdtPath(focus.modPublic.conn)
                                   focus.modPublic.MaterialPath = focus.config.clsConfig.getEtrMaterialPath(focus.modPublic.conn)
                                   focus.modCommon.checkExistsAnyFile(focus.modPublic.LsdtPath, "プリントデータ")
                                   focus.modCommon.checkExistsAnyFile(focus.modPublic.MaterialPath, "focus資料")
                                   Assert.True(callMain(vMain, "restructedStudents"))

                                   Using vMenu As New focus.frmMenu
                                       ' WhenShown must be registered before ShowDialog, because
                                       ' ShowDialog blocks until the menu closes; the handler
                                       ' queues Yes for the quit question and then closes the
                                       ' menu.
                                       formDriver.WhenShown(GetType(focus.frmMenu), Sub(f)
                                                                                       vMenuShown = True
                                                                                       vWatcher.Answers.Enqueue(DialogResult.Yes)
                                                                                       f.Close()
                                                                                   End Sub)
                                       vMenu.ShowDialog()
                                   End Using
                                   ' The quit confirmation raised by closing the menu is the only
                                   ' message expected, so any other dialog during the start fails
                                   ' here.
                                   Assert.Equal({"<<Q-001>>" & vbCrLf & "システムを終了しますか？"}, vWatcher.Messages)
                               End Using
                           End Sub)

        Assert.Equal(focus.modConst.STARTUP_FORM.sfParent, focus.modPublic.StartUpType)
        ' modPublic.conn is not disposed by the UI block and stays open, so the start's results
        ' can still be queried from the test thread.
        Dim vCmd = focus.modPublic.conn.CreateCommand()
        vCmd.CommandText = "SELECT id, kk, ek FROM t_contruct"
        Using vRead = vCmd.ExecuteReader()
            Assert.True(vRead.Read())
            ' kk and ek go through GetValue and ToString, so the check does not depend on the
            ' numeric type of their columns.
            Assert.Equal({"TEST-ID", "1", "0"}, {vRead.GetString(0), vRead.GetValue(1).ToString, vRead.GetValue(2).ToString})
        End Using
        Assert.Equal(focus.modCommon.getDefaultMdbPath(), focus.modPublic.conn.DataSource)
        Assert.Equal(0, focus.modPublic.oTheme.AppCode)
        Assert.Equal({vLsdt, vMaterial}, {focus.modPublic.LsdtPath, focus.modPublic.MaterialPath})
        Assert.False(File.Exists(Path.Combine(vDrive, "focus", "focusPath.cfg")))
        Assert.True(vMenuShown)
        ' the start loop ends after the menu: it left QuitWithConfirm
        Assert.Equal(focus.modConst.SYSTEM_CONTINUE_STATUS.QuitWithConfirm, focus.modPublic.SystemContinueStatus)
    End Sub

    <Fact>
    Public Sub EndOfRunBacksUpAndRotatesTheDatabaseAndCleansTemporaryFiles()
        Dim vDrive As String = testEnv.SystemDrive()
        testEnv.StartBehindLicence()
        Dim vBackup As String = Path.Combine(vDrive, "focus", "backup")
        ' The backup folder is cleared first, so the backup file and the two rotation entries
        ' found later can only come from this test.
        If Directory.Exists(vBackup) Then Directory.Delete(vBackup, True)
        Dim vTemp As String = Path.Combine(vDrive, "focus", "tmp", "decoded.pdf")
        Directory.CreateDirectory(Path.GetDirectoryName(vTemp))
        ' An empty file is placed under focus\tmp, and the closing routine is expected to delete
        ' it.
        File.WriteAllText(vTemp, "")
        ' The shared log is kept aside and restored after the runs, because each run replaces
        ' modPublic.oLog with a log that FormClosing closes.
        Dim vLog = focus.modPublic.oLog

        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vMain As New focus.frmMain
                                   ' The private backup switch is set by reflection, and the
                                   ' backup and rotation checks at the end depend on it.
                                   GetType(focus.frmMain).GetField("vIsEnableBackup", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(vMain, True)
                                   ' The closing routine runs twice, so the rotation folder should
                                   ' end up with two numbered entries, 1.mdbs00 and 2.mdbs00.
                                   For vRun As Integer = 1 To 2
                                       ' FormClosing closes the log it is given
                                       focus.modPublic.oLog = New focus.utils.logCtrl(vDrive & "\focus\log", "end" & vRun & "-YYYY-MM-DD-HH-MI-SS.log")
                                       ' The handler is called directly with the form as sender
                                       ' and a UserClosing reason whose Cancel starts as False;
                                       ' the form itself is never shown.
                                       callMain(vMain, "frmMain_FormClosing", vMain, New FormClosingEventArgs(CloseReason.UserClosing, False))
                                   Next
                                   ' Closing with backup enabled is expected to show no dialog at
                                   ' all.
                                   Assert.Empty(vWatcher.Messages)
                               End Using
                           End Sub)
        focus.modPublic.oLog = vLog

        Assert.Null(focus.modPublic.conn)
        Assert.True(File.Exists(Path.Combine(vBackup, focus.utils.mdbUtilItem.BACKUP_MDB_NAME)))
        ' The names are sorted before they are compared, so the order in which GetFiles returns
        ' them does not matter.
        Assert.Equal({"1.mdbs00", "2.mdbs00"}, Directory.GetFiles(Path.Combine(vBackup, "rotate")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.False(File.Exists(vTemp))
    End Sub

    ''' <summary>
    ''' A contract as a licence file would give it, filled in memory.
    ''' </summary>
    Private Function contract(ByVal pTrialDiv As Contruct.TRIAL_DIV, ByVal pLimitDays As Integer?) As Contruct
        Dim vContract As New Contruct
        vContract.UserInfo("ID") = "TEST-ID"
        vContract.ContructInfo("TrialDiv") = CInt(pTrialDiv)
        ' The limit is today plus pLimitDays, written as yyyy/MM/dd, so -1 gives yesterday; with
        ' Nothing the TimeLimit key is never set.
        If pLimitDays.HasValue Then vContract.SecurityInfo("TimeLimit") = Now.Date.AddDays(pLimitDays.Value).ToString("yyyy/MM/dd")
        Return vContract
    End Function

    ''' <summary>
    ''' NotDemo is OK with 30 days left, warns at 3 and is over at -1; RegisteredTrial already warns
    ''' at 8, so the warning window depends on the trial kind; FreeTrial stays OK past its date;
    ''' with no date the result is IllegalOperationForDate.
    ''' </summary>
    <Theory>
    <InlineData(Contruct.TRIAL_DIV.NotDemo, 30, Contruct.AUTH_RESULTS.OK)>
    <InlineData(Contruct.TRIAL_DIV.NotDemo, 3, Contruct.AUTH_RESULTS.WarningTimeLimit)>
    <InlineData(Contruct.TRIAL_DIV.NotDemo, -1, Contruct.AUTH_RESULTS.OverTimeLimit)>
    <InlineData(Contruct.TRIAL_DIV.RegisteredTrial, 8, Contruct.AUTH_RESULTS.WarningTimeLimit)>
    <InlineData(Contruct.TRIAL_DIV.AdditionalTrial, -1, Contruct.AUTH_RESULTS.OverTimeLimit)>
    <InlineData(Contruct.TRIAL_DIV.FreeTrial, -1, Contruct.AUTH_RESULTS.OK)>
    <InlineData(Contruct.TRIAL_DIV.NotDemo, Nothing, Contruct.AUTH_RESULTS.IllegalOperationForDate)>
    Public Sub TimeLimitRules(ByVal pTrialDiv As Contruct.TRIAL_DIV, ByVal pLimitDays As Integer?, ByVal pExpected As Contruct.AUTH_RESULTS)
        testEnv.StartBehindLicence()
        ' The status comes straight from the in-memory contract, with no licence file and no form
        ' involved.
        Assert.Equal(pExpected, contract(pTrialDiv, pLimitDays).getAuthorizedStatus(Contruct.AUTH_FILE_VERSION.Current))
    End Sub

    ''' <summary>
    ''' Shows a licence dialog as frmMain.isAuthorized does and closes it with its own button (or
    ''' its window's close box when pButton is Nothing); returns its title or message.
    ''' </summary>
    Private Function showLicenceDialog(ByVal pForm As Form, ByVal pButton As String, ByVal pLabel As String) As String
        ' vText is set by the shown handler on the UI thread and returned after OnUiThread
        ' completes.
        Dim vText As String = Nothing
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher
                                   formDriver.WhenShown(pForm.GetType(), Sub(f)
                                                                     ' Find searches nested controls, so the label can
                                                                     ' sit inside a container; if no control has that
                                                                     ' name, indexing (0) throws.
                                                                     vText = f.Controls.Find(pLabel, True)(0).Text
                                                                     If pButton Is Nothing Then
                                                                         ' Closing the form ends its modal loop the same way
                                                                         ' the window's close box does.
                                                                         f.Close()
                                                                     Else
                                                                         CType(f.Controls.Find(pButton, True)(0), Button).PerformClick()
                                                                     End If
                                                                 End Sub)
                                   pForm.ShowDialog()
                                   ' ShowDialog only hides the form when it returns, so the form
                                   ' is disposed here explicitly.
                                   Assert.False(pForm.Visible)
                                   pForm.Dispose()
                               End Using
                           End Sub)
        Return vText
    End Function

    <Fact>
    Public Sub LicenceDialogsFollowTheContractRules()
        testEnv.StartBehindLicence()

        ' over the time limit isAuthorized picks the guide by the trial kind, then ends the start
        focus.modPublic.oSys = contract(Contruct.TRIAL_DIV.RegisteredTrial, -1)
        ' The over-limit status is checked first, so the following dialog checks start from a
        ' contract that is known to have expired.
        Assert.Equal(Contruct.AUTH_RESULTS.OverTimeLimit, focus.modPublic.oSys.getAuthorizedStatus(Contruct.AUTH_FILE_VERSION.Current))
        Assert.Equal("focusのお試し利用期間が終了しました", showLicenceDialog(New focus.frmAlertFinishedTrial, "btnOK", "lblTitle"))

        focus.modPublic.oSys = contract(Contruct.TRIAL_DIV.AdditionalTrial, -1)
        Assert.Equal(Contruct.TRIAL_DIV.AdditionalTrial, focus.modPublic.oSys.getTrialDiv())
        Assert.Equal("focusの追加お試し利用期間が終了しました", showLicenceDialog(New focus.frmAlertFinishedTrialAddition, "btnOK", "lblTitle"))

        focus.modPublic.oSys = contract(Contruct.TRIAL_DIV.NotDemo, -1)
        ' TimeLimit comes from the contract's own limit date (yesterday here), and the title is
        ' expected to show that date as yyyy/MM/dd.
        Dim vOvertime As New focus.frmOvertime With {.TimeLimit = CType(focus.modPublic.oSys.getLimitedDate(), DateTime).Date}
        Assert.Equal("focusの使用期限（" & Now.Date.AddDays(-1).ToString("yyyy/MM/dd") & "）を過ぎました", showLicenceDialog(vOvertime, "btnOK", "lblTitle"))

        ' a contract with no limit date is not authorised: the licence dialog tells why (its own
        ' close button sits in the contact group, usable only with a licence file)
        focus.modPublic.oSys = contract(Contruct.TRIAL_DIV.NotDemo, Nothing)
        ' AuthResultType is set before the dialog is shown, so the message it displays matches
        ' this contract's result.
        Dim vLicense As New focus.frmLicense With {.AuthResultType = focus.modPublic.oSys.getAuthorizedStatus(Contruct.AUTH_FILE_VERSION.Current)}
        Assert.StartsWith("コンピューターの日付の設定について不整合", showLicenceDialog(vLicense, Nothing, "lblMessage"))
        Assert.NotEqual(Contruct.AUTH_RESULTS.OK, vLicense.AuthResultType)
    End Sub

End Class

''' <summary>
''' Acts on a form that the code under test shows modally: runs pAction once on the first visible
''' form of type pType, from Application.Idle (which Mono also raises inside ShowDialog).
''' </summary>
Friend Module formDriver

    Public Sub WhenShown(ByVal pType As Type, ByVal pAction As Action(Of Form))
        Dim vHandler As EventHandler = Nothing
        ' The handler is declared before it is assigned, so the lambda can refer to itself when it
        ' removes itself.
        vHandler = Sub(s, e)
                       ' Is compares the Type objects exactly, so a subclass of pType does not
                       ' match, and a form that is open but hidden is ignored.
                       Dim vForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType() Is pType)
                       If vForm IsNot Nothing Then
                           ' The handler is removed before pAction runs, so the action fires only
                           ' once even if Idle is raised again while it runs, for example inside a
                           ' nested ShowDialog.
                           RemoveHandler Application.Idle, vHandler
                           pAction(vForm)
                       End If
                   End Sub
        ' If no matching form ever becomes visible, the handler stays attached to
        ' Application.Idle.
        AddHandler Application.Idle, vHandler
    End Sub

End Module
