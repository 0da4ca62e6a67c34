' Polls with a Windows Forms timer for a top-level window titled Adobe Reader. Once it finds one
' that is not minimized, it minimizes it through CloseWindow and stops polling. getReaderWatcher
' reuses the given instance or creates one, and starts it when it is idle, so callers keep the
' returned object. Ticks run on the UI thread, and failures inside a tick go to the log oLog
' instead of being raised.
Namespace utils
''' <summary>
''' Acrobat Readerを閉じるオプションを有効にするために
''' ユーザに対して自動で閉じるのではなく
''' 常に開いている状態を監視するクラス
''' </summary>
''' <remarks></remarks>
Public Class readerWatcher
    Private Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Auto Function CloseWindow Lib "user32.dll" (ByVal HWND As Integer) As Boolean
    Private Declare Auto Function IsIconic Lib "user32.dll" (ByVal HWND As Integer) As Boolean

    ''' <summary>
    ''' 監視間隔
    ''' </summary>
    ''' <remarks></remarks>
    Public Const INTERVAL As Integer = 100

    Private vTimWatch As System.Windows.Forms.Timer = Nothing
    Private vIsWatching As Boolean = False

    ''' <summary>
    ''' 起動中であるかどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property IsWatching() As Boolean
        Get
            Return vIsWatching
        End Get
    End Property

    ''' <summary>
    ''' readerWatcherオブジェクトを返す
    ''' </summary>
    ''' <param name="pReaderWatcher"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getReaderWatcher(ByVal pReaderWatcher As readerWatcher) As readerWatcher
        Dim oWatcher As readerWatcher = Nothing
        Try
            oWatcher = pReaderWatcher

            If oWatcher Is Nothing Then
                oWatcher = New readerWatcher()
            End If

            If Not oWatcher.IsWatching Then
                oWatcher.StartWatching()
            End If

            getReaderWatcher = oWatcher
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        vTimWatch = New Timer()
    End Sub

    ''' <summary>
    ''' 監視を開始する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartWatching()
        ' INTERVAL is in milliseconds, so the window is looked for ten times a second.
        vTimWatch.Interval = INTERVAL
        ' Removing first keeps a single Tick handler when StartWatching runs again on the same
        ' instance.
        RemoveHandler vTimWatch.Tick, AddressOf timerTick
        AddHandler vTimWatch.Tick, AddressOf timerTick
        vTimWatch.Start()

        vIsWatching = True
    End Sub

    ''' <summary>
    ''' タイマーTick時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timerTick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oHWND As Integer = 0

        Try
            ' FindWindow matches the whole window title, so a window whose title adds anything to
            ' this text is not found.
            oHWND = FindWindow(Nothing, "Adobe Reader")

            ' A Reader window that is already minimized is left alone, and polling continues.
            If oHWND <> 0 AndAlso Not IsIconic(oHWND) Then
                If CloseWindow(oHWND) Then
                    ' Polling ends after the first successful minimize; a new Reader window is
                    ' handled only after watching is started again.
                    Call StopWatching()
                Else
                    oLog.Write(logCtrl.LOG_ALIGN.laWarning, "ウィンドウ最小化に失敗しました。")
                End If
            End If
        Catch ex As Exception
            oLog.Write(logCtrl.LOG_ALIGN.laWarning, "エラー：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 監視が停止する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopWatching()
        vTimWatch.Stop()
        vIsWatching = False
    End Sub

End Class
End Namespace
