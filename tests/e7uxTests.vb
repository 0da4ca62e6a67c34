Imports System.IO
Imports Microsoft.Win32
Imports Xunit

Public Class e7uxTests

    Private Const FORMS_KEY As String = "Software\focus-s\focus\General\Forms"
    ' backup.cfg and bin beside the exe (here the test host's folder)
    Private Shared ReadOnly vBin As String = Path.Combine(Application.StartupPath, "bin")
    Private Shared ReadOnly vCfg As String = Path.Combine(Application.StartupPath, "backup.cfg")

    ''' <summary>
    ''' An update as the user starts it: backup.cfg and bin beside the exe (here the test host's
    ''' folder), the install under the drive's Program Files.
    ''' </summary>
    <Fact>
    Public Sub UpdateCopiesWithBackupsOnceAndResetsForms()
        Dim vInstall As String = installFolder()
        Try
            Directory.CreateDirectory(Path.Combine(vBin, "sub"))
            File.WriteAllText(Path.Combine(vBin, "focus.exe"), "new")
            File.WriteAllText(Path.Combine(vBin, "sub", "x.dll"), "x")
            File.WriteAllText(vCfg, "ver=.2.bk" & vbCrLf & "reset=true" & vbCrLf)
            Directory.CreateDirectory(Path.Combine(vInstall, "sub"))
            File.WriteAllText(Path.Combine(vInstall, "focus.exe"), "old")
            File.WriteAllText(Path.Combine(vInstall, "focus.1.bk.exe"), "older")
            Registry.CurrentUser.CreateSubKey(FORMS_KEY & "\frmMain").Close()

            Assert.Equal({"プログラムのアップデートが完了しました。"}, runUpdate())

            Assert.Equal("new", File.ReadAllText(Path.Combine(vInstall, "focus.exe")))
            Assert.Equal("old", File.ReadAllText(Path.Combine(vInstall, "focus.2.bk.exe")))
            Assert.Equal("x", File.ReadAllText(Path.Combine(vInstall, "sub", "x.dll")))
            Assert.False(File.Exists(Path.Combine(vInstall, "focus.1.bk.exe")))
            Assert.Null(Registry.CurrentUser.OpenSubKey(FORMS_KEY))
        Finally
            cleanUp()
        End Try
    End Sub

    ''' <summary>
    ''' backup.cfg without a ver line: the replaced files are kept with the default suffix .bk. A
    ''' subfolder that the install lacks is made.
    ''' </summary>
    <Fact>
    Public Sub UpdateWithoutVersionKeepsBackupsWithTheDefaultSuffix()
        Dim vInstall As String = installFolder()
        Try
            Directory.CreateDirectory(vBin)
            File.WriteAllText(Path.Combine(vBin, "focus.exe"), "new")
            File.WriteAllText(Path.Combine(vBin, "drabeTia.dll"), "newdll")
            Directory.CreateDirectory(Path.Combine(vBin, "newtool"))
            File.WriteAllText(Path.Combine(vBin, "newtool", "t.dll"), "t")
            File.WriteAllText(vCfg, "reset=false" & vbCrLf)
            Directory.CreateDirectory(vInstall)
            File.WriteAllText(Path.Combine(vInstall, "focus.exe"), "old")
            File.WriteAllText(Path.Combine(vInstall, "drabeTia.dll"), "olddll")

            Assert.Equal({"プログラムのアップデートが完了しました。"}, runUpdate())

            Assert.Equal("new", File.ReadAllText(Path.Combine(vInstall, "focus.exe")))
            Assert.Equal("old", File.ReadAllText(Path.Combine(vInstall, "focus.bk.exe")))
            Assert.Equal("olddll", File.ReadAllText(Path.Combine(vInstall, "drabeTia.bk.exe")))
            Assert.False(File.Exists(Path.Combine(vInstall, "drabeTia.exe")))
            Assert.Equal("t", File.ReadAllText(Path.Combine(vInstall, "newtool", "t.dll")))
        Finally
            cleanUp()
        End Try
    End Sub

    ''' <summary>
    ''' A native process named as a program of the list stands in for it: Retry asks again, Cancel
    ''' asks to confirm, Yes ends the updater before it reads anything.
    ''' </summary>
    <Theory>
    <InlineData("focus")>
    <InlineData("focusDataCheck")>
    Public Sub UpdateRefusesWhileAFocusProgramRuns(ByVal pName As String)
        Dim vFake As String = Path.Combine(Path.GetDirectoryName(testEnv.SystemDrive()), pName)
        File.Copy("/bin/sleep", vFake, True)

        Using vProc As Process = Process.Start(New ProcessStartInfo(vFake, "60") With {.UseShellExecute = False})
            Try
                Using vWatcher As New dialogWatcher
                    vWatcher.Answers.Enqueue(DialogResult.Retry)
                    vWatcher.Answers.Enqueue(DialogResult.Cancel)
                    vWatcher.Answers.Enqueue(DialogResult.Yes)
                    Application.Run(New e7ux.frmMain)

                    Assert.Equal(3, vWatcher.Messages.Count)
                    Assert.StartsWith("focusに関するプログラムが起動しています。", vWatcher.Messages(0))
                    Assert.Equal(vWatcher.Messages(0), vWatcher.Messages(1))
                    Assert.Equal("アップデートを中止しますか？", vWatcher.Messages(2))
                End Using
            Finally
                vProc.Kill()
                vProc.WaitForExit()
                File.Delete(vFake)
            End Try
        End Using
    End Sub

    ''' <summary>The install under the drive's Program Files.</summary>
    Private Shared Function installFolder() As String
        Return Path.Combine(testEnv.SystemDrive(), "Program Files", "veldefen", "focus-s")
    End Function

    Private Shared Sub cleanUp()
        If Directory.Exists(vBin) Then Directory.Delete(vBin, True)
        File.Delete(vCfg)
        If Directory.Exists(installFolder()) Then Directory.Delete(installFolder(), True)
    End Sub

    ''' <summary>Runs the updater as the user starts it and returns the messages it showed.</summary>
    Private Shared Function runUpdate() As List(Of String)
        Using vWatcher As New dialogWatcher
            ' The completion box takes any answer; should a program of e7ux's list run on this
            ' machine meanwhile, these cancel the update instead of retrying for ever.
            vWatcher.Answers.Enqueue(DialogResult.Cancel)
            vWatcher.Answers.Enqueue(DialogResult.Yes)
            Application.Run(New e7ux.frmMain)
            Return vWatcher.Messages
        End Using
    End Function

End Class
