' On load the form hooks the application's idle event. At the first idle pass it refreshes the
' shared AcrobatStandardObject: it releases the object through DestroyObject, calls QuitProcess
' for "Acrobat", then rebuilds the object with getAcrobatWorker for "AcroExch.App". It then
' unhooks itself and closes.
Option Strict Off
Option Explicit On

Imports System.Security

Public Class frmRefreshAcrobat

    ''' <summary>
    ''' Set in refreshAcrobat's Finally, so the refresh runs at most once per form instance.
    ''' </summary>
    Private vIsProceed As Boolean = False

    Private Sub frmRefreshAcrobat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            AddHandler Application.Idle, AddressOf Me.OnIdle

        Catch ex As Exception

        End Try
    End Sub


    '**********************************
    '
    '   アイドル処理
    '
    '**********************************
    Private Sub OnIdle(ByVal s As Object, ByVal e As System.EventArgs)
        Try
            Application.DoEvents()
            If vIsProceed = True Then
                Exit Sub
            Else
                refreshAcrobat()
            End If
        Catch ex As Exception

        Finally
            ' The Finally runs even when the refresh was skipped, so the handler is removed and
            ' the form closes after the first idle pass.
            RemoveHandler Application.Idle, AddressOf Me.OnIdle
            Me.Close()
        End Try
    End Sub

    Private Sub refreshAcrobat()
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Each step has its own Try so a failure in one step does not skip the later steps.
            Try
                AcrobatStandardObject = DestroyObject(AcrobatStandardObject)
            Catch ex As Exception
            End Try

            Try
                QuitProcess("Acrobat", True)
            Catch ex As Exception
            End Try

            Try
                AcrobatStandardObject = getAcrobatWorker(AcrobatStandardObject, "AcroExch.App", False)
            Catch ex As Exception
            End Try

        Catch ex As Exception

        Finally
            vIsProceed = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
