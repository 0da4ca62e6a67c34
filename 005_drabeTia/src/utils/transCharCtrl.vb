' Substitutes characters one by one between two fixed 16-character alphabets to scramble and
' restore strings. EncryptoDecrypto picks the direction from the mode, and TranslateString
' performs the mapping. Characters outside the chosen source alphabet pass through unchanged.
Imports System.Text

Namespace utils
''' <summary>
''' 文字置換による暗号化・復号化を行う
''' </summary>
''' <remarks></remarks>
Public Class transCharCtrl

    Private Const vSRC_CHARACTERS As String = "0123456789ABCDEF"     '置換元文字
    Private Const vDST_CHARACTERS As String = "XHJ4AZ36FRCE7W8Y"     '置換先文字

    ''' <summary>
    ''' 暗号化・復号化モード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ENCRYPTO_MODE
        Encrypto = 1
        Decrypto = 2
    End Enum

    ''' <summary>
    ''' 文字列を暗号化または復号化する
    ''' </summary>
    ''' <param name="mode">暗号化・復号化モード</param>
    ''' <param name="p">対象文字列</param>
    ''' <returns>変換後の文字列</returns>
    ''' <remarks></remarks>
    Public Function EncryptoDecrypto(ByVal mode As ENCRYPTO_MODE, ByVal p As String) As String
        Try
            ' Any mode other than Encrypto, including undefined values, takes the reverse
            ' direction. Decrypto restores the original only if the input held no
            ' destination-alphabet character outside the source alphabet, since such characters
            ' pass encryption unchanged but are mapped on decryption.
            If mode = ENCRYPTO_MODE.Encrypto Then
                Return TranslateString(p, vSRC_CHARACTERS, vDST_CHARACTERS)
            Else
                Return TranslateString(p, vDST_CHARACTERS, vSRC_CHARACTERS)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 文字列の各文字を置換する
    ''' </summary>
    ''' <param name="pValue">対象文字列</param>
    ''' <param name="pSrc">置換元文字</param>
    ''' <param name="pDst">置換先文字</param>
    ''' <returns>置換後の文字列</returns>
    ''' <remarks></remarks>
    Private Function TranslateString(ByVal pValue As String, ByVal pSrc As String, ByVal pDst As String) As String
        Dim vSb As StringBuilder = Nothing
        Dim vPos As Integer = 0
        Dim vRet As String
        Dim vDstChars() As Char
        Dim vChar As Char
        Try
            vSb = New StringBuilder
            vDstChars = pDst.ToCharArray()
            For Each vChar In pValue.ToCharArray()
                ' IndexOf compares exactly, so lowercase letters are in neither alphabet and are
                ' copied as they are. The found position indexes pDst, which must be at least as
                ' long as pSrc.
                vPos = pSrc.IndexOf(vChar)
                If vPos >= 0 Then
                    vSb.Append(vDstChars(vPos).ToString())
                Else
                    vSb.Append(vChar.ToString())
                End If
            Next
            vRet = vSb.ToString()
        Catch ex As Exception
            Throw ex
        End Try
        Return vRet
    End Function

End Class
End Namespace
