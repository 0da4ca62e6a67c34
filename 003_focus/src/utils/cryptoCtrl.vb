Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace utils
''' <summary>
''' 共通クラス(暗号・復号化)
''' </summary>
''' <remarks></remarks>
Public Class cryptoCtrl

    ''' <summary>文字列を暗号化する</summary> 
    ''' <param name="str">暗号化する文字列</param> 
    ''' <param name="key">暗号化に使用するキー(任意の文字列)</param> 
    ''' <returns>暗号化された文字列</returns> 
    ''' <remarks></remarks>
    Function EncryptString(ByVal str As String, ByVal key As String) As String 
        ' 評価する文字列をバイト型配列へ変換する(UTF-8形式) 
        Dim bytesStr As Byte() = System.Text.Encoding.UTF8.GetBytes(str) 
        ' DESCryptoServiceProviderオブジェクトの作成 
        Dim desObj As New DESCryptoServiceProvider() 
        ' Keyに使用するキーをバイト型配列へ変換する(UTF-8形式) 
        Dim bytesKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key) 
        ' Key・IVに値をセットする 
        desObj.Key = ResizeBytesArray(bytesKey, desObj.Key.Length)
        ' Key and IV are both built from the same key bytes, each resized to the DES size of 8
        ' bytes. The same text and key therefore always give the same output, and DecryptString
        ' can rebuild both from the key alone.
        desObj.IV = ResizeBytesArray(bytesKey, desObj.IV.Length) 
        ' 暗号化したデータを書き出すためのMemoryStream
        Dim ms As New MemoryStream() 
        ' 暗号化するためのICryptoTransformを作成 
        Dim encryptor As ICryptoTransform = desObj.CreateEncryptor() 
        ' 書き込むためのCryptoStreamの作成 
        Dim cs As New CryptoStream(ms, encryptor, CryptoStreamMode.Write) 
        ' 書き込む 
        cs.Write(bytesStr, 0, bytesStr.Length) 
        ' FlushFinalBlock writes the padded last block into ms, so ToArray must come after it.
        ' Even an empty string yields one 8-byte block, which is 12 Base64 characters.
        cs.FlushFinalBlock() 
        ' 暗号化されたデータを取得 
        Dim bytesResult As Byte() = ms.ToArray() 
        ' 閉じる 
        cs.Close() 
        ms.Close() 
        ' Base64でエンコードして、文字列にする 
        Return Convert.ToBase64String(bytesResult) 
    End Function 

    ''' <summary>暗号化された文字列を復号化する</summary> 
    ''' <param name="str">復号化する文字列</param> 
    ''' <param name="key">復号化に使用するキー(任意の文字列)</param> 
    ''' <returns>復号化された文字列</returns> 
    ''' <remarks></remarks>
    Function DecryptString(ByVal str As String, ByVal key As String) As String 
        ' VB string comparison treats Nothing as equal to String.Empty, so both return an empty
        ' string without decoding. EncryptString never produces an empty string.
        If str = String.Empty Then Return String.Empty

        ' DESCryptoServiceProviderオブジェクトの作成 
        Dim desObj As New DESCryptoServiceProvider() 
        ' Keyに使用するキーをバイト型配列へ変換する(UTF-8形式) 
        Dim bytesKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key) 
        ' Key・IVに値をセットする 
        desObj.Key = ResizeBytesArray(bytesKey, desObj.Key.Length)
        ' Key derivation must match EncryptString exactly. Any change to it would stop previously
        ' stored strings from decrypting.
        desObj.IV = ResizeBytesArray(bytesKey, desObj.IV.Length) 
        ' 復号化するようにバイト型配列へ戻す（Base64デコード） 
        Dim bytes As Byte() = Convert.FromBase64String(str) 
        ' 暗号化されたデータを読み込むためのMemoryStream
        Dim ms As New MemoryStream(bytes) 
        ' 復号化するためのICryptoTransformオブジェクトを作成 
        Dim decryptor As ICryptoTransform = desObj.CreateDecryptor() 
        ' 読み込むためのCryptoStreamオブジェクトの作成 
        Dim cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read) 
        ' 読み込む 
        Dim sr As New StreamReader(cs, System.Text.Encoding.UTF8)
        ' Decryption happens as the reader pulls data. Text that is not valid Base64 already threw
        ' FormatException at FromBase64String; a wrong key either throws CryptographicException
        ' here or yields garbled text.
        Dim ret As String = sr.ReadToEnd() 
        ' 閉じる 
        sr.Close() 
        cs.Close() 
        ms.Close() 
        Return ret 
    End Function 

    ''' <summary>Byte型配列を指定した大きさに拡大・縮小する</summary> 
    ''' <param name="bytes">拡大される、もとのByte型配列</param> 
    ''' <param name="newSize">新しい配列の大きさ</param> 
    ''' <returns>拡大・縮小された配列</returns> 
    ''' <remarks></remarks>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte() 
        ' A new Byte array starts with every element zero, so the copy and XOR steps below begin
        ' from zeros.
        Dim newBytes(newSize - 1) As Byte 
        Dim i As Integer
        ' Example with newSize 8: a 5-byte source fills positions 0 to 4 and leaves positions 5 to
        ' 7 at zero.
        If bytes.Length <= newSize Then 
            '新しい配列の方が大きいときはそのままコピー 
            For i = 0 To bytes.Length - 1 
                newBytes(i) = bytes(i) 
            Next i 
        Else 
            '新しい配列の方が小さいとき 
            '長い部分は、XORをとって新しい配列に入れる 
            Dim j As Integer = 0
            ' Longer sources are folded, with byte i XORed into position i mod newSize. A 10-byte
            ' key puts bytes 0 to 7 in place, then XORs byte 8 into position 0 and byte 9 into
            ' position 1.
            For i = 0 To bytes.Length - 1 
                newBytes(j) = CType(newBytes(j) Xor bytes(i), Byte) 
                j = j + 1 
                ' Wrapping the index lets folding continue from the start for sources more than
                ' twice newSize.
                If j >= newBytes.Length Then j = 0
            Next i 
        End If 
        Return newBytes 
    End Function 
End Class
End Namespace
