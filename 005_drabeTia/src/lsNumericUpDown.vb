''' <summary>
''' NumericUpDown that selects its whole text on entry and can move focus on Enter as Tab does,
''' backwards with Shift+Enter. It can also tint its background to mark a required field. The tint
''' is applied only when IsInputRequired is assigned, using the RequiredBackColor or
''' NotRequiredBackColor in force at that moment.
''' </summary>
Public Class lsNumericUpDown : Inherits System.Windows.Forms.NumericUpDown

    Private vIsFocusNextByEnter As Boolean = False
    Private vIsInputRequired As Boolean = False
    ''' <summary>
    ''' Changing this or NotRequiredBackColor later shows no effect until IsInputRequired is
    ''' assigned again.
    ''' </summary>
    Private vRequiredBackColor As Color = Color.MistyRose
    Private vNotRequiredBackColor As KnownColor = KnownColor.Window

#Region "プロパティ"

    ' Enterキー押下時に、フォーカスを移動するかどうかを判定するフラグ
    Public Property IsFocusNextByEnter() As Boolean
        Get
            Return Me.vIsFocusNextByEnter
        End Get
        Set(ByVal value As Boolean)
            Me.vIsFocusNextByEnter = value
        End Set
    End Property

    Public Property IsInputRequired() As Boolean
        Get
            Return Me.vIsInputRequired
        End Get
        Set(ByVal value As Boolean)
            Me.vIsInputRequired = value
            If Me.vIsInputRequired Then
                Me.BackColor = vRequiredBackColor
            Else
                Me.BackColor = Color.FromKnownColor(vNotRequiredBackColor)
            End If
        End Set
    End Property

    Public Property RequiredBackColor() As Color
        Get
            Return vRequiredBackColor
        End Get
        Set(ByVal value As Color)
            vRequiredBackColor = value
        End Set
    End Property

    Public Property NotRequiredBackColor() As KnownColor
        Get
            Return vNotRequiredBackColor
        End Get
        Set(ByVal value As KnownColor)
            vNotRequiredBackColor = value
        End Set
    End Property

#End Region

    Private Sub lsNumericUpDown_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Selects the text as shown, e.g. all 6 characters of 12,345, so typing replaces the
        ' number.
        Me.Select(0, Me.Text.Length)
    End Sub

    Private Sub lsNumericUpDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Other keys, and Enter while IsFocusNextByEnter is False, keep the default NumericUpDown
        ' behaviour.
        If e.KeyCode = Keys.Enter Then
            ' Focus moves among tab-stop controls only, into nested containers, wrapping past the
            ' last or first; Parent must not be Nothing.
            If Me.IsFocusNextByEnter Then
                ' Shiftが押されていない場合は Me の次のコントロールをアクティブにする
                ' Shiftが押されていた場合は Me の前のコントロールをアクティブにする
                Me.Parent.SelectNextControl(Me, e.Shift = False, True, True, True)
            End If
        End If

    End Sub

End Class
