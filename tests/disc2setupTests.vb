Imports System.IO
Imports Xunit

Public Class disc2setupTests

    <Fact>
    Public Sub FileCopyStepCopiesFromStartupFolderToSystemDrive()
        Dim vDrive As String = testEnv.SystemDrive()
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "setupsrc"))
        File.WriteAllText(Path.Combine(Application.StartupPath, "setupsrc", "a.txt"), "step")

        Dim vItem As disc2setup.commandItem = disc2setup.commandItem.createItem("FC,setupsrc\a.txt,fc\a.txt", New Label)
        vItem.Execute()

        Assert.Equal("step", File.ReadAllText(Path.Combine(vDrive, "fc", "a.txt")))
    End Sub

End Class
