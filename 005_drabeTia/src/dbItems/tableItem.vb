' Base types for the dbItems layer. tableItem is a row-mapper stub whose getItem returns Nothing.
' themeItem holds a theme's colors, list font size and grid flag and applies them to a control
' tree. setTheme recurses through containers: it paints the background of forms, status strips,
' tab pages and tab controls with Back, and gives each list box and list view a font of size
' GridSize. A theme whose AppCode is 0 is treated as unset and applies nothing. getRelatedPath
' resolves file names without a drive colon against a base path.
Namespace dbItems
Public Class tableItem
    ''' <summary>
    ''' Not Overridable, so sqlTableItem's Shadows version is chosen only when the reference is
    ''' typed as sqlTableItem.
    ''' </summary>
    Public Function getItem(ByVal pDBitem As dbItem, ByVal pDr As Common.DbDataReader) As Object
        Return Nothing
    End Function
End Class


''' <summary>
''' テーマ情報格納クラス
''' </summary>
''' <remarks></remarks>
Public Class themeItem
    ''' <summary>
    ''' 0 means no theme has been loaded; setTheme exits immediately in that case.
    ''' </summary>
    Protected vAppCode As Integer = 0
    Protected vName As String = String.Empty
    Protected vBack As Integer = 0
    Protected vForeLabel As Integer = 0
    Protected vForeButton As Integer = 0
    Protected vBorderButton As Integer = 0

    ''' <summary>
    ''' Used by setTheme as the font size, in points, for list boxes and list views. A value of zero
    ''' or less makes the Font constructor throw, and setTheme rethrows this with its own message.
    ''' </summary>
    Protected vGridSize As Integer = 0
    Protected vIsShowGrid As Boolean = True

#Region " getter/setter "
    ''' <summary>
    ''' アプリコード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property AppCode() As Integer
        Get
            Return Me.vAppCode
        End Get
        Set(value As Integer)
            Me.vAppCode = value
        End Set
    End Property

    ''' <summary>
    ''' 名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Name() As String
        Get
            Return Me.vName
        End Get
        Set(value As String)
            Me.vName = value
        End Set
    End Property

    ''' <summary>
    ''' 背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Back() As Integer
        Get
            Return Me.vBack
        End Get
        Set(value As Integer)
            Me.vBack = value
        End Set
    End Property

    ''' <summary>
    ''' ラベル色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property ForeLabel() As Integer
        Get
            Return Me.vForeLabel
        End Get
        Set(value As Integer)
            Me.vForeLabel = value
        End Set
    End Property

    ''' <summary>
    ''' ボタン色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property ForeButton() As Integer
        Get
            Return Me.vForeButton
        End Get
        Set(value As Integer)
            Me.vForeButton = value
        End Set
    End Property

    ''' <summary>
    ''' ボタン周囲線色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property BorderButton() As Integer
        Get
            Return Me.vBorderButton
        End Get
        Set(value As Integer)
            Me.vBorderButton = value
        End Set
    End Property

    ''' <summary>
    ''' グリッドサイズ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property GridSize() As Integer
        Get
            Return Me.vGridSize
        End Get
        Set(value As Integer)
            Me.vGridSize = value
        End Set
    End Property

    ''' <summary>
    ''' グリッドを表示するか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property IsShowGrid() As Boolean
        Get
            Return Me.vIsShowGrid
        End Get
        Set(value As Boolean)
            Me.vIsShowGrid = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal pAppCode As Integer _
                 , ByVal pName As String _
                 , ByVal pBack As Integer _
                 , ByVal pForeLabel As Integer _
                 , ByVal pForeButton As Integer _
                 , ByVal pBorderButton As Integer _
                 , ByVal pGridSize As Integer _
                 , ByVal pIsShowGrid As Boolean _
                 )

        Me.vAppCode = pAppCode
        Me.vName = pName
        Me.vBack = pBack
        Me.vForeLabel = pForeLabel
        Me.vForeButton = pForeButton
        Me.vBorderButton = pBorderButton
        Me.vGridSize = pGridSize
        Me.vIsShowGrid = pIsShowGrid
    End Sub

    Public Overridable Sub getAppData()
    End Sub

    ''' <summary>
    ''' Only the presence of ':' is tested. For example, "logo.png" with base "C:\app" becomes
    ''' "C:\app\logo.png", while "D:\x\logo.png" is returned unchanged. Because VB treats Nothing as
    ''' equal to String.Empty, both an empty name and Nothing return String.Empty.
    ''' </summary>
    Public Shared Function getRelatedPath(ByVal pFileName As String _
                                        , ByVal pBasePath As String) As String
        Try
            If (pFileName = String.Empty) Then Return String.Empty

            If (pFileName.IndexOf(":") < 0) Then
                Return pBasePath + "\" + pFileName
            End If

            Return pFileName
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub setTheme(ByVal f As Control)
        Dim vFont As Font = Nothing

        Try
            If (vAppCode = 0) Then Exit Sub

            ' Only the control passed in is checked here; children get the same check when the
            ' recursion below reaches them.
            If TypeOf f Is Form OrElse TypeOf f Is StatusStrip OrElse TypeOf f Is TabPage OrElse TypeOf f Is TabControl Then
                f.BackColor = Color.FromArgb(Back)
            End If

            ' List boxes and list views get a new Font built on the parent's font family and are
            ' not recursed into. Other controls are visited only if they have children, so a leaf
            ' button or label keeps its own colors and font.
            For Each c As Control In f.Controls
                If TypeOf c Is ListBox OrElse TypeOf c Is ListView Then
                    vFont = New Font(f.Font.FontFamily, GridSize, FontStyle.Regular)
                    c.Font = vFont
                ElseIf c.HasChildren Then
                    setTheme(c)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("テーマ情報の設定に失敗しました。" + ex.Message)
        End Try
    End Sub

   End Class
End Namespace
