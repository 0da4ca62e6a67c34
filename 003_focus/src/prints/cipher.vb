Imports System.IO
Imports System.Text

Namespace prints
''' <summary>
''' Turns files that start with the ENCODED_DECLARE header into decoded copies in DstFolder.
''' DstFolder must be set before OpenCipher is called, because the destination path is built from
''' it.
''' </summary>
Public Class cipher

    '暗号化ファイル判定コード
    Private Const ENCODED_DECLARE As String = "ENCODED_BY_CIPHER"

    '暗号化時の鍵（個々でいろいろ改変）
    Private Const ENCODE_KEY As String = "<ENCODE_KEY>"

    ''' <summary>
    ''' OpenCipher overwrites vSrcName and sets vDstName, so these properties reflect the most
    ''' recent call.
    ''' </summary>
    Private vSrcName As String = String.Empty
    Private vDstName As String = String.Empty
    Private vDstFolder As String = String.Empty

    Public Property SrcName() As String
        Set(ByVal value As String)
            vSrcName = value
        End Set
        Get
            Return vSrcName
        End Get
    End Property

    Public Property DstName() As String
        Set(ByVal value As String)
            vDstName = value
        End Set
        Get
            Return vDstName
        End Get
    End Property

    Public Property DstFolder() As String
        Set(ByVal value As String)
            vDstFolder = value
        End Set
        Get
            Return vDstFolder
        End Get
    End Property

    ''' <summary>
    ''' Returns the path of the decoded copy, which has the same file name inside DstFolder, or
    ''' String.Empty when the source lacks the header. For example, with DstFolder "out" and source
    ''' "in\r.dat" the result is "out\r.dat". DstFolder is created if it is missing.
    ''' </summary>
    Public Function OpenCipher(ByVal pFileName As String) As String
        Dim iStr As StringBuilder = Nothing
        Dim oFile As FileInfo = Nothing
        Dim oFolder As DirectoryInfo = Nothing
        Try
            vSrcName = pFileName
            oFile = New FileInfo(pFileName)
            oFolder = New DirectoryInfo(vDstFolder)
            If oFolder.Exists = False Then
                oFolder.Create()
            End If

            If isEncoded() = True Then
                ' The destination is opened with FileMode.Create in isDecoded, so an existing file
                ' of that name is replaced.
                vDstName = vDstFolder & "\" & oFile.Name
                If isDecoded() = True Then
                    Return DstName
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H35, False, "Cipherエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally

            oFile = DestroyObject(oFile)
            oFolder = DestroyObject(oFolder)

        End Try
    End Function


    ' 暗号化されているか？
    Private Function isEncoded() As Boolean

        Dim br As BinaryReader = Nothing
        Dim sr As FileStream = Nothing

        Try
            sr = New FileStream(vSrcName, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(sr)

            ' The header is ASCII, so its character count equals its byte count under code page
            ' 932. A file shorter than the header yields fewer bytes and compares unequal.
            Dim buffer() As Byte = br.ReadBytes(ENCODED_DECLARE.Length)
            If ENCODED_DECLARE = System.Text.Encoding.GetEncoding(932).GetString(buffer) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            'DB、ファイル解放
            If br IsNot Nothing Then
                br.Close()
                DestroyObject(br)
            End If

            If sr IsNot Nothing Then
                sr.Close()
                DestroyObject(sr)
            End If
        End Try
    End Function

    Private Function isDecoded() As Boolean

        Dim buffer As Byte
        Dim j As Integer
        Dim iRet As Boolean
        Dim encLen As Integer
        Dim enckey() As Byte
        Dim isEnc As Boolean
        Dim dw As FileStream = Nothing
        Dim bw As BinaryWriter = Nothing
        Dim dr As FileStream = Nothing
        Dim br As BinaryReader = Nothing

        Try
            ' Each key character becomes one byte through Asc. With an empty key a single zero
            ' byte is used, so j Mod encLen never divides by zero and only ni changes the output.
            encLen = ENCODE_KEY.Length
            If encLen > 0 Then
                ReDim enckey(encLen - 1)
                For j = 0 To encLen - 1
                    enckey(j) = CType(Asc(ENCODE_KEY.Substring(j, 1)), Byte)
                Next
            Else
                ReDim enckey(0)
                enckey(0) = 0
                encLen = 1
            End If

            '既に暗号化されたモノか再確認
            isEnc = isEncoded()
            If isEnc = False Then
                iRet = False
                Return iRet
            End If

            dr = New FileStream(vSrcName, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(dr)

            'ファイル識別子を読み込む
            Dim buffer2() As Byte = br.ReadBytes(ENCODED_DECLARE.Length)

            dw = New FileStream(vDstName, FileMode.Create, FileAccess.Write)
            bw = New BinaryWriter(dw)

            'ファイルを1バイトずつ読み込み、鍵と排他的orを取って書き込む
            j = 0
            Dim ni As Byte = 0
            Dim i As Integer
            ' The loop runs for the file length minus the header, so every byte after the header
            ' is handled once. Each output byte is the input Xor key(j) Xor ni. For example, input
            ' &H41 with key byte &H03 and ni 1 gives &H43.
            For i = 0 To dr.Length - ENCODED_DECLARE.Length - 1
                'ファイルの内容を1バイト読み込む
                buffer = br.ReadByte()
                'XOR計算を行う
                buffer = (buffer Xor (enckey(j Mod encLen) Xor ni))
                '出力ファイルに書き込む
                bw.Write(buffer)
                '鍵のインデックスが鍵の長さを超えていたら先頭に戻す
                j = (j + 1) Mod encLen
                ' ni + 1 is computed as Integer before Mod, so 255 wraps to 0 without a Byte
                ' overflow.
                ni = ((ni + 1) Mod 256)
            Next

            iRet = True
            Return iRet
        Catch ex As Exception
            Throw ex
        Finally
            'DB、ファイル解放
            If bw IsNot Nothing Then
                ' Closing the writer flushes the last bytes to the decoded file before the streams
                ' are released.
                bw.Close()
                DestroyObject(bw)
            End If

            If dw IsNot Nothing Then
                dw.Close()
                DestroyObject(dw)
            End If

            If br IsNot Nothing Then
                br.Close()
                DestroyObject(br)
            End If

            If dr IsNot Nothing Then
                dr.Close()
                DestroyObject(dr)
            End If
        End Try
    End Function

End Class
End Namespace
