' Pairs a field name with an OleDbParameter in a plain holder whose values are set through the
' properties or the two-argument constructor.
Imports System.Data.OleDb

Namespace utils
''' <summary>
''' DBへSELECT命令を作成する際の必要な情報を格納するためのクラス
''' </summary>
''' <remarks></remarks>
Public Class dbSelectItem
    ''' <summary>
    ''' Starts as an empty string, so FieldName never reads Nothing unless it is set to Nothing.
    ''' </summary>
    Private vFieldName As String = String.Empty
    Private vParameter As OleDbParameter = Nothing

    Public Property FieldName() As String
        Get
            Return vFieldName
        End Get
        Set(ByVal value As String)
            vFieldName = value
        End Set
    End Property

    Public Property Parameter() As OleDbParameter
        Get
            Return vParameter
        End Get
        Set(ByVal value As OleDbParameter)
            vParameter = value
        End Set
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="pFieldName">検索対象フィールド名</param>
    ''' <param name="pParameter">パラメータ</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pFieldName As String, ByVal pParameter As OleDbParameter)
        ' Both arguments go through the property setters and are stored as given, without any
        ' check.
        Me.FieldName = pFieldName
        Me.Parameter = pParameter
    End Sub


End Class
End Namespace
