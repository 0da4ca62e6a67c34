' Borderless flat button that shows only an image. It shows lsMouseOverImage while the pointer is
' over it or it has focus, and lsLeavedImage otherwise. Text always reads back empty and focus
' cues are off, so nothing but the image is drawn. The flat style and the first image are applied
' in OnCreateControl.
Option Strict On
Option Explicit On 

Public Class lsImageButton : Inherits Button

    Private vLeavedImage As Image = Nothing
    Private vMouseOverImage As Image = Nothing

    Public Property lsLeavedImage() As Image
        Get
            Return vLeavedImage
        End Get
        Set(ByVal value As Image)
            vLeavedImage = value
        End Set
    End Property

    Public Property lsMouseOverImage() As Image
        Get
            Return vMouseOverImage
        End Get
        Set(ByVal value As Image)
            vMouseOverImage = value
        End Set
    End Property

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Property Text() As String
        Get
            ' A set value is still stored on the base class; only this getter hides it, so the
            ' caption is never painted.
            Return String.Empty
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    Private Sub setImage(ByVal isMouseOver As Boolean)

        ' A property left unset puts Nothing into Image; any error here is ignored and leaves the
        ' current image.
        Try
            If isMouseOver Then
                Me.Image = vMouseOverImage
            Else
                Me.Image = vLeavedImage
            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Sub New()
        Me.InitializeComponent()

        Me.SetStyle(ControlStyles.Opaque, False)

        ' ボタン押下時、フォーカス取得時に反転する色をNULLにする
        ' これをしないと、背景色がボタン押下時に反転してしまう
        Me.FlatAppearance.MouseDownBackColor = Nothing
        Me.FlatAppearance.MouseOverBackColor = Nothing
        ' A zero border lets the image fill the button edge to edge.
        Me.FlatAppearance.BorderSize = 0

    End Sub
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' FlatAppearance colours and border size only take effect in Flat style.
        Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat

        setImage(False)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        setImage(True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        setImage(False)
    End Sub

    ''' <summary>
    ''' Keyboard focus shows the hover image too, so tabbing to the button highlights it as hovering
    ''' would.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        setImage(True)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
        setImage(False)
    End Sub

End Class
