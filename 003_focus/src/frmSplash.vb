' Splash form that shows the product version and a progress bar whose steps also step the
' background through seven shades of blue, from light to dark. Callers advance it by calling
' IncrementBar.
Option Strict Off
Option Explicit On
Imports System.Drawing
Public NotInheritable Class frmSplash

    Private vBackColors() As System.Drawing.Color = {Color.LightSteelBlue, Color.CornflowerBlue, Color.RoyalBlue, Color.Blue, Color.MediumBlue, Color.DarkBlue, Color.MidnightBlue}
    '*********************************************************
    '
    '   フォームロード
    '
    '*********************************************************
    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.lblVersion.Text = Application.ProductVersion.ToString()
            Me.pBar.Value = 0
            ' With seven colours the bar takes seven steps.
            Me.pBar.Maximum = vBackColors.Count
        Catch ex As Exception
        End Try
    End Sub

    Public Sub IncrementBar()
        Try
            ' The bar is clamped at Maximum, so extra calls leave it full.
            If Me.pBar.Value + 1 > Me.pBar.Maximum Then
                Me.pBar.Value = Me.pBar.Maximum
            Else
                Me.pBar.Value += 1
            End If
            ' On the first call Value goes from 0 to 1 and picks CornflowerBlue. At 7, index 7
            ' would be past the end, so the last colour, MidnightBlue, is used instead.
            ' LightSteelBlue is never applied here.
            If Me.pBar.Value >= vBackColors.Count Then
                Me.BackColor = vBackColors(vBackColors.Count - 1)
            Else
                Me.BackColor = vBackColors(Me.pBar.Value)
            End If
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
End Class
