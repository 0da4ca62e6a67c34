' Fetches a URI's body as Shift_JIS text and turns a query-string-like response into a hashtable.
' getWebResponseTable calls getWebRequest, splits the text on "&", and splits each entry at its
' first "=". For each key, only the first value is kept. Errors in fetching are rethrown by
' getWebRequest, while getWebResponseTable logs them and returns the pairs it had already parsed.
Imports System.Text
Imports System.Net
Imports System.IO

Namespace utils
Public Class webClientItem

    'Webリクエストで制御パラメータを渡し、結果を受け取る。
    Public Shared Function getWebRequest(ByVal pUri As String) As String

        Dim wc As WebClient = Nothing
        Dim sr As StreamReader = Nothing
        Dim req As Stream = Nothing
        Dim res As String = String.Empty

        Try

            wc = New WebClient
            wc.Credentials = New NetworkCredential("USERNAME", "PASSWORD")
            req = wc.OpenRead(pUri)
            ' Decodes the body as Shift_JIS, so responses in other encodings would come back
            ' garbled.
            sr = New StreamReader(req, System.Text.Encoding.GetEncoding("Shift_JIS"))
            res = sr.ReadToEnd
            getWebRequest = res

        Catch ex As Exception

            Throw ex

        Finally

            ' The reader is closed before the stream it wraps; the Nothing checks cover failures
            ' before either was created.
            If sr IsNot Nothing Then
                sr.Close()
                modCommon.DestroyObject(sr)
            End If

            If req IsNot Nothing Then
                req.Close()
                modCommon.DestroyObject(req)
            End If

        End Try

    End Function

    '文字列レスポンスをテーブル化する
    Public Shared Function getWebResponseTable(ByVal pUri As String) As System.Collections.Hashtable
        Dim rtn As Hashtable = Nothing
        Dim res As String = String.Empty
        Dim index As Integer = 0
        Try
            rtn = New Hashtable
            res = webClientItem.getWebRequest(pUri)
            If res = String.Empty Then
                getWebResponseTable = rtn
                Exit Function
            End If

            ' Example: "a=1&b=&a=2&c" gives a→"1" and b→""; the second "a" is ignored and "c",
            ' which has no "=", is skipped.
            Dim items() As String = Split(res, "&")

            For Each temp As String In items
                index = temp.IndexOf("=")
                ' Requiring index > 0 also skips entries that start with "=", which would have an
                ' empty key.
                If index > 0 Then
                    If rtn.Contains(temp.Substring(0, index)) = False Then
                        If index + 1 >= temp.Length Then
                            rtn.Add(temp.Substring(0, index), String.Empty)
                        Else
                            rtn.Add(temp.Substring(0, index), temp.Substring(index + 1, temp.Length - (index + 1)))
                        End If
                    End If
                End If
            Next
            getWebResponseTable = rtn
        Catch ex As Exception
            ' Errors raised while logging are swallowed so that the table is still returned.
            Try
                If oLog IsNot Nothing Then
                    oLog.Write(logCtrl.LOG_ALIGN.laCritical, ex.Message)
                End If
            Catch ex2 As Exception
            End Try
            getWebResponseTable = rtn
        End Try
    End Function

End Class
End Namespace
