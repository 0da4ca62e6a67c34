' A Windows Forms updater that starts once the form is idle and waits until none of the listed
' related processes are running. It then reads backup.cfg and finds the Program Files folder that
' holds the install. It deletes old backup executables and copies every file under the startup
' folder's bin tree onto the matching path in the install tree, backing up each target first. The
' settings read from backup.cfg are kept in fields that copyFile and the registry reset read
' later, so the config must be read before any copy. Each copied file advances the progress bar,
' and the form closes at the end whatever the outcome.
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Public Class frmMain

#Region "定数定義"

    Private Const CFG_FILE_NAME As String = "backup.cfg"
    ''' <summary>
    ''' Suffix placed before ".exe" in backup names, unless a ver= line overrides it. For example,
    ''' target "X\app.exe" with ".bk" becomes "X\app.bk.exe".
    ''' </summary>
    Private Const DEFAULT_BACKUP_VERSION As String = ".bk"
    ''' <summary>
    ''' Both keys are matched anywhere in a line with IndexOf, but only the exact "ver=" and
    ''' "reset=" prefixes are stripped from the value.
    ''' </summary>
    Private Const BACK_LINE As String = "ver"
    Private Const RESET_LINE As String = "reset"
    Private Const UPDATE_INFO_FILENAME As String = "update.txt"
    Private Const COMPLETE_MSG As String = "プログラムのアップデートが完了しました。"
    ''' <summary>
    ''' This is only the initial scale. OnIdle replaces it with the number of source files before
    ''' copying.
    ''' </summary>
    Private Const pMax As Integer = 10

    Private Const APL_TITLE As String = "focus アップデーター"
    Private Const PATH_SEPARATOR As String = "\"
    Private Const USER_REGISTORY_KEY As String = "Software\focus-s\focus"
    Private Const GENERAL_REGISTORY_PATH As String = "General"
    Private Const FORM_REGISTORY_PATH As String = "Forms"
    ''' <summary>
    ''' The folder under the startup path whose relative layout is mirrored beneath the install
    ''' root.
    ''' </summary>
    Private Const SRC_ROOT_PATH As String = "bin"
    Private Const pSta_ROOT_PATH As String = "veldefen\focus-s"
    Private Const pSta_EXE_PATH As String = "focus.exe"
    Private Const E7C_EXE_PATH As String = "e7c\e7c.exe"
    Private Const E7W_EXE_PATH As String = "e7w\e7w.exe"
    Private Const E7ZR_EXE_PATH As String = "e7zr\e7zr.exe"
    Private Const E7ZS_EXE_PATH As String = "e7zs\e7zs.exe"
    Private Const E7OR_EXE_PATH As String = "e7w\e7or\e7or.exe"
    Private Const E7OS_EXE_PATH As String = "e7w\e7os\e7os.exe"
    Private Const E7VR_EXE_PATH As String = "e7w\e7vr\e7vr.exe"
    Private Const E7VS_EXE_PATH As String = "e7w\e7vs\e7vs.exe"
    Private Const UTILITIES_PATH As String = "utilities"
    Private Const LSLISTVIEW_PATH As String = "lsListView.dll"

#End Region

#Region "メンバー定義"

    Private vBackupVersion As String = DEFAULT_BACKUP_VERSION
    Private vIsRegReset As Boolean = False
    ''' <summary>
    ''' These are names without ".exe", as Process.GetProcessesByName expects. A single running
    ''' match blocks the update.
    ''' </summary>
    Private vProcessList As String() = New String() {"focus", "e7c", "e7w", "e7zr", "e7zs", "e7zf", "e7or", "e7os", "e7vr", "e7vs", "e7vf", "e7utilmenu", "focusRecovery", "e7reset", "focusDataCheck", "e7Proc", "focusMove"}

#End Region

#Region "アプリケーション開始"

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

#End Region

#Region "Load"

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The work is deferred to the first Idle event so the form and progress bar are on screen
        ' before copying starts.
        AddHandler Application.Idle, AddressOf OnIdle
        pBar.Maximum = pMax
        pBar.Value = 0
    End Sub

#End Region

#Region "Idel"

    Private Sub OnIdle(sender As Object, e As EventArgs)

        Dim dstProgramFilesFolder As String = String.Empty

        Dim progressDir As DirectoryInfo = Nothing
        Dim progressFullSrcPath As String

        Dim isStartupCheck As Boolean = False

        Dim sb As StringBuilder = Nothing

        ' The update runs once: under Mono, Idle also fires inside the message boxes below.
        RemoveHandler Application.Idle, AddressOf OnIdle

        Try

            'e7userx実行中チェック
            While isStartupCheck = False

                ' Retry and any unexpected result loop back to check the processes again. Cancel
                ' asks for confirmation, and Yes jumps to CANCEL_UPDATE, which skips all file
                ' work.
                If isExistsProcess() Then

                    sb = New StringBuilder
                    sb.Append("focusに関するプログラムが起動しています。")
                    sb.Append(ControlChars.CrLf)
                    sb.Append("終了させてから[再試行]をクリックしてください。")
                    sb.Append(ControlChars.CrLf)
                    sb.Append(ControlChars.CrLf)
                    sb.Append("[キャンセル]を選ぶとアップデートを中止します。")

                    Select Case MessageBox.Show(sb.ToString, APL_TITLE, MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                        Case DialogResult.Retry
                            Continue While

                        Case DialogResult.Cancel
                            If MessageBox.Show("アップデートを中止しますか？", APL_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Yes Then
                                GoTo CANCEL_UPDATE
                            Else
                                Continue While
                            End If

                        Case DialogResult.Abort
                            Continue While

                        Case Else
                            Continue While

                    End Select

                End If

                ' This is reached only when no listed process is running.
                Exit While

            End While

            'backup.cfgの読み込み
            getBackupConfigration()

            'コピー先フォルダの取得
            dstProgramFilesFolder = getProgramFilesFolder(getWindowsDrive() & "\")

            '前バージョンの削除（アップデートで追加を行ったものもここで削除する）
            deleteOldFile()

            '置き換え元ファイル一覧の取得
            Dim progressSrcFiles As String() = Directory.GetFiles(Application.StartupPath & "\" & SRC_ROOT_PATH, "*.*", SearchOption.AllDirectories)
            ' The maximum becomes the file count, so each copyFile call moves the bar one step.
            ' For example, 40 files give 40 steps.
            pBar.Value = 0
            pBar.Maximum = progressSrcFiles.Length

            'ファイル置き換え
            'srcRootPathをdstRootPathに置き換える
            For Each progressFullSrcPath In progressSrcFiles

                'file copy
                'ファイルコピーの最後にプログレスバーを動かすメソッドをコールしている
                copyFile(progressFullSrcPath, dstProgramFilesFolder & "\" & pSta_ROOT_PATH & progressFullSrcPath.Replace(Application.StartupPath & "\" & SRC_ROOT_PATH, String.Empty))

            Next

            'registory reset
            If vIsRegReset = True Then resetFormSetting()

            '完了メッセージ
            pBar.Value = pBar.Maximum
            ' Pumps messages so the full bar is painted before the modal message box blocks.
            Application.DoEvents()
            MessageBox.Show(COMPLETE_MSG, APL_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)

            'アップデートリストアップデータを開く
            StartProcess(Application.StartupPath & "\" & UPDATE_INFO_FILENAME, String.Empty, False)

            ' Leaves on success without reaching the cancel label. Finally still closes the form.
            Exit Sub

' The cancel path lands here and leaves the Try silently, with no error message, before Finally
' closes the form.
CANCEL_UPDATE:

        Catch ex As Exception

            ' A missing backup.cfg, an install that cannot be found, or a failed copy all end
            ' here. Files copied before the failure stay in place.
            MessageBox.Show(String.Concat("プログラムのアップデート中にエラーが発生しました。", ControlChars.CrLf, ex.Message, ControlChars.CrLf, "アップデートを中断します。"), APL_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand)

        Finally

            If progressDir IsNot Nothing Then progressDir = Nothing

            Try

                Me.Close()

            Catch ex As Exception

            End Try

        End Try

    End Sub

#End Region

#Region "deleteOldfile(旧ファイルの削除)"

    Private Sub deleteOldFile()
        Dim progressFullPath As String
        Try

            ' Searches the whole install tree for names ending in bk.exe with several dots, the
            ' shape of backups made by copyFile.
            Dim progressFiles As String() = Directory.GetFiles(String.Concat(getProgramFilesFolder(String.Concat(getWindowsDrive(), "\")), "\", pSta_ROOT_PATH), "*.*.*bk.exe", SearchOption.AllDirectories)

            For Each progressFullPath In progressFiles
                Try
                    File.Delete(progressFullPath)
                Catch ex As Exception
                    'コンソールを実施しているファイルは削除できないためmuteにしておく
                End Try
            Next

        Catch ex As Exception
            '処理は中断するがExceptionは起こさない
        End Try


    End Sub

#End Region

#Region "プロセスチェック"

    ''' <summary>
    ''' Returns True on the first match. GetProcessesByName gives an empty array when nothing
    ''' matches, so the inner loop body runs only on a hit. The result is untyped (Object), and
    ''' callers use it as a Boolean.
    ''' </summary>
    Private Function isExistsProcess()

        Dim name As String
        Dim proc As Process

        Try

            For Each name In vProcessList
                For Each proc In Process.GetProcessesByName(name)
                    Return True
                Next
            Next

            Return False

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "getBackupConfigration(バックアップ情報の取得)"

    ''' <summary>
    ''' Reading stops at end of file or at the first blank line, because VB treats Nothing as equal
    ''' to String.Empty. Lines after a blank line are never read. A missing file throws, which
    ''' aborts the update in OnIdle.
    ''' </summary>
    Private Sub getBackupConfigration()

        Dim sr As StreamReader = Nothing
        Dim cfgLine As String = String.Empty

        Try

            sr = New StreamReader(Application.StartupPath & "\" & CFG_FILE_NAME, System.Text.Encoding.GetEncoding("Shift_JIS"))

            cfgLine = sr.ReadLine
            While cfgLine <> String.Empty
                If cfgLine.IndexOf(BACK_LINE) >= 0 Then
                    ' For example, "ver=.v2" sets the suffix to ".v2". A line such as "version=x"
                    ' also matches, but keeps its text, because only "ver=" is removed.
                    vBackupVersion = cfgLine.Replace("ver=", String.Empty)
                ElseIf cfgLine.IndexOf(RESET_LINE) >= 0 Then
                    cfgLine = cfgLine.Replace("reset=", String.Empty)
                    ' The comparison is case-insensitive, so "True" and "TRUE" both enable the
                    ' reset. Any other value disables it, and a later reset line overrides an
                    ' earlier one.
                    If cfgLine.ToUpper = "TRUE" Then
                        vIsRegReset = True
                    Else
                        vIsRegReset = False
                    End If
                End If

                cfgLine = sr.ReadLine
            End While

        Catch ex As Exception
            Throw ex
        Finally
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
                sr = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "progressing(プログレス処理)"

    Private Sub progressing()

        Try

            ' The guard keeps Value within Maximum even if more calls arrive than expected.
            If pBar.Value < pBar.Maximum Then pBar.Value += 1
            ' Each file adds 50 ms, so 100 files add about 5 seconds of pause.
            System.Threading.Thread.Sleep(50)
            Application.DoEvents()

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "resetFormSetting"

    Private Sub resetFormSetting()

        Dim reg As RegistryKey = Nothing

        Try

            reg = getUserRegistory(GENERAL_REGISTORY_PATH)

            ' The Forms subtree is deleted only when General has at least one subkey. If Forms
            ' itself is absent, the ArgumentException from DeleteSubKeyTree is swallowed below.
            If reg.SubKeyCount > 0 Then reg.DeleteSubKeyTree(FORM_REGISTORY_PATH)

        Catch ex As Exception
            '何もしない・レジストリを後で消しても問題ない
        End Try

    End Sub

#End Region

#Region "copyFile(ファイルコピー処理)"

    ''' <summary>
    ''' The steps run in this order: skip a missing source, clear read-only on the target so the
    ''' backup and overwrite can proceed, back up the target, create its folder, overwrite it, then
    ''' clear read-only again. Finally advances the progress bar even when a file is skipped or
    ''' fails.
    ''' </summary>
    Private Sub copyFile(ByVal srcPath As String, ByVal dstPath As String)

        Dim parentFi As FileInfo = Nothing

        Try

            parentFi = New FileInfo(srcPath)
            If parentFi.Exists = False Then Exit Sub
            parentFi = Nothing


            'copy処理
            parentFi = New FileInfo(dstPath)
            If parentFi.Exists AndAlso (parentFi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' Xor clears the bit only because the check above confirmed it is set.
                parentFi.Attributes = parentFi.Attributes Xor FileAttributes.ReadOnly
            End If
            parentFi = Nothing

            'バックアップ作成（フォルダが存在しない場合は何もしない）
            Try
                parentFi = New FileInfo(dstPath)
                ' Every file's backup gets the suffix plus ".exe", whatever its own extension. For
                ' example, "lsListView.dll" becomes "lsListView.bk.exe". The copy fails, and is
                ' ignored, when the target does not exist yet.
                parentFi.CopyTo(String.Concat(Path.GetDirectoryName(dstPath), "\", Path.GetFileNameWithoutExtension(dstPath), vBackupVersion, ".exe"), True) '上書き
            Catch ex As Exception
            Finally
                parentFi = Nothing
            End Try

            ' A subfolder that is new in this update is made first.
            Directory.CreateDirectory(Path.GetDirectoryName(dstPath))
            parentFi = New FileInfo(srcPath)
            parentFi.CopyTo(dstPath, True) '上書き
            parentFi = Nothing

            'ReadOnly属性の削除（setupが吐き出すファイルをかぶせると通信不能に陥るため）
            parentFi = New FileInfo(dstPath)
            If parentFi.Exists AndAlso (parentFi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                parentFi.Attributes = parentFi.Attributes Xor FileAttributes.ReadOnly
            End If

        Catch ex As Exception
            ' Rethrows to OnIdle, which stops the remaining copies.
            Throw ex
        Finally
            Try
                parentFi = Nothing
            Catch ex As Exception
            End Try

            Try
                progressing()
            Catch ex As Exception
            End Try

        End Try

    End Sub

#End Region

#Region "getWindowsDrive"

    Public Function getWindowsDrive() As String
        ' Returns a drive such as "C:" with no trailing separator, so callers append "\".
        Return Environment.GetEnvironmentVariable("SystemDrive")
    End Function

#End Region

#Region "getProgramFilesFolder(フォルダ存在チェック＆取得)"

    ''' <summary>
    ''' rootDir must end with a separator. For example, "C:\" yields "C:\Program Files (x86)" when
    ''' that spelling holds the install.
    ''' </summary>
    Private Function getProgramFilesFolder(ByVal rootDir As String) As String

        Try

            ' The three spellings are tried in order, and the first that holds veldefen\focus-s
            ' wins. If none matches, the error stops the update before any copy.
            If Directory.Exists(String.Concat(rootDir, "Program Files(x86)\veldefen\focus-s")) Then
                Return String.Concat(rootDir, "Program Files(x86)")
            ElseIf Directory.Exists(String.Concat(rootDir, "Program Files (x86)\veldefen\focus-s")) Then
                Return String.Concat(rootDir, "Program Files (x86)")
            ElseIf Directory.Exists(String.Concat(rootDir, "Program Files\veldefen\focus-s")) Then
                Return String.Concat(rootDir, "Program Files")
            Else
                Throw New Exception("focusのインストール場所が見つかりませんでした。")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "getUserRegistory"

    Public Function getUserRegistory(ByVal subkey As String) As RegistryKey

        Dim reg As Microsoft.Win32.RegistryKey
        Dim regPath As String = String.Empty

        Try

            regPath = USER_REGISTORY_KEY
            If subkey IsNot Nothing Then regPath = regPath & PATH_SEPARATOR & subkey
            ' CreateSubKey opens the key under HKEY_CURRENT_USER, or creates it if absent, and
            ' returns it writable. Passing Nothing gives the base key itself.
            reg = Registry.CurrentUser.CreateSubKey(regPath)

        Catch ex As Exception
            Throw ex
        End Try

        Return reg

    End Function

#End Region

#Region "StartProcess"

    ''' <summary>
    ''' OnIdle passes update.txt here, which Process.Start opens with its associated program. With
    ''' isSingleProcess set, the launch is skipped when a process whose name equals the file name
    ''' without extension is already running. Any error is swallowed, so a failed launch never
    ''' reaches the caller.
    ''' </summary>
    Public Sub StartProcess(ByVal execPath As String, ByVal args As String, ByVal isSingleProcess As Boolean, Optional ByVal isWait As Boolean = False)

        Dim parentFi As FileInfo = Nothing
        Dim childProc As Process = Nothing

        Try

            parentFi = New FileInfo(execPath)
            If parentFi.Exists = True Then

                If isSingleProcess = True Then
                    For Each proc As Process In Process.GetProcesses()
                        If proc.ProcessName = parentFi.Name.Replace(parentFi.Extension, String.Empty) Then
                            Exit Sub
                        End If
                    Next
                End If

                childProc = Process.Start(execPath, args)
                ' With isWait, the caller blocks until the started process exits. OnIdle does not
                ' use this.
                If isWait = True Then childProc.WaitForExit()
            End If

        Catch ex As Exception
            'console起動中の場合・既に起動中の場合の起動を拒否するだけなのでthrowしない

        Finally
            If parentFi IsNot Nothing Then
                parentFi = Nothing
            End If

            If childProc IsNot Nothing Then
                childProc.Dispose()
                childProc = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
