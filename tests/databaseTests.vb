Imports Xunit
Imports focus.students

''' <summary>
''' Each test opens its connection through testEnv.StartBehindLicence and disconnects in a Finally,
''' so a failed assertion still closes the database.
''' </summary>
Public Class databaseTests

    <Fact>
    Public Sub ConnectingRunsTheUpgradeOfOlderDatabases()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            Dim vCmd = vConn.CreateCommand()
            ' The test passes only if this query runs: the three columns it names must exist once
            ' the connection is open.
            vCmd.CommandText = "SELECT t_plan.display_seq, fb_period.period_sub_name, fb_period.average_correct FROM t_plan, fb_period"
            vCmd.ExecuteReader().Close()
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

    <Fact>
    Public Sub StudentWrittenByStudentItemReadsBackAndNumbersCountAsNumbers()
        Dim vConn = testEnv.StartBehindLicence()
        Try
            ' As text, "9" would be the largest code; expecting 12 from getMaxIdx checks that the
            ' codes are compared as numbers.
            For Each vCode As String In {"9", "12"}
                Dim vStudent As New studentItem With {.UnqCode = vCode, .Name = "生徒" & vCode, .ClassName = "2組", .SheetNo = 5,
                                                      .SchoolLevel = New schoolLevelItem(schoolLevelItem.SCHOOL_CODE.Junior, 2)}
                vStudent.Add(vConn)
            Next

            Dim vRead As studentItem = studentItem.getData(vConn, "12")
            ' The fields are compared as one string array, so a failure shows every field side by
            ' side.
            Assert.Equal({"生徒12", "2組", "5", "Junior", "2"},
                         {vRead.Name, vRead.ClassName, vRead.SheetNo.ToString, vRead.SchoolLevel.SchCode.ToString, vRead.SchoolLevel.Level.ToString})
            Assert.Equal(12L, studentCtrl.getMaxIdx(vConn))
        Finally
            focus.modDB.DisconnectMDB(vConn)
        End Try
    End Sub

End Class
