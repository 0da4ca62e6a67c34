Imports System.IO
Imports Xunit

Public Class focusStartTests

    <Fact>
    Public Sub StartWithoutLicenceFileShowsE003AndEnds()
        Dim vDrive As String = testEnv.SystemDrive()
        File.Delete(Path.Combine(vDrive, "focus", "focus-s.vxd"))

        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher
                                   Application.Run(New focus.frmMain())

                                   Assert.Contains(vWatcher.Messages, Function(m) m.StartsWith("<<E-003>>"))
                               End Using
                           End Sub)
        Assert.False(File.Exists(Path.Combine(vDrive, "focus", "focus-s.vxd")))
    End Sub

End Class
