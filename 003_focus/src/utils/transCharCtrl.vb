' Swaps characters one for one between two fixed 16-character alphabets, source to destination
' when encrypting and the reverse when decrypting. The lookup is by position, and characters
' outside the alphabet being read from are copied unchanged.
Namespace utils
''' <summary>
''' 指定された文字を暗号化するために置き換える文字を管理するクラス
''' </summary>
''' <remarks></remarks>
Public Class transCharCtrl

    ''' <summary>
    ''' 置き換え元
    ''' </summary>
    ''' <remarks></remarks>
    Private Const vSRC_CHARACTERS As String = "0123456789ABCDEF"

    ''' <summary>
    ''' 置き換え後
    ''' </summary>
    ''' <remarks></remarks>
    Private Const vDST_CHARACTERS As String = "XHJ4AZ36FRCE7W8Y"

    ''' <summary>
    ''' 暗号化モード
    ''' </summary>
    ''' <remarks></remarks>
    Enum ENCRYPTO_MODE
        emEncrypto = 1
        emDecrypto = 2
    End Enum

    ''' <summary>
    ''' 入力された文字を暗号化/復号化する
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EncryptoDecrypto(ByVal mode As ENCRYPTO_MODE, ByVal p As String) As String
        Try
            ' Only emEncrypto maps source to destination; any other value, even an undefined one,
            ' decrypts.
            If mode = ENCRYPTO_MODE.emEncrypto Then
                EncryptoDecrypto = TranslateString(p, vSRC_CHARACTERS, vDST_CHARACTERS)
            Else
                EncryptoDecrypto = TranslateString(p, vDST_CHARACTERS, vSRC_CHARACTERS)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 文字の置き換え処理を行う
    ''' </summary>
    ''' <param name="pValue"></param>
    ''' <param name="pSrc"></param>
    ''' <param name="pDst"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TranslateString(ByVal pValue As String, ByVal pSrc As String, ByVal pDst As String) As String
        Dim oSb As System.Text.StringBuilder = Nothing
        Dim i As Integer = 0
        Dim iIndex As Integer = 0
        Dim chars() As Char
        Dim tmp As Char

        Try
            oSb = New System.Text.StringBuilder()
            chars = pDst.ToCharArray()

            For Each tmp In pValue.ToCharArray()
                ' IndexOf on a Char is ordinal, so lowercase letters such as a are not found and
                ' stay as they are.
                iIndex = pSrc.IndexOf(tmp)

                ' A match at position i becomes the character at position i of the other alphabet.
                ' Both alphabets hold 16 distinct characters, so a string made only of source
                ' characters decrypts back to itself.
                If iIndex >= 0 Then
                    oSb.Append(chars(iIndex).ToString())
                Else
                    oSb.Append(tmp.ToString())
                End If
            Next

            TranslateString = oSb.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
