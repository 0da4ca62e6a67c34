' Extends the standard text box with three input conveniences: selecting all text when focus
' arrives, moving focus to the next control on Enter, and tinting the background to mark a
' required field. Each behavior is switched by its own property. The two color properties only
' supply values that the IsInputRequired setter applies, so the color changes at the moment
' IsInputRequired is assigned.
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class lsTextBox
    Inherits TextBox

    '=========================================================================================
    ' プロパティー
    '=========================================================================================
#Region "プロパティー..."
    ''' <summary>
    ''' リターンキー押下した時の動作
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private vIsFocusNextByEnter As Boolean = False
    ''' <summary>
    ''' Off by default, so Enter behaves as in a plain TextBox unless this is set.
    ''' </summary>
    Public Property IsFocusNextByEnter() As Boolean
        Get
            Return Me.vIsFocusNextByEnter
        End Get
        Set(ByVal value As Boolean)
            Me.vIsFocusNextByEnter = value
        End Set
    End Property

    ' 入力必須スイッチ
    Private vIsInputRequired As Boolean = False
    Public Property IsInputRequired() As Boolean
        Get
            Return Me.vIsInputRequired
        End Get
        Set(ByVal value As Boolean)
            Me.vIsInputRequired = value
            ' The color is applied only here. Changing RequiredBackColor or NotRequiredBackColor
            ' later does not recolor the box until IsInputRequired is assigned again.
            If Me.vIsInputRequired = True Then
                Me.BackColor = vRequiredBackColor
            Else
                ' The non-required color is stored as a KnownColor and converted here, so system
                ' colors such as Window can be chosen.
                Me.BackColor = System.Drawing.Color.FromKnownColor(vNotRequiredBackColor)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 必須入力色(vIsRequered = True:)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private vRequiredBackColor As Color = Color.MistyRose
    Public Property RequiredBackColor() As Color
        Get
            Return Me.vRequiredBackColor
        End Get
        Set(ByVal value As Color)
            Me.vRequiredBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 必須入力でない色(vIsRequered = False:)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private vNotRequiredBackColor As KnownColor = KnownColor.Window
    Public Property NotRequiredBackColor() As KnownColor
        Get
            Return Me.vNotRequiredBackColor
        End Get
        Set(ByVal value As KnownColor)
            Me.vNotRequiredBackColor = value
        End Set
    End Property

    '-----------------------------------------------------------------------------------------
    ' フォーカス取得時に全選択する(デフォルト:True)
    '-----------------------------------------------------------------------------------------
    Private vIsFocusAndSelection As Boolean = True
    ''' <summary>
    ''' True by default, so entering the box selects its whole content.
    ''' </summary>
    Public Property IsFocusAndSelection() As Boolean

        Get
            Return Me.vIsFocusAndSelection
        End Get

        Set(ByVal value As Boolean)
            Me.vIsFocusAndSelection = value
        End Set
    End Property
#End Region

    '=========================================================================================
    ' メソッド
    '=========================================================================================
#Region "メソッド..."

    '-----------------------------------------------------------------------------------------
    ' フォーカスを受け取ったら内容を全選択する
    '-----------------------------------------------------------------------------------------
    Private Sub lsTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Enter

        ' 内容を全選択する
        If Me.vIsFocusAndSelection = True Then Me.SelectAll()

    End Sub

    '-----------------------------------------------------------------------------------------
    ' リターンキー押下時の処理
    '-----------------------------------------------------------------------------------------
    Private Sub lsTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyClass.KeyDown

        'リターンキー押下した時に次のコントロールにフォーカス
        If e.KeyCode = Keys.Enter AndAlso Me.IsFocusNextByEnter = True Then
            ' The arguments are: forward unless Shift is held, so Shift+Enter moves back; only
            ' tab-stop controls; nested containers are searched; and the search wraps around at
            ' the end of the tab order.
            Me.Parent.SelectNextControl(Me, _
                                        Not e.Shift, _
                                        True, _
                                        True, _
                                        True)
        End If

    End Sub

#End Region

End Class
