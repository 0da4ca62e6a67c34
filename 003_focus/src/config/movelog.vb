' Appends one Shift_JIS text block to a log file under the focus path for each recorded move of
' the data locations.
Imports System.IO
Imports System.Text
Imports focus.modCommon


Namespace config

    Public Class movelog

        ''' <summary>
        ''' This begins with a backslash, so it is joined directly onto getfocusPath().
        ''' </summary>
        Private Const MOVELOG_FILENAME As String = "\focusBacks\引越し記録.txt"
        Private Const DATA_SEPARATOR As String = "----------"
        Private Const HEADER_MSG As String = "データファイルの引越しが行われました。"


        ''' <summary>
        ''' focusデータ移動履歴を引越し記録ファイルへ書き込み
        ''' </summary>
        Public Shared Sub Write(ByVal pLsdtPath As String, ByVal pMaterialPath As String)

            Dim sw As StreamWriter = Nothing

            Try
                ' True opens the file in append mode, which keeps earlier blocks. The file is
                ' created if it is missing, but its folder must already exist.
                sw = New StreamWriter(getfocusPath() & MOVELOG_FILENAME, True, Encoding.GetEncoding("Shift_JIS"))

                sw.WriteLine(HEADER_MSG)
                sw.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss"))
                sw.WriteLine("新しいプリントデータの場所：" & pLsdtPath)
                sw.WriteLine("新しいfocus資料の場所：" & pMaterialPath)
                sw.WriteLine(DATA_SEPARATOR)
                sw.WriteLine(String.Empty)

            Catch ex As Exception
                Throw ex

            Finally
                If Not sw Is Nothing Then
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If
            End Try

        End Sub

    End Class


End Namespace
