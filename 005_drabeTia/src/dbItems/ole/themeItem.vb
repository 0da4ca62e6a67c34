' Builds a screen theme from its application code, name, colour values, grid size and grid flag by
' setting the inherited fields directly; frmUtil reads IsShowGrid and calls setTheme with it.
Namespace dbItems.ole
    ''' <summary>
    ''' 画面テーマアイテムクラス
    ''' </summary>
    ''' <remarks>
    ''' <para>History:2011/11/11 Created</para>
    ''' </remarks>
    Public Class themeItem
        Inherits dbItems.themeItem

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Sub New(ByVal pAppCode As Integer, ByVal pName As String, ByVal pBack As Integer, ByVal pForeLabel As Integer, ByVal pForeButton As Integer, ByVal pBorderButton As Integer, _
                ByVal pGridSize As Integer, ByVal pIsShowGrid As Boolean)
            vAppCode = pAppCode
            vName = pName
            vBack = pBack
            vForeLabel = pForeLabel
            vForeButton = pForeButton
            vBorderButton = pBorderButton
            vGridSize = pGridSize
            vIsShowGrid = pIsShowGrid
        End Sub

    End Class
End Namespace
