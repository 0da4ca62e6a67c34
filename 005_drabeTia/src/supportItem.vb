' Holds the contact details of one support desk as plain string properties and formats them into a
' multi-line text block. All fields start as empty strings and change only through their setters.
' getSupportInfo reads the fields at call time, so the text reflects their latest values.
Imports System.Text

'*********************************************************************************
' サポート情報Itemクラス
'
' @Class Name : supportItem.vb
' @Version    : 1.00
' @Creation Date  : 2009.1
' @Last Update Date :
' @Class Description
'   サポート情報を管理する。
'
'*********************************************************************************

Public Class supportItem
#Region "メンバー変数..."
    Private vName As String = String.Empty        '表示名称
    Private vTel As String = String.Empty     　　 'サポート電話番号
    Private vFax As String = String.Empty         'サポートFAX番号
    Private vMail As String = String.Empty        'サポートメール
    Private vUrl As String = String.Empty         'サポートURL
    Private vUserPage As String = String.Empty    'サポートユーザーページ
    Private vOpened As String = String.Empty      'サポート受付期間

#End Region

#Region "property..."
    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return vTel
        End Get
        Set(ByVal value As String)
            vTel = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return vFax
        End Get
        Set(ByVal value As String)
            vFax = value
        End Set
    End Property

    Public Property Mail() As String
        Get
            Return vMail
        End Get
        Set(ByVal value As String)
            vMail = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return vUrl
        End Get
        Set(ByVal value As String)
            vUrl = value
        End Set
    End Property

    Public Property UserPage() As String
        Get
            Return vUserPage
        End Get
        Set(ByVal value As String)
            vUserPage = value
        End Set
    End Property
    Public Property Opened() As String
        Get
            Return vOpened
        End Get
        Set(ByVal value As String)
            vOpened = value
        End Set
    End Property

#End Region

#Region "method.."
    ''' <summary>
    ''' サポート情報を取得する。
    ''' </summary>
    ''' <returns>サポート情報</returns>
    ''' <remarks></remarks>
    Public Function getSupportInfo() As String
        Dim vRet As String = Nothing
        Try
            ' Produces five lines joined by CR LF with no trailing line break: the name, then
            ' labelled telephone, fax, email and hours lines. Url and UserPage are not included.
            Dim vSb As New StringBuilder
            vSb.Append(vName)
            vSb.Append(vbCrLf)
            vSb.Append("　　TEL　 　 ")
            ' A field set to Nothing appends nothing, leaving only its label on that line.
            vSb.Append(vTel)
            vSb.Append(vbCrLf)
            vSb.Append("　　FAX　 　 ")
            vSb.Append(vFax)
            vSb.Append(vbCrLf)
            vSb.Append("    Email     ")
            vSb.Append(vMail)
            vSb.Append(vbCrLf)
            vSb.Append("    営業時間 ")
            vSb.Append(vOpened)
            ' For Name "Desk", Tel "1", Fax "2", Mail "m" and Opened "9-17", the result is Desk,
            ' then the TEL line ending in 1, the FAX line ending in 2, the Email line ending in m,
            ' and the hours line ending in 9-17.
            vRet = vSb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        Return vRet
    End Function

#End Region

End Class
