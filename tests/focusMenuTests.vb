Imports System.IO
Imports System.Reflection
Imports Xunit
Imports focus.config

''' <summary>
''' focus's menu and the screens of the start: settings, deleting students, login, personal study
''' and Acrobat refresh; all begin behind the licence check.
''' </summary>
Public Class focusMenuTests

    <Fact>
    Public Sub MenuOpensTheFormOfEachVisibleButton()
        ' Prepares the program behind the licence check; the later tests also use the connection
        ' it returns.
        testEnv.StartBehindLicence()
        focus.modPublic.oSys.UserInfo("ID") = "TEST-ID"
        Dim vOpened As New List(Of String)

        ' Everything that touches forms runs on the UI thread; vOpened is filled there and checked
        ' afterwards.
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vMenu As New focus.frmMenu
                                   vMenu.Show()
                                   ' Pairs each menu control with the form its click should open,
                                   ' in the order expected at the end.
                                   For Each vButton As KeyValuePair(Of String, Type) In {
                                           New KeyValuePair(Of String, Type)("lblConfig", GetType(focus.frmConfig)),
                                           New KeyValuePair(Of String, Type)("btnImport", GetType(focus.frmFeedbackImport)),
                                           New KeyValuePair(Of String, Type)("btnFeedbackClass", GetType(focus.frmFBAllStart)),
                                           New KeyValuePair(Of String, Type)("btnFeedbackPerson", GetType(focus.frmFBPersonStart)),
                                           New KeyValuePair(Of String, Type)("btnPoint", GetType(focus.frmPrintPoint))}
                                       ' The callback runs when the next form of that type is
                                       ' shown; it records the form and closes it, so the click
                                       ' returns.
                                       formDriver.WhenShown(vButton.Value, Sub(f)
                                                                               vOpened.Add(f.GetType().Name)
                                                                               f.Close()
                                                                           End Sub)
                                       Dim vControl As Control = vMenu.Controls(vButton.Key)
                                       If TypeOf vControl Is Button Then
                                           CType(vControl, Button).PerformClick()
                                       Else
                                           ' a link label has no PerformClick: its handler is called as a click calls it
                                           GetType(focus.frmMenu).GetMethod(vButton.Key & "_LinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vMenu, {vControl, Nothing})
                                       End If
                                       ' The menu stays visible after each form it opened has
                                       ' closed.
                                       Assert.True(vMenu.Visible)
                                   Next
                                   Assert.Empty(vWatcher.Messages)
                                   ' These four controls stay hidden in this setup.
                                   Assert.False(vMenu.btnPersonal.Visible OrElse vMenu.Button1.Visible OrElse vMenu.Button2.Visible OrElse vMenu.lblImport.Visible)
                               End Using
                           End Sub)

        Assert.Equal({"frmConfig", "frmFeedbackImport", "frmFBAllStart", "frmFBPersonStart", "frmPrintPoint"}, vOpened)
    End Sub

    <Fact>
    Public Sub ConfigShowsTheLicenceAndSavesThePrintPrograms()
        Dim vConn = testEnv.StartBehindLicence()
        focus.modPublic.oSys.UserInfo("ID") = "TEST-ID"
        ' The licence limit set here is what the limit label is expected to show.
        focus.modPublic.oSys.SecurityInfo("TimeLimit") = "2099/03/31"
        Dim vLabels As String() = Nothing

        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vConfig As New focus.frmConfig
                                   formDriver.WhenShown(GetType(focus.frmConfig), Sub(f)
                                                                                      Dim c As focus.frmConfig = CType(f, focus.frmConfig)
                                                                                      vLabels = {c.lblVersion.Text, c.lblLicenseID.Text, c.lblLimitDate.Text}
                                                                                      ' Index 2 for preview and index 4 for print are read
                                                                                      ' back after saving as the two enum values asserted
                                                                                      ' at the end.
                                                                                      c.cmbPreviewProgram.SelectedIndex = 2
                                                                                      c.cmbPrintProgram.SelectedIndex = 4
                                                                                      ' Answers the save question; the completion notice
                                                                                      ' follows it in the recorded messages.
                                                                                      vWatcher.Answers.Enqueue(DialogResult.Yes)
                                                                                      c.btnCommit.PerformClick()
                                                                                      ' Quit closes the dialog, so ShowDialog returns.
                                                                                      c.btnQuit.PerformClick()
                                                                                  End Sub)
                                   vConfig.ShowDialog()
                                   Assert.Equal({"<<Q-011>>" & vbCrLf & "保存しますか？", "<<I-006>>" & vbCrLf & "保存が完了しました。"}, vWatcher.Messages)
                                   ' After a save, the form reports that the caller has to
                                   ' refresh.
                                   Assert.True(vConfig.RequireRefresh)
                               End Using
                           End Sub)

        Assert.EndsWith("V", vLabels(0))
        Assert.Equal({"TEST-ID", "2099/03/31"}, vLabels.Skip(1))
        Assert.Equal(clsConfig.PRINT_PROGRAM_DIV.Reader, clsConfig.getPrintProgramDiv(vConn, clsConfig.PDF_OUTPUT_MODE.Preview))
        Assert.Equal(clsConfig.PRINT_PROGRAM_DIV.Foxit, clsConfig.getPrintProgramDiv(vConn, clsConfig.PDF_OUTPUT_MODE.Print))
    End Sub

    <Fact>
    Public Sub StudentsOverTheLimitAreListedAndTheChosenOnesDeleted()
        testEnv.StartBehindLicence()
        ' Turns on the student limit, so the start checks the number of active students.
        focus.modPublic.oSys.ContructInfo("isLimitedStudent") = 1
        Dim vSeats As String() = Nothing
        Dim vStatus As String() = Nothing
        Dim vContinuable As Boolean = False

        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vMain As New focus.frmMain
                                   focus.modPublic.StartUpType = focus.modConst.STARTUP_FORM.sfParent
                                   ' Opens the connection the students are added to.
                                   focusStartTests.callMain(vMain, "Connect")
                                   ' twelve students over a limit of ten: class 1 holds seats 7-12, class 2 seats 1-6
                                   For i As Integer = 1 To 12
                                       Dim vStudent As New focus.students.studentItem With {.UnqCode = CStr(i), .Name = "生徒" & i, .ClassName = If(i > 6, "1組", "2組"), .SheetNo = i,
                                                                                         .SchoolLevel = New focus.students.schoolLevelItem(focus.students.schoolLevelItem.SCHOOL_CODE.Junior, 2)}
                                       vStudent.Add(focus.modPublic.conn)
                                   Next
                                   Dim vCmd = focus.modPublic.conn.CreateCommand()
                                   vCmd.CommandText = "UPDATE t_student SET is_active = @p_is_active WHERE unq_code = @p_unq_code"
                                   focus.modDB.setDbParameter(vCmd, "p_is_active", False)
                                   focus.modDB.setDbParameter(vCmd, "p_unq_code", "12")
                                   ' Student 12 becomes inactive, so its status column shows 受講中止.
                                   vCmd.ExecuteNonQuery()

                                   formDriver.WhenShown(GetType(focus.frmDeleteStudents), Sub(f)
                                                                                              Dim d As focus.frmDeleteStudents = CType(f, focus.frmDeleteStudents)
                                                                                              ' Column 5 is the status. Classes are listed in
                                                                                              ' order, 1組 first (seats 7 to 12), so student 12 is
                                                                                              ' the sixth row, index 5.
                                                                                              vStatus = d.lst.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(5).Text).ToArray()
                                                                                              CType(d.lst.ListViewItemSorter, focus.forms.ListViewItemComparer).Column = 3
                                                                                              d.lst.Sort()
                                                                                              ' After sorting on column 3, seats read 1 to 12 in
                                                                                              ' number order; text order would put 10, 11 and 12
                                                                                              ' right after 1.
                                                                                              vSeats = d.lst.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(3).Text).ToArray()
                                                                                              ' closing while over the limit asks whether to stop the start: No stays
                                                                                              vWatcher.Answers.Enqueue(DialogResult.No)
                                                                                              d.btnClose.PerformClick()
                                                                                              ' After the sort, rows 10 and 11 hold seats 11 and
                                                                                              ' 12; deleting them leaves 10 students, the limit.
                                                                                              d.lst.Items(10).Checked = True
                                                                                              d.lst.Items(11).Checked = True
                                                                                              ' Answers Yes to the delete confirmation.
                                                                                              vWatcher.Answers.Enqueue(DialogResult.Yes)
                                                                                              d.btnDelete.PerformClick()
                                                                                              ' Now that the count is at the limit, closing asks
                                                                                              ' nothing.
                                                                                              d.btnClose.PerformClick()
                                                                                          End Sub)
                                   ' Returns whether the start may go on after the deletion.
                                   vContinuable = focusStartTests.callMain(vMain, "restructedStudents")
                                   ' Substring(2, 5) skips the leading "<<" and keeps a code such
                                   ' as "W-168".
                                   Assert.Equal({"W-168", "W-166", "W-167", "I-004"}, vWatcher.Messages.Select(Function(m) m.Substring(2, 5)))
                               End Using
                           End Sub)

        ' listed in class order with the stopped student marked; seats sort as numbers
        Assert.Equal(Enumerable.Repeat("受講中", 5).Concat({"受講中止"}).Concat(Enumerable.Repeat("受講中", 6)), vStatus)
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(i) CStr(i)), vSeats)
        Assert.True(vContinuable)
        ' Two students are deleted, leaving 10, and student 12 is no longer found.
        Assert.Equal(10, focus.students.studentCtrl.getStudentCount(focus.modPublic.conn))
        Assert.Null(focus.students.studentItem.getData(focus.modPublic.conn, "12"))
    End Sub

    <Fact>
    Public Sub LoginAcceptsAUserOfFocusDatAndRefusesAWrongPassword()
        testEnv.StartBehindLicence()
        ' The login reads its users from focus.dat in the program folder.
        Dim vDat As String = Path.Combine(Application.StartupPath, "focus.dat")
        Dim vStillOpen As Boolean = True
        Try
            testEnv.MakeDatabase(vDat, "focus-dat.sql")
            Dim vDatConn = focus.modDB.ConnectToMDB(Nothing, vDat)
            Dim vUser As New focus.users.userInfo("sensei", "pass1") With {.UserName = "先生", .Authority = focus.users.userInfo.USER_AUTHORITIES.Superuser}
            vUser.AddData(vDatConn)
            ' The file is disconnected after writing, so the login opens it on its own.
            focus.modDB.DisconnectMDB(vDatConn)

            testEnv.OnUiThread(Sub()
                                   Using vWatcher As New dialogWatcher, vLogin As New focus.frmLogin
                                       formDriver.WhenShown(GetType(focus.frmLogin), Sub(f)
                                                                                         Dim l As focus.frmLogin = CType(f, focus.frmLogin)
                                                                                         l.tbxUserId.Text = "sensei"
                                                                                         l.tbxPwd.Text = "wrong"
                                                                                         l.btnLogin.PerformClick()
                                                                                         ' A wrong password shows an error and leaves the
                                                                                         ' form open.
                                                                                         vStillOpen = l.Visible
                                                                                         l.tbxPwd.Text = "pass1"
                                                                                         ' The right password closes the form, so ShowDialog
                                                                                         ' returns.
                                                                                         l.btnLogin.PerformClick()
                                                                                     End Sub)
                                       vLogin.ShowDialog()
                                       Assert.Contains(vWatcher.Messages, Function(m) m.EndsWith("ユーザー名またはパスワードが違います。"))
                                   End Using
                               End Sub)

            Assert.True(vStillOpen)
            ' The logged-in user's name and authority come from the row added to focus.dat.
            Assert.Equal({"先生", "Superuser"}, {focus.modPublic.oUser.UserName, focus.modPublic.oUser.Authority.ToString})
        Finally
            ' The shared connection is closed before the file is deleted.
            focus.modDB.DisconnectMDB(focus.modPublic.conn)
            File.Delete(vDat)
        End Try
    End Sub

    <Fact>
    Public Sub PersonalStudyStartsThePrintAgentAndAcrobatRefreshRenewsItsObject()
        Dim vConn = testEnv.StartBehindLicence()
        clsConfig.setPrintProgramDiv(vConn, clsConfig.PRINT_PROGRAM_DIV.Auto, clsConfig.PRINT_PROGRAM_DIV.Standard)
        ' Cleared so that vFirst can only hold an object the personal-study click creates.
        focus.modPublic.AcrobatStandardObject = Nothing
        Dim vFirst As Object = Nothing
        ' Ctrl+F5 refreshes only where .pdf opens with Acrobat (the association, not m_config)
        Dim vAcrobat As String = Path.Combine(testEnv.SystemDrive(), "Program Files", "Adobe", "Acrobat.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(vAcrobat))
        File.WriteAllText(vAcrobat, "")
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".pdf").SetValue("", "AcroExch.Document")
        ' The .pdf class points to an open command whose quoted path names a file that exists.
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("AcroExch.Document\shell\open\command").SetValue("", """" & vAcrobat & """ ""%1""")

        Try
            testEnv.OnUiThread(Sub()
                                   Using vWatcher As New dialogWatcher, vMenu As New focus.frmMenu
                                       vMenu.Show()
                                       ' btnPersonal is hidden: its handler is called as its click calls it
                                       GetType(focus.frmMenu).GetMethod("btnPersonal_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vMenu, {vMenu.btnPersonal, EventArgs.Empty})
                                       ' Keeps the object created by the click to compare it with
                                       ' the one after Ctrl+F5.
                                       vFirst = focus.modPublic.AcrobatStandardObject
                                       Assert.True(vMenu.KeyPreview)
                                       ' KeyPreview is on, so the form's own OnKeyDown receives
                                       ' Ctrl+F5 before any child control.
                                       GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vMenu, {New KeyEventArgs(Keys.Control Or Keys.F5)})
                                       Assert.Empty(vWatcher.Messages)
                                   End Using
                               End Sub)
        Finally
            ' False means no error if a key is already gone.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".pdf", False)
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("AcroExch.Document", False)
        End Try

        ' The personal-study click sets this continue status.
        Assert.Equal(focus.modConst.SYSTEM_CONTINUE_STATUS.ResumeBase, focus.modPublic.SystemContinueStatus)
        Assert.Equal("AcroExch.App", vFirst.GetType().FullName)
        Assert.Equal("AcroExch.App", focus.modPublic.AcrobatStandardObject.GetType().FullName)
        ' Ctrl+F5 replaces the object with a new one of the same type.
        Assert.NotSame(vFirst, focus.modPublic.AcrobatStandardObject)
    End Sub

End Class
