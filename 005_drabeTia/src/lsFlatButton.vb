' Popup-style button whose text turns, on hover, to the inverse of
' FlatAppearance.MouseOverBackColor, so it contrasts with the hover background. On leave the text
' returns to its earlier colour. Both colours are captured once, on the first MouseEnter, from the
' values in force then.
Option Strict On
Option Explicit On 

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Design

Public Class lsFlatButton : Inherits Button

    Private vMouseOverForeColor As System.Drawing.Color = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
    Private vMouseLeaveForeColor As System.Drawing.Color = System.Drawing.Color.FromKnownColor(KnownColor.ControlText)
    Private vIsConfigured As Boolean = False

    Public Sub New()
        InitializeComponent()

        Me.FlatStyle = Windows.Forms.FlatStyle.Popup

    End Sub

    Private Function getAltColor(ByVal c As Color) As Color
        Dim a As Byte = 0
        Dim r As Byte = 0
        Dim g As Byte = 0
        Dim b As Byte = 0
        Dim ret As Color

        Try
            a = c.A
            r = c.R
            g = c.G
            b = c.B
            ' Each channel is inverted, so (255, 200, 0) becomes (0, 55, 255) with alpha kept; 255
            ' minus a byte always fits back into a Byte.
            r = CType(255 - r, Byte)
            g = CType(255 - g, Byte)
            b = CType(255 - b, Byte)

            ret = Color.FromArgb(a, r, g, b)

        Catch ex As Exception
            Throw ex
        End Try

        Return ret
    End Function

    Private Sub lsFlatButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Captured once only, so a ForeColor or MouseOverBackColor changed after the first hover
        ' is not picked up, and leaving restores the colour saved then.
        If Not Me.vIsConfigured Then
            vMouseOverForeColor = getAltColor(Me.FlatAppearance.MouseOverBackColor)
            vMouseLeaveForeColor = Me.ForeColor
            vIsConfigured = True
        End If

        Me.ForeColor = vMouseOverForeColor
    End Sub

    Private Sub lsFlatButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        Me.ForeColor = vMouseLeaveForeColor
    End Sub
End Class
