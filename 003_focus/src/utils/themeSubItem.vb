' Holds one control's font colour, font size and back colour for a named form.
' themeItem.getSubItem builds one per m_control_app row, and getSubItemByControl finds them by
' ControlName.
Namespace utils
''' <summary>
''' テーマの各コントロールごとの配色設定に関する項目を抽出するためのクラス
''' </summary>
''' <remarks></remarks>
Public Class themeSubItem
    Private vFormName As String = String.Empty
    ''' <summary>
    ''' This is the lookup key: getSubItemByControl compares it with Control.Name and returns the
    ''' first equal entry.
    ''' </summary>
    Private vControlName As String = String.Empty
    ''' <summary>
    ''' New Color() equals Color.Empty, so an unset colour can be told apart from black through
    ''' IsEmpty.
    ''' </summary>
    Private vFontColor As System.Drawing.Color = New System.Drawing.Color()
    ''' <summary>
    ''' Zero until set; a Font cannot be built with size 0, so set this before creating a font from
    ''' it.
    ''' </summary>
    Private vFontSize As Single = 0
    ''' <summary>
    ''' Also Color.Empty until set; getSubItem fills it from back_color.
    ''' </summary>
    Private vBackColor As System.Drawing.Color = New System.Drawing.Color()

    ''' <summary>
    ''' フォーム名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FormName() As String
        Get
            Return vFormName
        End Get
        Set(ByVal value As String)
            vFormName = value
        End Set
    End Property

    ''' <summary>
    ''' コントロール名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ControlName() As String
        Get
            Return vControlName
        End Get
        Set(ByVal value As String)
            vControlName = value
        End Set
    End Property

    ''' <summary>
    ''' フォント色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FontColor() As System.Drawing.Color
        Get
            Return vFontColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            vFontColor = value
        End Set
    End Property

    ''' <summary>
    ''' フォントサイズ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FontSize() As Single
        Get
            Return vFontSize
        End Get
        Set(ByVal value As Single)
            vFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' 背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BackColor() As System.Drawing.Color
        Get
            Return vBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            vBackColor = value
        End Set
    End Property

End Class
End Namespace
