Imports System.IO
Imports Xunit

Public Class veldefenTests

    ''' <summary>
    ''' Opens veldefen's form on an empty init_key.mdb, types the two boxes, clicks OK and returns
    ''' the messages it shows.
    ''' </summary>
    Private Function enterInstallId(ByVal p1 As String, ByVal p2 As String) As List(Of String)
        Dim vMessages As List(Of String) = Nothing
        ' MakeDatabase deletes any earlier file first, so each call starts from an init_key.mdb
        ' built only from the shipped schema.
        testEnv.MakeDatabase(Path.Combine(testEnv.SystemDrive(), "focus", "data", "sp", "init_key.mdb"), "init_key.sql")
        ' OnUiThread waits until the work is done and rethrows its failure, so vMessages, set
        ' inside the closure, is filled by the time it is returned below.
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vForm As New veldefen.frmMain
                                   vForm.Show()
                                   vForm.txt1.Text = p1
                                   vForm.txt2.Text = p2
                                   vForm.btnOK.PerformClick()
                                   ' Messages are copied out here, before the Using block disposes
                                   ' the watcher and the form.
                                   vMessages = vWatcher.Messages
                               End Using
                           End Sub)
        Return vMessages
    End Function

    <Fact>
    Public Sub UnknownInstallIdIsRefused()
        Dim vMessages As List(Of String) = enterInstallId("ABCD", "1234")

        Assert.Equal({"<<W-000>>" & vbCrLf & "入力されたインストールIDに該当するデータはありません。"}, vMessages)
        ' Besides the warning, a refused id must leave no focus-s.vxd under the test SystemDrive.
        Assert.False(File.Exists(Path.Combine(testEnv.SystemDrive(), "focus", "focus-s.vxd")))
    End Sub

    <Fact>
    Public Sub ShortInstallIdAsksForTheWholeId()
        ' Three characters instead of the four in the test above get a different warning, before
        ' any lookup.
        Assert.Equal({"<<W-000>>" & vbCrLf & "インストールIDを正しく入力してください。"}, enterInstallId("ABC", "1234"))
    End Sub

    <Fact>
    Public Sub CancelAsksThenCloses()
        testEnv.OnUiThread(Sub()
                               Using vWatcher As New dialogWatcher, vForm As New veldefen.frmMain
                                   vForm.Show()
                                   ' Answering No to the first click must leave the form open, and
                                   ' Yes to the second must close it.
                                   vWatcher.Answers.Enqueue(DialogResult.No)
                                   vForm.btnCancel.PerformClick()
                                   Assert.True(vForm.Visible)

                                   vWatcher.Answers.Enqueue(DialogResult.Yes)
                                   vForm.btnCancel.PerformClick()
                                   Assert.False(vForm.Visible)
                                   ' The two clicks each showed one message.
                                   Assert.Equal(2, vWatcher.Messages.Count)
                               End Using
                           End Sub)
    End Sub

End Class
