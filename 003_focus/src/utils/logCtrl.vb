' Appends timestamped lines tagged with a severity to a log file that the constructor opens and
' that stays open until Dispose. The constructor creates the folder when it is missing, fills the
' date and time tokens in the file name template, and opens the file for append in Shift_JIS.
' Write puts the current time and a label chosen from the LOG_ALIGN value in front of each
' message, with a fallback label for undefined values. Dispose flushes, closes and clears the
' writer, so a second call does nothing.
Imports System.IO

Namespace utils
''' <summary>
''' ログ出力用クラス
''' </summary>
''' <remarks></remarks>
Public Class logCtrl
    Implements IDisposable

    ''' <summary>
    ''' Opened once by the constructor, used by every Write and released by Dispose; a Write after
    ''' Dispose finds Nothing here and fails.
    ''' </summary>
    Private vSw As StreamWriter = Nothing

    ''' <summary>
    ''' ログ出力行の種別
    ''' </summary>
    ''' <remarks></remarks>
    Enum LOG_ALIGN
        laInfo
        laWarning
        laCritical
    End Enum

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="pFolderName">ログファイルの格納場所</param>
    ''' <param name="pFilenameTemplate">ログファイル名の命名規則（pFolderName+"\"+pFileNameTemplateが使用される)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pFolderName As String, ByVal pFilenameTemplate As String)
        Dim oDir As DirectoryInfo = Nothing
        Dim pFilename As String = String.Empty
        Dim oNow As Date = Nothing

        Try
            oDir = New DirectoryInfo(pFolderName)

            'ディレクトリが存在しなければつくる
            If Not oDir.Exists() Then
                oDir.Create()
            End If

            ' One clock reading feeds every token, so all parts of the name come from the same
            ' instant.
            oNow = Now

            'Filenameのデフォルト命名規則
            '"focus.log"
            'focus_YYYY_MM_DD_HH_MI_SS.log
            pFilename = pFilenameTemplate
            ' Replacement is plain text, so every occurrence of a token in the template is
            ' swapped; month 3 becomes 03 and minute 7 becomes 07.
            pFilename = pFilename.Replace("YYYY", oNow.Year.ToString("0000"))
            pFilename = pFilename.Replace("MM", oNow.Month.ToString("00"))
            pFilename = pFilename.Replace("DD", oNow.Day.ToString("00"))
            pFilename = pFilename.Replace("HH", oNow.Hour.ToString("00"))
            pFilename = pFilename.Replace("MI", oNow.Minute.ToString("00"))
            pFilename = pFilename.Replace("SS", oNow.Second.ToString("00"))

            ' Append True reuses an existing file of the same name, so a template without time
            ' tokens keeps adding to one file.
            vSw = New StreamWriter(oDir.FullName & "\" & pFilename, True, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Catch ex As Exception
            Throw ex
        Finally
            oDir = DestroyObject(oDir)
        End Try
    End Sub

    ''' <summary>
    ''' ログ文字列を出力する
    ''' </summary>
    ''' <param name="pLogAlign"></param>
    ''' <param name="pMessage"></param>
    ''' <remarks></remarks>
    Public Sub Write(ByVal pLogAlign As LOG_ALIGN, ByVal pMessage As String)
        Dim oSb As System.Text.StringBuilder = Nothing

        Try
            oSb = New System.Text.StringBuilder()

            oSb.Append(Now.ToString("yyyy.MM.dd. HH:mm:ss "))

            Select Case pLogAlign
                Case logCtrl.LOG_ALIGN.laInfo
                    oSb.Append("□情報□ ")
                Case logCtrl.LOG_ALIGN.laWarning
                    oSb.Append("■警告■ ")
                Case logCtrl.LOG_ALIGN.laCritical
                    oSb.Append("■障害■ ")
                Case Else
                    oSb.Append("□不明□ ")
            End Select

            oSb.Append(pMessage)

            ' The StreamWriter buffers lines, so they may reach the file only on its own flushes
            ' or at Dispose.
            vSw.WriteLine(oSb.ToString())
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' インスタンスを破棄する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not vSw Is Nothing Then
            Try
                vSw.Flush()
                vSw.Close()
            Catch ex As Exception
            End Try
            vSw.Dispose()
            vSw = Nothing
        End If
    End Sub

End Class
End Namespace
