' Provides shared helpers for a Windows Forms program: folder and file-path resolution, launching,
' waiting on and killing processes, comma splitting and text trimming, print-queue polling,
' registry access and a web reachability probe. Instance members depend on folder, file and key
' fields that callers assign first. The folder getters resolve relative values against the system
' drive, and ImageFolder, SoundFolder and TempFolder are then built on the resolved MdbFolder.
' isSystemLocked, getMdbPath, getVxdPath, deleteTemporaryFiles and getRegistoryKey read that
' state, while the shared members use none of it. Many methods rethrow whatever they catch, but
' the deletion helpers and the network probe swallow failures and carry on or return False.
Option Strict On
Option Explicit On

Imports Microsoft.Win32.Registry
Imports System.Diagnostics
Imports System.Environment
Imports System.IO
Imports System.IO.Path
Imports System.IO.DirectoryInfo
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms.Control
Imports System.Net
Imports System.Printing
Imports System.Runtime.InteropServices
Imports System.Security.Permissions


''' <summary>
''' アプリケーション共通部品定義
''' </summary>
''' <remarks></remarks>
Public Class util
    Public Const PATH_SEPARATOR As String = "\"
    Public Const WILD_CARD As String = "*"
    Public Const TEMP_FILE_EXT As String = ".tmp"
    Public Const PDF_FILE_EXT As String = ".pdf"
    Public Const PDF_A As String = "A" '格納時のファイル書き込み先
    Public Const PDF_Q As String = "Q" 'データ変換用ファイル抽出先
    Public Const BMP_FILE_EXT As String = ".bmp"
    ''' <summary>
    ''' isSystemLocked treats the mere presence of a file with this name inside SoundFolder as the
    ''' lock signal; its contents are never read.
    ''' </summary>
    Public Const LOCK_FILE_NAME As String = "beep.wav"
    Public Const IEXPLORE_PATH As String = "Internet Explorer\iexplore.exe"
    Public Const QUIT_CONFIRM_TIMES As Integer = 5
    ''' <summary>
    ''' Milliseconds slept between checks, both in QuitProcess's retry loop and in the wait that
    ''' runs before the wait window opens.
    ''' </summary>
    Public Const QUIT_CONFIRM_INTERVAL As Integer = 500

#Region "プロパティ定義"
    ''' <summary>
    ''' These backing fields hold the raw configured values; the folder getters below resolve them
    ''' on every read, so a relative setting follows the system drive of the machine it runs on.
    ''' </summary>
    Private vMdbFolder As String = String.Empty
    Private vPdfFolder As String = String.Empty
    Private vDocFolder As String = String.Empty
    Private vVxdFolder As String = String.Empty
    Private vImageFolder As String = String.Empty
    Private vSoundFolder As String = String.Empty
    Private vTmpFolder As String = String.Empty
    Private vMdbFileName As String = String.Empty
    Private vVxdFileName As String = String.Empty
    Private vMdbPassword As String = String.Empty
    Private vVxdCryptoKey As String = String.Empty
    Private vRegistoryRoot As String = String.Empty
    ''' <summary>
    ''' データベースフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MdbFolder() As String
        Get
            '相対パスの場合の処理
            Return getSuppliedPath(vMdbFolder, getWindowsDrive() & PATH_SEPARATOR)
        End Get
        Set(ByVal value As String)
            ' Only the raw value is stored; resolution happens on read, so this can be set before
            ' or after the drive is known.
            vMdbFolder = value
        End Set
    End Property
    ''' <summary>
    ''' PDFフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property PdfFolder() As String
        Get
            '相対パスの場合の処理
            Return getSuppliedPath(vPdfFolder, getWindowsDrive() & PATH_SEPARATOR)
        End Get
        Set(ByVal value As String)
            vPdfFolder = value
        End Set
    End Property
    ''' <summary>
    ''' Wordドキュメントフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property DocFolder() As String
        Get
            '相対パスの場合の処理
            Return getSuppliedPath(vDocFolder, getWindowsDrive() & PATH_SEPARATOR)
        End Get
        Set(ByVal value As String)
            vDocFolder = value
        End Set
    End Property
    ''' <summary>
    ''' ライセンスフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property VxdFolder() As String
        Get
            '相対パスの場合の処理
            Return getSuppliedPath(vVxdFolder, getWindowsDrive() & PATH_SEPARATOR)
        End Get
        Set(ByVal value As String)
            vVxdFolder = value
        End Set
    End Property
    ''' <summary>
    ''' 画像イメージ保存場所プロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ImageFolder() As String
        Get
            ' Built on the resolved MdbFolder, so this folder always sits under the database
            ' folder; if MdbFolder is empty the result starts with a bare separator.
            Return MdbFolder & PATH_SEPARATOR & vImageFolder
        End Get
        Set(ByVal value As String)
            vImageFolder = value
        End Set
    End Property
    ''' <summary>
    ''' 音源保存場所プロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SoundFolder() As String
        Get
            ' Like ImageFolder, this is built on the resolved MdbFolder.
            Return MdbFolder & PATH_SEPARATOR & vSoundFolder
        End Get
        Set(ByVal value As String)
            vSoundFolder = value
        End Set
    End Property
    ''' <summary>
    ''' 作業用フォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TempFolder() As String
        Get
            ' This is built on MdbFolder like SoundFolder. deleteTemporaryFiles deletes every file
            ' at the top of this folder.
            Return MdbFolder & PATH_SEPARATOR & vTmpFolder
        End Get
        Set(ByVal value As String)
            vTmpFolder = value
        End Set
    End Property
    ''' <summary>
    ''' データベースファイル名プロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MdbFileName() As String
        Get
            Return vMdbFileName
        End Get
        Set(ByVal value As String)
            vMdbFileName = value
        End Set
    End Property
    ''' <summary>
    ''' 認証ファイル名プロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property VxdFileName() As String
        Get
            Return vVxdFileName
        End Get
        Set(ByVal value As String)
            vVxdFileName = value
        End Set
    End Property
    ''' <summary>
    ''' データベースファイルパスワードプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MdbPassword() As String
        Get
            Return vMdbPassword
        End Get
        Set(ByVal value As String)
            vMdbPassword = value
        End Set
    End Property
    ''' <summary>
    ''' ライセンスファイルキープロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property VxdCryptoKey() As String
        Get
            Return vVxdCryptoKey
        End Get
        Set(ByVal value As String)
            vVxdCryptoKey = value
        End Set
    End Property
    ''' <summary>
    ''' レジストリルートエントリプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property RegistoryRoot() As String
        Get
            Return vRegistoryRoot
        End Get
        Set(ByVal value As String)
            vRegistoryRoot = value
        End Set
    End Property
#End Region

#Region "publicメソッド定義"
    ''' <summary>
    ''' Windowsドライブ名称取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getWindowsDrive() As String
        ' Returns the SystemDrive environment value, normally a drive letter with a colon and no
        ' trailing separator, which is why callers append PATH_SEPARATOR themselves.
        Return Environment.GetEnvironmentVariable("SystemDrive")
    End Function
    ''' <summary>
    ''' システムロックを確認する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isSystemLocked() As Boolean
        ' The path is rebuilt from SoundFolder on each call, so changing MdbFolder or SoundFolder
        ' moves where the lock file is looked for.
        Return File.Exists(SoundFolder & PATH_SEPARATOR & LOCK_FILE_NAME)
    End Function

    ''' <summary>
    ''' NULLレコードの入力を確認する
    ''' </summary>
    ''' <param name="t"></param>
    ''' <param name="pName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function isNullEntry(ByVal t As System.Windows.Forms.Control, ByVal pName As String) As Boolean
        Try
            ' Trim makes a whitespace-only entry count as empty; the return value means valid
            ' input, so False is returned for an empty field after it gets focus and the warning
            ' names it with pName.
            If t.Text.Trim.Length <= 0 Then
                t.Focus()
                MessageBox.Show(pName & "が未入力です。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    ''' <summary>
    ''' IE実行パスを設定する
    ''' </summary>
    ''' <returns>IE実行パス</returns>
    ''' <remarks></remarks>
    Public Shared Function getIEpath() As String
        Try
            ' Only joins strings; whether the executable actually exists is not checked here.
            Return getProgramFilesPath() & "\" & IEXPLORE_PATH
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    Public Shared Function getProgramFilesPath() As String
        Try
            'Windows7で64bit対応の際は、Program Files (x86)を返す
            If Directory.Exists(getWindowsDrive() & "\" & "\Program Files (x86)") Then
                Return getWindowsDrive() & "\" & "\Program Files (x86)"
            ElseIf Directory.Exists(getWindowsDrive() & "\" & "Program Files(x86)") Then
                Return getWindowsDrive() & "\" & "\Program Files(x86)"
            Else
                Return getWindowsDrive() & "\" & "\Program Files"
            End If

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' プロセスを実行する
    ''' </summary>
    ''' <param name="execPath">実行ファイルスパス</param>
    ''' <param name="args">実行コマンド引数</param>
    ''' <param name="isSingleProcess">複数起動の可否</param>
    ''' <remarks></remarks>
    Public Sub StartProcess(ByVal execPath As String,
                            ByVal args As String,
                            ByVal isSingleProcess As Boolean,
                            Optional ByVal isWait As Boolean = False)
        Dim p As Process = Nothing
        Try
            ' A missing executable is silently ignored, so callers get no error and no process.
            If File.Exists(execPath) Then
                If isSingleProcess Then
                    For Each _p As Process In Process.GetProcesses
                        ' The start is skipped when any running process has the name of
                        ' execPath's file without its extension.
                        If _p.ProcessName = System.IO.Path.GetFileNameWithoutExtension(execPath) Then
                            Exit Sub
                        End If
                    Next
                End If
                ' With isWait False the call returns right after launch; the Finally block only
                ' releases the Process handle and does not stop the started program.
                p = Process.Start(execPath, args)
                If isWait Then
                    p.WaitForExit()
                End If
            End If
        Catch ex As Exception
            Throw (ex)
        Finally
            ' DestroyObject always returns Nothing, so this assignment also clears the local
            ' reference after disposal.
            p = CType(DestroyObject(p), Process)
        End Try

    End Sub

    ''' <summary>
    ''' プロセスを実行し、終了コードを返す
    ''' </summary>
    ''' <param name="execPath">実行ファイルスパス</param>
    ''' <param name="args">実行コマンド引数</param>
    ''' <remarks></remarks>
    Public Shared Function getProcessExitCode(ByVal execPath As String, ByVal args As String) As Integer
        ' -2 marks a missing executable, but a program that itself exits with -2 gives the same
        ' value, so callers cannot tell the two apart from the code alone.
        Const ERR_NO_FILE As Integer = -2
        Dim retCode As Integer
        Dim p As Process = Nothing

        Try
            If File.Exists(execPath) Then
                p = Process.Start(execPath, args)
                ' Blocks the calling thread, including a UI thread, until the started program
                ' ends; only then is ExitCode readable.
                p.WaitForExit()
                retCode = p.ExitCode
            Else
                retCode = ERR_NO_FILE
            End If
            Return retCode
        Catch ex As Exception
            Throw (ex)
        Finally
            DestroyObject(p)
        End Try
    End Function

    ''' <summary>
    ''' プロセス実行処理中にWaitウィンドウを表示する
    ''' </summary>
    ''' <param name="execPath">実行ファイルパス</param>
    ''' <param name="args">実行ファイルコマンド引数</param>
    ''' <param name="pTriggerForm">起動元フォーム</param>
    ''' <param name="pIcon">アイコン</param>
    ''' <param name="waitForExec">終了を待つプロセス名</param>
    ''' <param name="IsContinualHide">起動元フォームを常に非表示にする場合、Trueを指定する</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getProcessExitCodeWithWaitWindow(ByVal execPath As String,
                                                     ByVal args As String,
                                                     ByVal pTriggerForm As Form,
                                                     ByVal pIcon As Drawing.Icon,
                                                     Optional ByVal waitForExec As String = "",
                                                     Optional ByVal IsContinualHide As Boolean = False) As Integer

        Dim retCode As Integer
        Dim pLock As Boolean = False
        Try
            ' When a process name is given, each pass sleeps once per matching process, so two
            ' instances cost one second per pass, and the loop has no upper bound: it ends only
            ' when no process with that name remains.
            If waitForExec <> String.Empty Then
                pLock = True
                While pLock
                    pLock = False
                    For Each p As Process In Process.GetProcesses
                        If p.ProcessName = waitForExec Then
                            pLock = True
                            Thread.Sleep(QUIT_CONFIRM_INTERVAL)
                        End If
                    Next
                End While
            End If

            ' The executable, arguments and caller form are handed to the modal wait form before
            ' ShowDialog; ReturnCode is read only after the dialog closes, and Using disposes the
            ' form afterwards.
            Using f As New frmWait
                f.Icon = pIcon
                f.ExecPath = execPath
                f.Args = args
                f.TriggerForm = pTriggerForm
                f.IsContinualHide = IsContinualHide
                f.ShowDialog()
                retCode = f.ReturnCode
            End Using
        Catch ex As appException
            Throw (ex)
        Catch ex As Exception
            Throw (ex)
        End Try

        Return retCode

    End Function

    ''' <summary>
    ''' 実行中のプロセスを停止する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub QuitProcess(execName As String,
                           isConfirm As Boolean)
        Dim i As Integer = 0
        Try
            '	最大2.5秒間（500ms*5）、プロセスが稼動している場合、停止を待機する
            i = 0
            ' Each pass kills every process with the name, then rechecks. With isConfirm False the
            ' loop ends after one pass; otherwise it runs at most five passes, since i reaches 5
            ' on the fifth sleep and the i > 4 test exits.
            Do
                'プロセス終了
                For Each p As Process In Process.GetProcessesByName(execName)
                    p.Kill()
                Next

                '	指定したプロセスが存在しない場合、ループを抜ける
                If Not isConfirm OrElse Process.GetProcessesByName(execName).Length <= 0 Then
                    Exit Do
                End If
                Thread.Sleep(QUIT_CONFIRM_INTERVAL)
                i += 1
                If i > 4 Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' プロセス終了後、停止確認できる場合、Trueを返す
    ''' msgが空の場合、終了メッセージは出力しない
    ''' </summary>
    ''' <param name="execName">プロセス名称</param>
    ''' <param name="msg"></param>
    ''' <param name="linkExecName">関連するプロセス名称</param>
    ''' <remarks></remarks>
    Public Function isQuiteProcess(execName As String,
                                   msg As String,
                                   Optional ByVal linkExecName As String = "") As Boolean
        Dim pRet As Boolean = True
        Try
            ' A name with no running process returns True at once, so True means nothing of that
            ' name remains or it was just killed.
            If Process.GetProcessesByName(execName).Count > 0 Then
                ' An empty msg skips the Yes/No question and goes straight to killing; False is
                ' returned only when the user answers No.
                pRet = (msg = String.Empty)
                If Not pRet Then
                    pRet = MessageBox.Show(msg, "プログラム終了確認",
                                       MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                End If

                If pRet Then
                    'プロセス終了
                    For Each p As Process In Process.GetProcessesByName(execName)
                        p.Kill()
                    Next

                    ' The linked processes are killed only when the main process was found and the
                    ' kill went ahead; they are left alone when the main one is not running.
                    If linkExecName <> String.Empty Then
                        For Each p As Process In Process.GetProcessesByName(linkExecName)
                            p.Kill()
                        Next
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' 曜日の取得
    ''' </summary>
    ''' <param name="pDow">int:曜日番号</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 曜日番号：
    ''' 　日曜=1～土曜=7
    ''' </remarks>
    Public Shared Function getDayOfWeek(pDow As Integer) As String
        ' The cases compare against the FirstDayOfWeek values Sunday=1 through Friday=6; any other
        ' number, including 0 or 8, falls to Case Else and yields Saturday.
        Select Case pDow
            Case FirstDayOfWeek.Sunday
                Return "日曜"
            Case FirstDayOfWeek.Monday
                Return "月曜"
            Case FirstDayOfWeek.Tuesday
                Return "火曜"
            Case FirstDayOfWeek.Wednesday
                Return "水曜"
            Case FirstDayOfWeek.Thursday
                Return "木曜"
            Case FirstDayOfWeek.Friday
                Return "金曜"
            Case Else
                Return "土曜"
        End Select
    End Function
    ''' <summary>
    ''' LinkLabelオブジェクトのホームページを開く
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <param name="pStartString"></param>
    ''' <remarks></remarks>
    Public Shared Sub StartByLinkLabel(lbl As LinkLabel, Optional ByVal pStartString As String = Nothing)
        Try
            ' The link is marked visited before the launch, so it stays marked even if
            ' Process.Start throws.
            lbl.LinkVisited = True
            If Not pStartString Is Nothing Then
                ' An explicit pStartString takes precedence over the label text; either string
                ' goes to the shell, which opens it with its associated program.
                System.Diagnostics.Process.Start(pStartString)
            Else
                System.Diagnostics.Process.Start(lbl.Text)
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
    ''' <summary>
    ''' 文字列をダブルクォーテーションでくくる
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getAppendedDoubleQuote(ByVal s As String) As String
        Return """" & s & """"
    End Function
    ''' <summary>
    ''' カンマで区切られた文字列を一次元配列に格納する
    ''' </summary>
    ''' <param name="s">入力文字列</param>
    ''' <param name="usingDoubleQuote">ダブルクォーテーション有無。ダブルクォーテーションを含む場合は、Trueとする。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SplitByComma(ByVal s As String,
                                        ByVal usingDoubleQuote As Boolean) As String()

        Dim v() As String
        Dim retStr() As String
        Try
            If usingDoubleQuote Then
                ' Worked example: "a","b" loses its outer quotes to become a","b, and splitting on
                ' the three-character separator "," gives {a, b}. Commas inside quoted fields
                ' survive, but spaces around separators would stop the split.
                If s.StartsWith("""") Then
                    s = s.Substring(1, s.Length - 1)
                End If
                ' Handles input that begins with a comma and quote, such as a line that started
                ' with an empty unquoted field; the leading ," pair is dropped before splitting.
                If s.StartsWith(",""") Then
                    s = s.Substring(2, s.Length - 2)
                End If
                If s.EndsWith("""") Then
                    s = s.Substring(0, s.Length - 1)
                End If
                v = New String() {""","""}
                retStr = s.Split(v, StringSplitOptions.None)
            Else
                ' Without quotes every comma splits, so an empty input gives a one-element array
                ' holding an empty string.
                retStr = s.Split(","c)
            End If
            Return retStr

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' 指定されたオブジェクトを破棄し、空(nothing)を返す
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DestroyObject(ByVal p As Object) As Object
        Dim pt As Type = Nothing
        Dim mfo() As MemberInfo

        Try
            If p Is Nothing Then
                Return Nothing
            Else
                ' A Nothing argument returns before any reflection, so it is safe to pass a
                ' variable that was never assigned.
                pt = p.GetType()
            End If

            'Disposeメソッドが継承している場合、破棄処理を実行
            mfo = pt.GetMember("Dispose",
                                       MemberTypes.Method,
                                       BindingFlags.IgnoreCase Or
                                        BindingFlags.Instance Or
                                        BindingFlags.Public)
            ' A public Dispose on the runtime type or a base class counts. IgnoreCase also
            ' lets a method named "dispose" match. A match on a type that does not implement
            ' IDisposable makes the cast below throw.
            If mfo.Length > 0 Then
                CType(p, IDisposable).Dispose()
            End If

            ' This clears only the parameter copy; callers must assign the returned Nothing to
            ' their own variable to drop their reference.
            p = Nothing
            '終了
            Return Nothing

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' 指定されたディレクトリ内のすべてのファイルを削除する
    ''' </summary>
    ''' <param name="pDirectory">対象ディレクトリ</param>
    ''' <param name="pFilter">削除対象ファイル</param>
    ''' <remarks></remarks>
    Public Shared Sub deleteAllFiles(ByVal pDirectory As String, Optional ByVal pFilter As String = WILD_CARD & "." & WILD_CARD)
        Dim di As DirectoryInfo = Nothing
        Try
            ' An empty path or a missing folder ends the call quietly rather than throwing.
            If pDirectory = String.Empty Then
                Exit Sub
            End If

            di = New DirectoryInfo(pDirectory)
            If Not di.Exists Then
                Exit Sub
            End If

            ' Only files at the top of the folder that match pFilter are deleted; subfolders are
            ' untouched, and a file that cannot be deleted is skipped without stopping the rest.
            For Each f As FileInfo In di.GetFiles(pFilter)
                Try
                    f.Delete()
                Catch ex As Exception
                Finally
                    DestroyObject(f)
                End Try
            Next
        Catch ex As Exception

        Finally
            DestroyObject(di)
        End Try
    End Sub
    ''' <summary>
    ''' 指定された文字列に日本語が含まれていない場合、Trueを返す
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isSingleByteCharacters(ByVal s As String) As Boolean
        Dim enc As Encoding = Nothing

        Try
            ' In Shift_JIS, ASCII and half-width katakana take one byte per character and
            ' full-width characters take two. So "abc" gives 3 = 3 and True, while "あa" gives 2
            ' characters against 3 bytes and False.
            enc = Encoding.GetEncoding("Shift_JIS")

            Return (s.Length = enc.GetByteCount(s))

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' プリンタージョブ終了まで待機する
    ''' </summary>
    ''' <param name="pFileName">ドキュメント名称</param>
    ''' <param name="pIntervalTime">タイムアウト秒数</param>
    ''' <remarks></remarks>
    Public Sub watchPrintJob(ByVal pFileName As String, ByVal pIntervalTime As Integer)
        Dim pCount As Integer = 0
        Dim pPrintingStatus As PRINTING_STATUS
        Dim pServer As LocalPrintServer = Nothing
        Dim pQueue As PrintQueue = Nothing
        Dim j As Integer = 0

        pPrintingStatus = PRINTING_STATUS.Running

        Try
            ' Each running pass sleeps about 10 ms, so pIntervalTime * 100 passes approximates
            ' pIntervalTime seconds; for example 3 gives j = 300, and the timeout is set on pass
            ' 301 because the test is pCount > j.
            j = pIntervalTime * 100

            pServer = New LocalPrintServer()
            pQueue = pServer.DefaultPrintQueue

            pPrintingStatus = PRINTING_STATUS.Running
            While pPrintingStatus = PRINTING_STATUS.Running
                If pCount > j Then
                    pPrintingStatus = PRINTING_STATUS.TimeOut
                End If

                If pPrintingStatus = PRINTING_STATUS.Running Then
                    pQueue.Refresh()

                    If pQueue.NumberOfJobs > 0 Then
                        For Each pJob As PrintSystemJobInfo In pQueue.GetPrintJobInfoCollection()
                            ' The match is a substring test on the job name, so the wait ends as
                            ' soon as any job whose name contains pFileName is in the default
                            ' queue; completion of that job is not awaited.
                            If pJob.Name.IndexOf(pFileName) >= 0 Then
                                pPrintingStatus = PRINTING_STATUS.Queued
                                Exit For
                            End If
                        Next
                    End If
                End If

                If pPrintingStatus = PRINTING_STATUS.Running Then
                    Thread.Sleep(10)
                    ' DoEvents keeps the calling form responsive while this loop polls on the UI
                    ' thread.
                    Application.DoEvents()
                End If
                pCount = pCount + 1
            End While

        Catch ex As Exception
            Throw (ex)
        Finally
            If pQueue IsNot Nothing Then
                ' Both print objects are disposed in Finally, so they are released on timeout, on
                ' a match and when an exception is rethrown.
                pQueue.Dispose()
            End If
            If pServer IsNot Nothing Then
                pServer.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' システム起動時間を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getTickCount() As TimeSpan
        Dim pTickCount As Integer

        ' TickCount is a signed 32-bit millisecond count, so after about 24.9 days of uptime it
        ' wraps and the returned TimeSpan becomes negative.
        pTickCount = System.Environment.TickCount
        Dim ts As New TimeSpan(0, 0, 0, 0, pTickCount)

        Return ts
    End Function

    ''' <summary>
    ''' 指定されたディレクトリにファイルのいずれかが存在する場合、Trueを返す
    ''' </summary>
    ''' <param name="pPath">対象パス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isExistsAnyFile(pPath As String, pDataName As String) As Boolean
        Dim pRet As Boolean = False
        Try
            If Not Directory.Exists(pPath) Then
                Return False
            End If

            ' A folder holding only subdirectories also counts as non-empty, so True means at
            ' least one file or folder at the top level.
            pRet = Directory.GetFiles(pPath, WILD_CARD & "." & WILD_CARD, SearchOption.TopDirectoryOnly).Count > 0
            If Not pRet Then
                pRet = Directory.GetDirectories(pPath).Count > 0
            End If

            Return pRet

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' テンポラリーファイルを削除する
    ''' </summary>
    ''' <param name="tmpFiles">コレクション</param>
    ''' <param name="pIsDeleteWorkingFile">tmpフォルダ内削除の場合、Trueを指定する（デフォルトTrue）</param>
    ''' <remarks></remarks>
    Public Sub deleteTemporaryFiles(ByVal tmpFiles As System.Collections.ArrayList, Optional ByVal pIsDeleteWorkingFile As Boolean = True)
        Const pWild As String = WILD_CARD & "." & WILD_CARD
        Try
            ' Deletion happens in three stages: the working folder when requested, then each
            ' listed path, then every .pdf at the top of the user temp folder. Each failed file is
            ' skipped, and any other error ends the call silently.
            If pIsDeleteWorkingFile Then
                deleteAllFiles(TempFolder, pWild)
            End If

            If Not tmpFiles Is Nothing Then
                For Each v As String In tmpFiles
                    Try
                        If File.Exists(v) Then
                            File.Delete(v)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

            ' This sweeps all .pdf files in the system temp path, not only ones this program
            ' wrote.
            For Each s As String In Directory.GetFiles(Path.GetTempPath, WILD_CARD & PDF_FILE_EXT, SearchOption.TopDirectoryOnly)
                Try
                    File.Delete(s)
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 指定した数値の小数点以下を切り捨てる
    ''' </summary>
    ''' <param name="dValue"></param>
    ''' <param name="iDigits"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToRoundDown(ByVal dValue As Double,
                                       ByVal iDigits As Integer) As Double
        ' coef is 10 to the power iDigits, so 2 gives 100 and -1 gives 0.1, which truncates to
        ' tens.
        Dim coef As Double = System.Math.Pow(10, iDigits)

        ' Floor for positive and Ceiling for non-positive values both cut toward zero: 1.239 with
        ' 2 digits gives 123.9, then 123, then 1.23, and -1.239 gives -123.9, then -123, then
        ' -1.23. The Decimal conversion keeps binary fractions like 1.15 * 100 from landing just
        ' below the integer.
        If dValue > 0 Then
            Return System.Math.Floor(CDec(dValue) * CDec(coef)) / coef
        Else
            Return System.Math.Ceiling(CDec(dValue) * CDec(coef)) / coef
        End If
    End Function

    ''' <summary>
    ''' パス区切り記号が文字列に含まれていない場合、補完文字を付加する
    ''' </summary>
    ''' <param name="pPath">対象パス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getSuppliedPath(pPath As String,
                                            pSupplyPath As String) As String

        If pPath = String.Empty Then
            Return pPath
        End If

        ' A colon after the first character marks a drive path and a leading double backslash
        ' marks a UNC path; both are returned unchanged, while anything else, including a single
        ' leading backslash, is prefixed.
        If pPath.IndexOf(":") > 0 OrElse pPath.IndexOf("\\") = 0 Then
            Return pPath
        Else
            Return pSupplyPath & pPath
        End If

    End Function
    ''' <summary>
    ''' 指定文字列を立見し、溢れた場合、置換文字を末尾に追加する
    ''' </summary>
    ''' <param name="pStr">原文</param>
    ''' <param name="pLength">字数</param>
    ''' <param name="pExtensionMark">追加文字()</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getSubStringText(pStr As String,
                                            pLength As Integer,
                                            pExtensionMark As String) As String
        ' Example: "abcdef" with length 4 and mark "..." returns "abcd...", so the result can be
        ' longer than pLength by the mark's length; text that fits is returned unchanged without
        ' the mark.
        If pStr.Length <= pLength Then
            Return pStr
        End If

        Return pStr.Substring(0, pLength) & pExtensionMark
    End Function
    ''' <summary>
    ''' レジストリルートキーに追加し、サブキーを返す
    ''' </summary>
    ''' <param name="pSubkey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getRegistoryKey(pSubkey As String) As Microsoft.Win32.RegistryKey

        Dim pStr As String = String.Empty
        Try
            ' When pSubkey is Nothing the root is not used either, and an empty path is passed on.
            If Not pSubkey Is Nothing Then
                pStr = vRegistoryRoot & PATH_SEPARATOR & pSubkey
            End If
            ' CreateSubKey opens the key under HKEY_CURRENT_USER, creating it when missing, and
            ' returns it writable; the caller holds the returned RegistryKey and should dispose
            ' it.
            Return CurrentUser.CreateSubKey(pStr)
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' VXDパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getVxdPath() As String
        ' The path is built from the raw vVxdFolder field rather than the VxdFolder property, so
        ' the folder is always placed directly under the system drive.
        If File.Exists(getWindowsDrive() & System.IO.Path.DirectorySeparatorChar & vVxdFolder & System.IO.Path.DirectorySeparatorChar & vVxdFileName) Then
            Return getWindowsDrive() & System.IO.Path.DirectorySeparatorChar & vVxdFolder & System.IO.Path.DirectorySeparatorChar & vVxdFileName
        Else
            Throw New Exception("システムファイル[" & getWindowsDrive() & System.IO.Path.DirectorySeparatorChar & vVxdFolder & System.IO.Path.DirectorySeparatorChar & vVxdFileName & "]がありません。")
        End If

    End Function
    ''' <summary>
    ''' データベースファイルのパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMdbPath() As String
        ' MdbFolder places a relative folder under the system drive and keeps an absolute one.
        If File.Exists(MdbFolder & System.IO.Path.DirectorySeparatorChar & vMdbFileName) Then
            ' A missing file raises an Exception whose message holds the full path that was tried,
            ' rather than returning an empty string.
            Return MdbFolder & System.IO.Path.DirectorySeparatorChar & vMdbFileName
        Else
            Throw New Exception("データベースファイル[" & MdbFolder & System.IO.Path.DirectorySeparatorChar & vMdbFileName & "]がありません。")
        End If

    End Function

    ''' <summary>
    ''' インターネットへの接続可否を確認する
    ''' </summary>
    ''' <param name="pTargetURI">接続先URL</param>
    ''' <param name="pIsConfiguredUseNetwork">コンフィグファイル設定値からのネットワーク到達点フラグ</param>
    ''' <returns>利用可能である場合、True</returns>
    ''' <remarks></remarks>
    Public Shared Function IsInternetConnected(ByVal pTargetURI As String,
                                        Optional ByVal pIsConfiguredUseNetwork As Boolean = True) As Boolean
        Dim pWebRequest As System.Net.HttpWebRequest = Nothing
        Dim pResponse As System.Net.HttpWebResponse = Nothing
        Try
            ' The configuration flag and the local network check both return False before any
            ' request is sent.
            If Not pIsConfiguredUseNetwork Then
                Return False
            End If
            If Not My.Computer.Network.IsAvailable Then
                Return False
            End If

            pWebRequest = CType(System.Net.WebRequest.Create(pTargetURI), HttpWebRequest)
            ' A HEAD request asks only for headers, keeping the probe small; the 5000 ms timeout
            ' caps how long the caller waits.
            pWebRequest.Method = "HEAD" 'HTTPメソッドにHEADを指定する
            pWebRequest.Timeout = 5000

            ' GetResponse throws for error status codes and timeouts, and the cast fails for
            ' non-HTTP addresses; every such failure lands in the Catch and becomes False.
            pResponse = CType(pWebRequest.GetResponse(), HttpWebResponse)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not pResponse Is Nothing Then
                pResponse.Close()
            End If
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Running is -1, and the members after it number upward implicitly as 0, 1 and 2;
    ''' watchPrintJob loops while the status stays Running.
    ''' </summary>
    Enum PRINTING_STATUS
        Running = -1
        Queued 'queue
        TimeOut 'timeout
        OtherException 'exception
    End Enum

End Class
