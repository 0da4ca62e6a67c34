' Appends log lines to one Shift_JIS text file that is opened for the object's lifetime. The
' constructor creates the folder if needed and builds the file name from a template using the
' current time. Write adds one line per call: a timestamp, a severity tag and the message.
' StreamWriter buffers its output, so lines may reach the file only when Dispose flushes and
' closes it.
Imports System.IO

''' <summary>
''' ログ書き込みクラス
'''   基本的にログの時のみ利用される
''' </summary>
Public Class logCtrl
    Implements IDisposable

    Public Enum LOG_ALIGN
        Info = 0
        Warning = 1
        Critical = 2
    End Enum

    Private vSw As StreamWriter = Nothing

    ''' <summary>
    ''' コンストラクター処理
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(ByVal pFolderName As String _
          , ByVal pFilenameTemplate As String)

        Dim vDi As DirectoryInfo = Nothing
        Dim vFilename As String = String.Empty

        vDi = Nothing

        Dim vStartTime As Date = Nothing

        Try
            vDi = New DirectoryInfo(pFolderName)
            If Not (vDi.Exists) Then vDi.Create()

            vStartTime = Now

            ' Tokens are replaced with zero-padded local time values, with HH on a 24-hour clock;
            ' for example, "app_YYYYMMDD_HHMISS.log" gives a name that changes each second. Two
            ' instances created in the same second share one file, since it is opened for
            ' appending.
            vFilename = pFilenameTemplate
            vFilename = vFilename.Replace("YYYY", vStartTime.Year.ToString("0000"))
            vFilename = vFilename.Replace("MM", vStartTime.Month.ToString("00"))
            vFilename = vFilename.Replace("DD", vStartTime.Day.ToString("00"))
            vFilename = vFilename.Replace("HH", vStartTime.Hour.ToString("00"))
            vFilename = vFilename.Replace("MI", vStartTime.Minute.ToString("00"))
            vFilename = vFilename.Replace("SS", vStartTime.Second.ToString("00"))

            ' True opens the file in append mode, so an existing file with the same name is
            ' extended rather than overwritten.
            vSw = New StreamWriter(vDi.FullName + "\" + vFilename, True, System.Text.Encoding.GetEncoding("Shift_JIS"))

        Catch ex As Exception
            Throw ex
        Finally
            vDi = util.DestroyObject(vDi)
        End Try
    End Sub

    Public Sub Write(ByVal pLogAlign As LOG_ALIGN _
                   , ByVal pMessage As String)

        Dim vSb As System.Text.StringBuilder = Nothing

        Try
            vSb = New System.Text.StringBuilder

            vSb.Append(Now.ToString("yyyy.MM.dd. HH:mm:ss "))
            Select Case pLogAlign
                Case LOG_ALIGN.Info
                    vSb.Append("□情報□ ")
                Case LOG_ALIGN.Warning
                    vSb.Append("■警告■ ")
                Case LOG_ALIGN.Critical
                    vSb.Append("■障害■ ")
                Case Else
                    vSb.Append("□不明□ ")
            End Select
            vSb.Append(pMessage)
            vSw.WriteLine(vSb.ToString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' A second call finds vSw set to Nothing and does nothing; errors from Flush and Close are
        ' ignored so that the writer is still disposed.
        If Not (vSw Is Nothing) Then
            Try
                vSw.Flush()
                vSw.Close()
            Catch ex As Exception
                '特に何もしない
            End Try

            vSw.Dispose()
            vSw = Nothing
        End If
    End Sub
End Class
