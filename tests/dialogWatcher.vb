Imports System.Reflection

''' <summary>
''' Answers the message boxes that the code under test shows (Mono raises Application.Idle inside
''' modal dialogs): records each text, then closes the box with the next queued answer, or OK.
''' </summary>
Public Class dialogWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)

    Public Sub New()
        AddHandler Application.Idle, AddressOf onIdle
    End Sub

    Private Sub onIdle(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" AndAlso f.DialogResult = DialogResult.None Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf onIdle
    End Sub

End Class
