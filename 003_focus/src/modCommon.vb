' Shared helpers for the application. They build fixed paths under the system drive's focus
' folder, read and write per-user registry values, and find the program that opens PDF files. They
' also start, wait on and kill external processes, and provide small string, null and disposal
' utilities. Path helpers build on getWindowsDrive, and getUsingProgram chains to
' FindAssociatedExecutableFile or getFoxItPath, storing found viewer paths in shared fields. Many
' failures are wrapped in et7Exception with a category and numeric code, while an existing
' et7Exception is rethrown unchanged so its first code is kept; the cleanup routines instead
' swallow errors so one locked file does not stop the rest.
Option Explicit On
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports System.Linq
Imports System.Printing
Module modCommon
	''' <summary>
	''' The leading backslash lets these names be appended directly to a folder path that has no
	''' trailing separator, such as the one getfocusPath returns.
	''' </summary>
	Friend Const FILE_PASS_SYSTEM_XML As String = "\focus.xml"
	Friend Const FILE_PASS_DB As String = "\focus.dat"

    ''' <summary>
    ''' アプリケーションタイトルを取得する関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getAplTitle() As String
        Dim st As StringBuilder = Nothing
        Try
            st = New StringBuilder
            st.Append("フォーカス")
            st.Append(" ")
            st.Append(Application.ProductVersion.ToString)
            Return st.ToString
        Catch ex As et7Exception
            ' An et7Exception passes through unchanged so its original code survives; any other
            ' exception becomes a Critical error with code 21.
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 21, False, "アプリケーションタイトル設定時にエラーが発生しました。" + ControlChars.CrLf + ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' WindowsOSがインストールされているドライブを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getWindowsDrive() As String
        ' SystemDrive holds the drive letter with a colon and no trailing backslash, such as C:,
        ' so every path built from it appends a segment that starts with a backslash.
        Return Environment.GetEnvironmentVariable("SystemDrive")
    End Function

    ''' <summary>
    ''' デフォルトのMDBファイルパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDefaultMdbPath() As String
        ' With SystemDrive C: this gives C:\focus\focus-s.mdb; getfocusPath, getLockFilePath and
        ' getSystemFilePath follow the same pattern under the same folder.
        Return getWindowsDrive() + "\focus\focus-s.mdb"
    End Function

    ''' <summary>
    ''' テンプレートPDFのパスを取得する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBasePdfPath(ByVal pConn As OleDbConnection) As String
        ' The result is the shared LsdtPath field as it stands at call time.
        Return LsdtPath
    End Function

    ''' <summary>
    ''' 素材PDFのパスを取得する
    ''' </summary>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMaterialPath(ByVal pConn As OleDbConnection) As String
        ' The result is the shared modPublic.MaterialPath as it stands at call time.
        Return modPublic.MaterialPath
    End Function

    ''' <summary>
    ''' focusのパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getfocusPath() As String
        Return getWindowsDrive() + "\focus"
    End Function

    ''' <summary>
    ''' ロック画面用ファイルのパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getLockFilePath() As String
        Return getWindowsDrive() + "\focus\sounds\beeps.wav"
    End Function

    ''' <summary>
    ''' mdbを開く際のコネクション接続文字列を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMDBconnectionPhrase() As String
        ' Only the password token is filled in here. The ***MDB_PATH*** token in Data Source stays
        ' in the returned string, so a caller must replace it with the database path, for example
        ' from getDefaultMdbPath, before opening a connection.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=***MDB_PATH***;Jet OLEDB:Database Password=***MDB_PASS***".Replace("***MDB_PASS***", "<DB_PASSWORD>")
    End Function

    ''' <summary>
    ''' focus-s.vxdのパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSystemFilePath() As String
        Return getWindowsDrive() + "\focus\focus-s.vxd"
    End Function

    ''' <summary>
    ''' レジストリキーを取得する(HKEY_CURRENT_USER)
    ''' </summary>
    ''' <param name="subkey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getUserRegistory(ByVal subkey As String) As RegistryKey
        Dim rkPath As String = String.Empty
        Try
            'レジストリパス取得
            rkPath = "Software\focus-s\focus"

            'サブキーあり
            If Not subkey Is Nothing Then
                rkPath = rkPath + "\" + subkey
            End If
            ' CreateSubKey opens the key writable and creates it, with any missing parents, when
            ' it is absent, so a missing path never yields Nothing. With subkey Nothing the base
            ' key is returned. The caller owns the returned key and must close it, as
            ' getRegistryData and setRegistryData do with Using.
            Return Registry.CurrentUser.CreateSubKey(rkPath)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' eサポートのTELを取得する
    ''' </summary>
    ''' <param name="isShowTitle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getEsupportTel(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "TEL : "
        End If
        ' The label prefix is added only when requested, so callers can show the bare value or a
        ' labeled line; the FAX, hours and contact-name helpers below follow the same pattern.
        Return title + "00-0000-0000"
    End Function

    ''' <summary>
    ''' eサポートのFAXを取得する
    ''' </summary>
    ''' <param name="isshowTitle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getEsupportFax(ByVal isshowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isshowTitle = True Then
            title = "FAX : "
        End If
        Return title + "00-0000-0001"
    End Function

    ''' <summary>
    ''' eサポート営業時間を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getEsupportOpen(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle Then
            title = "営業時間："
        End If
        Return title + "平日10:00～18:00（土・日祝祭日除く）"
    End Function

    Public Function getSupportName(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle Then
            title = "お問い合わせ : "
        End If
        Return title + "サンプルサポートセンター"
    End Function


    ''' <summary>
    ''' 文字列が未入力で無いか？
    ''' メッセージも表示するよ
    ''' </summary>
    ''' <param name="t">チェックするコントロール</param>
    ''' <param name="pName">チェックするコントロールのname</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isNullEntry(ByVal t As Control, _
                                ByVal pName As String) As Boolean
        Try
            ' Text is trimmed first, so whitespace-only input counts as empty. Returns True when
            ' text is present and False when empty; on False, focus moves to the control before
            ' the warning appears, so the user lands on the field to fix.
            If t.Text.Trim.Length <= 0 Then
                t.Focus()
                oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 5, False, pName + "が未入力です。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 24, False, "入力チェック時にエラーが発生しました。" + ControlChars.CrLf + ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 例外メッセージを取得する
    ''' </summary>
    ''' <param name="ex">例外</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getExMessage(ByVal ex As Exception) As String
        ' The leading line break lets the result be appended straight after another message; an
        ' et7Exception supplies its text through getMessage instead of Message.
        If TypeOf ex Is et7Exception Then
            Return ControlChars.CrLf + CType(ex, et7Exception).getMessage
        End If
        Return ControlChars.CrLf + ex.Message
    End Function

    ''' <summary>
    ''' IEのパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getIEpath() As String
        Try
            ' Built on getProgramFilesPath, so on a 64-bit system this points inside the 32-bit
            ' program folder.
            Return getProgramFilesPath() + "\Internet Explorer\iexplore.exe"
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Programfilesパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getProgramFilesPath() As String
        Try
            Dim x64path As String = getWindowsDrive() + "\Program Files (x86)"
            Dim x64path2 As String = getWindowsDrive() + "\Program Files(x86)"
            Dim x86path As String = getWindowsDrive() + "\Program Files"

            ' The 32-bit program folder of 64-bit Windows is checked first, in both spellings
            ' (with and without a space before "(x86)"). Plain Program Files is used only when
            ' neither exists. With C:\Program Files (x86) present, that folder is the result.
            If Directory.Exists(x64path) = True Then
                Return x64path
            ElseIf Directory.Exists(x64path2) = True Then
                Return x64path2
            End If
            Return x86path
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' プロセスを起動する
    ''' </summary>
    ''' <param name="execPath"></param>
    ''' <param name="args"></param>
    ''' <param name="isSingleProcess"></param>
    ''' <param name="isWait"></param>
    ''' <remarks></remarks>
    Public Sub StartProcess(execPath As String, args As String, isSingleProcess As Boolean, Optional isWait As Boolean = False)
        Dim fi As FileInfo = Nothing
        Dim p As Process = Nothing
        Try
            fi = New FileInfo(execPath)
            ' A missing executable ends the call silently, with no process started and no error.
            If fi.Exists = True Then
                '同じプロセスがないかチェックする
                If isSingleProcess = True Then
                    For Each proc As Process In Process.GetProcesses()
                        ' The match is on process name, which is the file name without its
                        ' extension, so viewer.exe is compared as viewer. Any running instance of
                        ' that name, from any folder, makes the call return without starting
                        ' another.
                        If proc.ProcessName = fi.Name.Replace(fi.Extension, String.Empty) Then
                            Exit Sub
                        End If
                    Next
                End If
                ' Any failure to start becomes a Warning with code 39 that carries the original
                ' exception.
                p = Process.Start(execPath, args)
                If isWait = True Then
                    ' With isWait the calling thread blocks until the started process exits.
                    p.WaitForExit()
                End If
            End If
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 39, False, "連携アプリケーションの起動に失敗しました。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        Finally
            fi = CType(DestroyObject(fi), FileInfo)
            ' Disposing the Process object releases only its handle; a process started without
            ' waiting keeps running.
            p = CType(DestroyObject(p), Process)
        End Try
    End Sub

    ''' <summary>
    ''' プロセスの戻り値を取得する
    ''' </summary>
    ''' <param name="execPath"></param>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getProcessExitCode(execPath As String, args As String) As Int32
        Dim p As Process = Nothing
        Dim rc As Integer

        Try
            ' Returns -2 when the file does not exist; otherwise starts the program, blocks until
            ' it exits and returns its exit code.
            If IO.File.Exists(execPath) = True Then
                p = Process.Start(execPath, args)
                p.WaitForExit()
                rc = p.ExitCode
            Else
                rc = -2
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Disposal runs on both paths; p is still Nothing when the file was missing, which
            ' DestroyObject accepts.
            DestroyObject(p)
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' 待機画面を出して、プロセスを実行して、プロセスの戻り値を取得する
    ''' </summary>
    ''' <param name="execPath"></param>
    ''' <param name="args"></param>
    ''' <param name="pTriggerForm"></param>
    ''' <param name="waitForExec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getProcessExitCodeWithWaitWindow(execPath As String, args As String, pTriggerForm As Form, Optional waitForExec As String = "") As Int32
        Dim flg As Boolean = False
        Try
            ' When a process name is given, the call first polls until no process of that name is
            ' running. Each pass sleeps 500 ms once per matching instance, so two instances cost
            ' about one second per pass, and a pass with no match ends the wait. This blocks the
            ' calling thread with no timeout.
            If waitForExec <> String.Empty Then
                flg = True
                While flg
                    flg = False
                    For Each proc As Process In Process.GetProcesses()
                        If proc.ProcessName = waitForExec Then
                            flg = True
                            Threading.Thread.Sleep(500)
                        End If
                    Next
                End While
            End If

            ' The wait form gets the command, arguments and triggering form and is shown modally.
            ' Its ReturnCode is read after the dialog closes and before Using disposes the form.
            Using f As New frmWait
                With f
                    .ExecPath = execPath
                    .Args = args
                    .TriggerForm = pTriggerForm
                    .ShowDialog()
                    Return .ReturnCode
                End With
            End Using
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' プロセスの終了
    ''' </summary>
    ''' <param name="execName"></param>
    ''' <param name="isConfirm"></param>
    ''' <remarks></remarks>
    Public Sub QuitProcess(execName As String, isConfirm As Boolean)
        Dim cnt As Integer = 0
        Try
            cnt = 0
            ' Every instance of the name is killed on each pass. Without isConfirm, one pass is
            ' made. With it, while any instance remains the loop sleeps 500 ms and retries, at
            ' most five times (about 2.5 s). After that it returns without error even if the
            ' process is still present.
            Do
                For Each proc As Process In Process.GetProcessesByName(execName)
                    proc.Kill()
                Next
                If isConfirm = True AndAlso Process.GetProcessesByName(execName).Length > 0 Then
                    System.Threading.Thread.Sleep(500)
                    cnt = cnt + 1
                Else
                    Exit Do
                End If
            Loop Until cnt >= 5
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 40, False, "連携アプリケーション[" + execName + "]の終了に失敗しました。タスクマネージャなどから終了してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' プロセスの終了
    ''' </summary>
    ''' <param name="execName"></param>
    ''' <param name="msg"></param>
    ''' <param name="linkExecName"></param>
    ''' <remarks></remarks>
    Public Function isQuiteProcess(execName As String, _
                                   msg As String, _
                                   Optional linkExecName As String = "") As Boolean
        Dim isKill As Boolean = True
        Try
            ' Returns True when no process of that name is running or when they were killed, and
            ' False only when the user answers No. An empty msg kills without asking. The linked
            ' process is killed only together with a running main process, so with the main
            ' process absent a running linked one is left alone and True is returned.
            If Process.GetProcessesByName(execName).Count > 0 Then
                isKill = (msg = String.Empty)
                If isKill = False Then
                    isKill = oMsg.showMessage(et7Exception.ERROR_DIV.Question, 52, False, msg, MessageBoxIcon.Question, MessageBoxButtons.YesNo, Nothing) = DialogResult.Yes
                End If
                If isKill = True Then
                    For Each proc As Process In Process.GetProcessesByName(execName)
                        proc.Kill()
                    Next
                    If linkExecName <> String.Empty Then
                        For Each proc As Process In Process.GetProcessesByName(linkExecName)
                            proc.Kill()
                        Next
                    End If
                    Return True
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 107, False, "連携アプリケーション[" + execName + "]の終了に失敗しました。タスクマネージャなどから終了してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        End Try
    End Function

    ''' <summary>
    ''' 曜日の日本語表現を返す
    ''' </summary>
    ''' <param name="pDow">曜日の番号（1:日曜～7:土曜）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDayOfWeek(pDow As Integer) As String
        ' The 1-to-7 numbering from Sunday matches Visual Basic's Weekday with its default first
        ' day. Any other value, including 0 or 8, falls into Case Else and yields 土曜.
        Select Case pDow
            Case 1
                Return "日曜"
            Case 2
                Return "月曜"
            Case 3
                Return "火曜"
            Case 4
                Return "水曜"
            Case 5
                Return "木曜"
            Case 6
                Return "金曜"
            Case Else
                Return "土曜"
        End Select
    End Function

    ''' <summary>
    ''' リンクラベルを開く
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <remarks></remarks>
    Public Sub StartByLinkLabel(lbl As LinkLabel, Optional focusrtString As String = Nothing)
        Try
            ' The label is marked visited before starting, so it shows as visited even if the
            ' start fails. A given string takes precedence over the label text, and either is
            ' handed to the shell, so a URL opens in the default browser and a file path opens
            ' with its associated program.
            lbl.LinkVisited = True
            If focusrtString IsNot Nothing Then
                Process.Start(focusrtString)
            Else
                Process.Start(lbl.Text)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 55, False, "外部プログラムの起動に失敗しました。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ダブルクォートをつける
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getAppendedDoubleQuote(s As String) As String
        ' Embedded quotes are not doubled, so a"b becomes "a"b".
        Return """" + s + """"
    End Function

    ''' <summary>
    ''' 分割
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="usingDoubleQuote"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SplitByComma(s As String, usingDoubleQuote As Boolean) As String()
        Try
            ' Quoted mode treats the text as quoted fields separated by commas. The outer quotes,
            ' or a leading ," pair, are stripped, and the rest is split on the three-character
            ' sequence "," so commas inside a field are kept. "a","b,c" becomes a","b,c, giving
            ' {a, b,c}; a line ,"a" is trimmed to a, giving {a}.
            If usingDoubleQuote Then
                If s.StartsWith("""") Then
                    s = s.Substring(1, s.Length - 1)
                End If
                If s.StartsWith(",""") Then
                    s = s.Substring(2, s.Length - 2)
                End If
                If s.EndsWith("""") Then
                    s = s.Substring(0, s.Length - 1)
                End If
                Return s.Split(New String() {""","""}, StringSplitOptions.None)
            Else
                ' Plain mode splits on every comma, so fields containing commas are broken apart;
                ' an empty string gives one empty element.
                Return s.Split(","c)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 利用するPDF出力プログラムの種類を返す
    ''' </summary>
    ''' <param name="pMode"></param>
    ''' <param name="pConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getUsingProgram(ByVal pMode As focus.config.clsConfig.PDF_OUTPUT_MODE, Optional ByVal pConn As OleDbConnection = Nothing) As USING_PROGRAMS
        Dim rc As String
        Dim fi As FileInfo = Nothing
        rc = String.Empty
        Try
            ' With a connection, the configured print program decides. The ReaderDirect and Foxit
            ' choices also store the viewer path in the shared AcroRd32Path or FoxItPath field. A
            ' configured value outside the four cases falls through to detection from the file
            ' association.
            If pConn IsNot Nothing Then
                Select Case config.clsConfig.getPrintProgramDiv(pConn, pMode)
                    Case config.clsConfig.PRINT_PROGRAM_DIV.Standard
                        Return USING_PROGRAMS.Standard
                    Case config.clsConfig.PRINT_PROGRAM_DIV.Reader
                        Return USING_PROGRAMS.Reader
                    Case config.clsConfig.PRINT_PROGRAM_DIV.ReaderDirect
                        AcroRd32Path = modCommon.FindAssociatedExecutableFile(".pdf", "open")
                        AcroRd32Path = AcroRd32Path.Replace("""", String.Empty)
                        ' This trims the association command down to the executable. Quotes are
                        ' removed, then everything after ".exe" is cut: "C:\V\viewer.exe" "%1"
                        ' becomes C:\V\viewer.exe %1, and the substring up to the index of ".exe "
                        ' plus four gives C:\V\viewer.exe.
                        If AcroRd32Path.IndexOf(".exe ") > 0 Then
                            AcroRd32Path = AcroRd32Path.Substring(0, AcroRd32Path.IndexOf(".exe ") + ".exe ".Length - 1)
                        End If
                        Return USING_PROGRAMS.ReaderDirect
                    Case config.clsConfig.PRINT_PROGRAM_DIV.Foxit
                        FoxItPath = modCommon.getFoxItPath()
                        Return USING_PROGRAMS.Foxit
                End Select
            End If
            rc = modCommon.FindAssociatedExecutableFile(".pdf", "open")

            rc = rc.Replace("""", String.Empty)
            ' Same trimming as above, applied to the detected command line; a command with no
            ' argument after .exe is kept whole.
            If rc.IndexOf(".exe ") > 0 Then
                rc = rc.Substring(0, rc.IndexOf(".exe ") + ".exe ".Length - 1)
            End If

            fi = New FileInfo(rc)
            ' An existing executable whose full path contains the file name checked below maps to
            ' Standard. Any other existing executable, or a missing file, maps to Reader.
            If fi.Exists Then
                'ADOBE　READER
                If fi.FullName.IndexOf("Acrobat.exe") > 0 Then
                    Return USING_PROGRAMS.Standard
                Else
                    Return USING_PROGRAMS.Reader
                End If
            Else
                'デフォルトはADOBEReader？
                Return USING_PROGRAMS.Reader
            End If
        Catch ex As Exception
            ' Any failure, including the et7Exception thrown when no PDF association exists, is
            ' swallowed and reported as Other instead of propagating.
            getUsingProgram = USING_PROGRAMS.Other
        Finally
            modCommon.DestroyObject(fi)
        End Try
    End Function
    ''' <summary>
    ''' 拡張子に対応する処理を行う実行ファイルのパスを取得するメソッド
    ''' </summary>
    ''' <param name="pExt">実行を行う拡張子(.exe)</param>
    ''' <param name="extra">実行を行うパラメータ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindAssociatedExecutableFile(pExt As String, extra As String) As String
        Dim rc As String = String.Empty
        Dim kClass As RegistryKey = Nothing
        Dim kCommand As RegistryKey = Nothing
        Dim tmp As String = String.Empty
        Try
            '指定された拡張子に関連づけられたプログラムを取得
            kClass = Registry.ClassesRoot.OpenSubKey(pExt)
            ' No key for the extension means no program is registered for it. Otherwise its
            ' default value names the document class, whose shell\verb\command key holds the
            ' command line.
            If kClass Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 301, False, "pdfファイルを表示するプログラムが見つかりません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If
            '見つかったキーの既定値の内容を取得
            tmp = CStr(kClass.GetValue(""))
            'キーを閉じる
            kClass.Close()
            kClass = Nothing
            'command
            kCommand = Registry.ClassesRoot.OpenSubKey(String.Format("{0}\shell\{1}\command", tmp, extra))
            ' When the class has no command for the verb, its CurVer default value names a
            ' versioned class whose command is used instead. If CurVer is also missing, three
            ' fixed install paths under getProgramFilesPath are tried, highest version number
            ' first, and the first that exists is returned as a bare path.
            If kCommand Is Nothing Then
                '先程取得した書式で取得できない場合
                kCommand = Registry.ClassesRoot.OpenSubKey(String.Format("{0}\CurVer", tmp))
                If kCommand Is Nothing Then
                    'CURVerの値が取得できない場合はインストールされていないと判定
                    If System.IO.File.Exists(getProgramFilesPath() + "\Adobe\Reader 11.0\Reader\AcroRd32.exe") Then
                        Return getProgramFilesPath() + "\Adobe\Reader 11.0\Reader\AcroRd32.exe"
                    ElseIf System.IO.File.Exists(getProgramFilesPath() + "\Adobe\Reader 10.0\Reader\AcroRd32.exe") Then
                        Return getProgramFilesPath() + "\Adobe\Reader 10.0\Reader\AcroRd32.exe"
                    ElseIf System.IO.File.Exists(getProgramFilesPath() + "\Adobe\Reader 9.0\Reader\AcroRd32.exe") Then
                        Return getProgramFilesPath() + "\Adobe\Reader 9.0\Reader\AcroRd32.exe"
                    Else
                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 302, False, "pdfファイルを表示するプログラムが見つかりません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                    End If
                Else
                    tmp = CStr(kCommand.GetValue(""))
                    'キーを閉じる
                    kCommand.Close()
                    kCommand = Nothing
                    kCommand = Registry.ClassesRoot.OpenSubKey(String.Format("{0}\shell\{1}\command", tmp, extra))
                    If kCommand Is Nothing Then
                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 302, False, "pdfファイルを表示するプログラムが見つかりません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                    End If
                End If
            End If
            '見つかったkeyの内容取得
            rc = CStr(kCommand.GetValue(""))
            'キーを閉じる
            kCommand.Close()
            kCommand = Nothing
            ' The returned value is the raw registry command line, usually with quotes and
            ' argument placeholders, which callers trim. Only the fixed-path fallback returns a
            ' bare executable path.
            Return rc
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            ' Unexpected errors are wrapped as Critical code 302, the same code used for the
            ' not-found cases above.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 302, False, "pdfファイルを表示するプログラムを検索する際、エラーが発生しました。" + ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Lookup order is two fixed HKCR command keys, then a fixed install path under
    ''' getProgramFilesPath. If none is found, a Warning with code 380 is raised.
    ''' </summary>
    Public Function getFoxItPath() As String
        Dim rc As String = String.Empty
        Dim kCommand As RegistryKey = Nothing
        Try
            'command
            kCommand = Registry.ClassesRoot.OpenSubKey("Applications\Foxit Reader.exe\shell\open\command")
            If kCommand Is Nothing Then
                kCommand = Registry.ClassesRoot.OpenSubKey("FoxitReader.Document\shell\open\command")
                If kCommand Is Nothing Then
                    If System.IO.File.Exists(getProgramFilesPath() + "\Foxit Software\Foxit Reader\Foxit Reader.exe") Then
                        Return getProgramFilesPath() + "\Foxit Software\Foxit Reader\Foxit Reader.exe"
                    Else
                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 380, False, "pdfファイルを表示するプログラムが見つかりません。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
                    End If
                End If
            End If
            '見つかったkeyの内容取得
            rc = CStr(kCommand.GetValue(""))
            rc = rc.Replace("""", String.Empty)
            ' The command is cut just after the first .exe: with quotes removed, C:\F\app.exe %1
            ' becomes C:\F\app.exe.
            rc = rc.Substring(0, rc.IndexOf(".exe") + 4)

            'キーを閉じる
            kCommand.Close()
            kCommand = Nothing

            Return rc
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, False, "pdfファイルを表示するプログラムを検索する際、エラーが発生しました。" + ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
        End Try
    End Function

	''' <summary>
	''' Null処理
	''' </summary>
	''' <param name="Value"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ReplaceNull(ByVal Value As Object) As String
		' Nothing and DBNull, as found in empty database fields, both become the empty string. Any
		' other value goes through CType, so a number becomes its text and an unconvertible value
		' throws.
		If Value Is Nothing Then Return ""
		If Value Is System.DBNull.Value Then Return ""
		Return CType(Value, String)
	End Function
	''' <summary>
	''' Same rule with a caller-chosen fallback: ReplaceNull(DBNull.Value, 0) gives 0, while a
	''' stored 12 gives 12.
	''' </summary>
	Public Function ReplaceNull(ByVal Value As Object, ByVal ExchangeTo As Long) As Long
		If Value Is Nothing Then Return ExchangeTo
		If Value Is System.DBNull.Value Then Return ExchangeTo
		Return CType(Value, Long)
	End Function

    ''' <summary>
    ''' オブジェクトを解放する
    ''' </summary>
    ''' <param name="p">解放するオブジェクト</param>
    ''' <remarks></remarks>
    Public Function DestroyObject(p As Object) As Object
        Dim objType As Type = Nothing
        Dim members() As Reflection.MemberInfo
        Try
            ' Every path returns Nothing, so callers can write x = DestroyObject(x) to dispose and
            ' clear a variable in one step; assigning p below clears only this parameter's copy.
            If p Is Nothing Then
                Return Nothing
            End If
            objType = p.GetType()
            ' Only a public instance method named Dispose on the runtime type or a base class
            ' counts, in any letter case. A type that has Dispose must also implement
            ' IDisposable, or the cast below throws.
            members = objType.GetMember("Dispose", System.Reflection.MemberTypes.Method, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            ' An object without a Dispose method, such as a FileInfo, is not disposed; only the
            ' reference is dropped.
            If members.Length > 0 Then
                CType(p, IDisposable).Dispose()
            End If
            p = Nothing
            Return Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 指定したフォルダ内のファイルをすべて消去する
    ''' </summary>
    ''' <param name="pDirectory">消去するフォルダ</param>
    ''' <remarks></remarks>
    Public Sub deleteAllFiles(pDirectory As String)
        Dim fiDirectory As DirectoryInfo = Nothing
        Dim fiFile As FileInfo = Nothing
        Try
            ' An empty path or a missing folder is a silent no-op.
            If pDirectory = String.Empty Then
                Exit Sub
            End If

            fiDirectory = New DirectoryInfo(pDirectory)
            If fiDirectory.Exists = False Then
                Exit Sub
            End If

            ' Only files directly inside the folder are deleted; subfolders and their contents
            ' stay. A file that cannot be deleted, such as one still open, is skipped and the loop
            ' continues.
            For Each fi As FileInfo In fiDirectory.GetFiles("*.*")
                fiFile = fi
                Try
                    fiFile.Delete()
                Catch ex As Exception
                Finally
                    DestroyObject(fiFile)
                End Try
            Next
        Catch ex As Exception
        Finally
            DestroyObject(fiDirectory)
        End Try
    End Sub

    ''' <summary>
    ''' Acrobatの制御オブジェクトを取得する（既に起動している場合は、すべてのデータを閉じる）
    ''' </summary>
    ''' <param name="pObject">制御オブジェクト</param>
    ''' <returns>制御オブジェクト</returns>
    ''' <remarks></remarks>
    Public Function getAcrobatWorker(pObject As Object,
                                     pName As String,
                                     pIsThrowException As Boolean) As Object
        Dim t As Object
        Try
            ' A non-Nothing pObject is replaced by a fresh instance from the fixed ProgID, and
            ' CloseAllDocs is then called so any documents still open are closed. With Nothing,
            ' pName alone is passed to CreateObject.
            If Not pObject Is Nothing Then
                t = Nothing
                t = Type.GetTypeFromProgID("AcroExch.App")
                pObject = Activator.CreateInstance(t)
                pObject.GetType.InvokeMember("CloseAllDocs",
                                             Reflection.BindingFlags.InvokeMethod,
                                             Nothing,
                                             pObject,
                                             Nothing)

            Else
                pObject = CreateObject(pName)
            End If
        Catch ex As Exception
            ' Without pIsThrowException, failures are swallowed and pObject is returned as it
            ' stood when the failure happened, which may still be Nothing. The Critical 356
            ' message is raised only when the exception text exactly matches the localized ActiveX
            ' creation message; other errors are rethrown as they are.
            If pIsThrowException = True Then
                If ex.Message = "ActiveX コンポーネントを作成できません。" Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 356, False, "Adobe Acrobat Standardを利用してのプリント表示に失敗しました。Adobe Acrobat Standardが正しくインストールされているか確認してください。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
                Else
                    Throw ex
                End If
            End If
        End Try
        Return pObject
    End Function

    ''' <summary>
    ''' 文字列がSHIFT JISで1バイトであるか
    ''' </summary>
    ''' <param name="s">文字列</param>
    ''' <returns>1バイト文字か否か</returns>
    ''' <remarks></remarks>
    Public Function isSingleByteCharacters(s As String) As Boolean
        Dim SJIS As Encoding = Nothing
        Try
            SJIS = System.Text.Encoding.GetEncoding("Shift_JIS")
            ' Each character must encode to exactly one Shift_JIS byte. ABC gives 3 = 3 and True,
            ' a full-width あ adds two bytes and gives False, and an empty string gives 0 = 0 and
            ' True.
            Return (s.Length = SJIS.GetByteCount(s))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' プリンターの状態を監視する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub watchPrintJob(pFileName As String, _
                             pIntervalTime As Integer)
        Dim cnt As Integer = 0
        Dim s As PRINTING_STATUS
        Dim p As LocalPrintServer = Nothing
        Dim q As PrintQueue = Nothing
        Dim max As Integer = 0
        s = PRINTING_STATUS.Running
        Try
            ' The timeout is counted in loop passes of about 10 ms sleep each, so pIntervalTime is
            ' roughly seconds. A value of 3 gives max 300 and TimeOut after 301 passes, at least
            ' about 3 s plus queue refresh time.
            max = pIntervalTime * 100
            p = New LocalPrintServer
            q = p.DefaultPrintQueue
            s = PRINTING_STATUS.Running
            ' The loop ends once a job on the default queue has pFileName anywhere in its name, or
            ' on timeout. The status stays local, so callers cannot tell which happened. DoEvents
            ' keeps the UI responsive while waiting.
            While s = PRINTING_STATUS.Running
                If cnt > max Then
                    s = PRINTING_STATUS.TimeOut
                End If
                If s = PRINTING_STATUS.Running Then
                    q.Refresh()
                    If q.NumberOfJobs > 0 Then
                        '印刷キューにジョブがある
                        For Each job As PrintSystemJobInfo In q.GetPrintJobInfoCollection()
                            If job.Name.IndexOf(pFileName) >= 0 Then
                                s = PRINTING_STATUS.Queued
                                Exit For
                            End If
                        Next
                    End If
                End If
                If s = PRINTING_STATUS.Running Then
                    Threading.Thread.Sleep(10)
                    Application.DoEvents()
                End If
                cnt = cnt + 1
            End While
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' The queue is disposed before its print server.
            If q IsNot Nothing Then
                q.Dispose()
            End If
            If p IsNot Nothing Then
                p.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' デバックファイルが存在するか
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isDebugFileExists() As Boolean
        ' Only the presence of focus.debug beside the executable decides, not its content.
        Return File.Exists(System.Windows.Forms.Application.StartupPath + "\focus.debug")
    End Function

    ''' <summary>
    ''' 開始時刻からの経過時刻を求める(msec)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTickCount() As TimeSpan
        ' Environment.TickCount counts milliseconds since the system started, so the span measures
        ' time since boot, and 3723456 gives 01:02:03.4560000. The value is an Int32 and turns
        ' negative after about 24.9 days of uptime.
        Dim inTick As Integer = Environment.TickCount()
        Dim spn As New TimeSpan(0, 0, 0, 0, inTick)
        Return spn
    End Function

    ''' <summary>
    ''' フォルダが存在するか
    ''' </summary>
    ''' <param name="pPath"></param>
    ''' <param name="pDataName"></param>
    ''' <remarks></remarks>
    Public Sub checkExistsAnyFile(pPath As String, pDataName As String)
        Dim hasFile As Boolean = False
        Try
            ' A missing folder raises Warning 153 and an empty one Warning 154; a folder holding
            ' only subfolders counts as non-empty. Other failures, such as denied access, become
            ' Critical 375 carrying the original exception.
            If Directory.Exists(pPath) = False Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 153, False, pDataName + "の場所（" + pPath + "）が見つかりません。" + ControlChars.CrLf + "「システム管理」から「その他」を開き、「引越しツール」よりデータファイルの場所を再設定してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If

            hasFile = Directory.GetFiles(pPath, "*.*", SearchOption.TopDirectoryOnly).Count > 0
            If hasFile = False Then
                hasFile = Directory.GetDirectories(pPath).Count > 0
            End If

            If hasFile = False Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 154, False, pDataName + "の場所（" + pPath + "）の中にファイルがありません。" + ControlChars.CrLf + "「システム管理」から「その他」を開き、「引越しツール」よりデータファイルの場所を再設定してください。", MessageBoxIcon.Exclamation, MessageBoxButtons.OK, Nothing)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 375, False, "データファイルの場所の確認中にエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Sub

    ''' <summary>
    ''' 一時ファイルの削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub deleteTemporaryFiles(Optional pIsDeleteWorkingFile As Boolean = True)
        Dim fname As String
        Dim ex1 As Exception
        Dim ex2 As Exception
        Dim ex3 As Exception
        Try
            ' Three stages run in order: the working folder under the system drive, the files
            ' listed in modPublic.tmpFiles, then every .pdf directly in the user temp folder,
            ' whatever created it. Failures on single files are ignored so the rest are still
            ' tried, and any other error ends the cleanup silently.
            If pIsDeleteWorkingFile = True Then
                deleteAllFiles(getWindowsDrive() + "\focus\tmp")
            End If

            If modPublic.tmpFiles IsNot Nothing Then
                For Each fname In modPublic.tmpFiles
                    Try
                        If IO.File.Exists(fname) Then
                            IO.File.Delete(fname)
                        End If
                    Catch ex1
                    End Try
                Next
            End If

            For Each fname In Directory.GetFiles(IO.Path.GetTempPath, "*.pdf", SearchOption.TopDirectoryOnly)
                Try
                    IO.File.Delete(fname)
                Catch ex2
                End Try
            Next
        Catch ex3
        End Try
    End Sub

    ''' <summary>
    ''' デバックログ用の処理
    ''' </summary>
    ''' <param name="pMsg"></param>
    ''' <remarks></remarks>
    Public Sub addDebugMessage(pMsg As String)
        Try
            ' Entries are kept only while IsDebug is set. The list is created on first use, and
            ' each entry starts with the getTickCount text, as in 01:02:03.4560000 msg. Errors are
            ' swallowed so logging cannot break the caller.
            If IsDebug = False Then
                Exit Sub
            End If
            If modPublic.debugItems Is Nothing Then
                modPublic.debugItems = New ArrayList
            End If
            modPublic.debugItems.Add(modCommon.getTickCount.ToString + " " + pMsg)
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' レジストリの取得
    ''' </summary>
    ''' <param name="pRegPath">レジストリパス</param>
    ''' <param name="pKeyName">キー名</param>
    ''' <param name="pDefaultValue">デフォルト値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getRegistryData(pRegPath As String,
                                    pKeyName As String,
                                    pDefaultValue As Integer) As Integer
        Try
            ' getUserRegistory creates the key if needed, and Using closes it. setRegistryData
            ' stores values as strings, which CInt converts back, so "5" gives 5. A missing name
            ' yields pDefaultValue, and a non-numeric value throws.
            Using rk As RegistryKey = modCommon.getUserRegistory(pRegPath)
                Return CInt(rk.GetValue(pKeyName, pDefaultValue))
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' レジストリの登録
    ''' </summary>
    ''' <param name="pRegPath"></param>
    ''' <param name="pKeyName"></param>
    ''' <param name="pValue"></param>
    ''' <remarks></remarks>
    Public Sub setRegistryData(pRegPath As String,
                               pKeyName As String,
                               pValue As Integer)
        Try
            Using rk As RegistryKey = modCommon.getUserRegistory(pRegPath)
                ' The value is written as REG_SZ text, not DWORD, so getRegistryData must read it
                ' through CInt.
                rk.SetValue(pKeyName, pValue.ToString, RegistryValueKind.String)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 指定された文字列をバイト数で返します
    ''' </summary>
    ''' <param name="TrgStr">切り取り元文字列</param>
    ''' <param name="ByteS">バイト数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ByteCutStringMain(ByVal TrgStr As String, ByVal ByteS As Integer) As String
        Dim TextStr As String
        Dim GetByte As System.Text.Encoding
        Dim SJIS As Byte()
        Dim NUNI As Byte()

        Try
            ' Prefixes grow one character at a time, and each is converted to code page 932
            ' (Shift_JIS). The first prefix that exceeds ByteS ends the loop, and the prefix one
            ' character shorter is returned. For あいう with ByteS 5 the byte counts are 2, 4, 6, so
            ' あい is returned and a double-byte character is never split. A string that fits, or an
            ' empty one, is returned whole.
            For i As Integer = 0 To TrgStr.Length - 1
                TextStr = TrgStr.Substring(0, i + 1)
                NUNI = System.Text.Encoding.Unicode.GetBytes(TextStr)
                GetByte = System.Text.Encoding.GetEncoding(932)
                SJIS = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, GetByte, NUNI)

                If SJIS.Length > ByteS Then
                    'バイト数を超えたときの処理
                    TextStr = TrgStr.Substring(0, i)
                    Return TextStr
                End If
            Next
            TextStr = TrgStr
            Return TextStr
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' プレビユー上必須の項目が入力されていない時に異常を検知してエラーの情報を付与する
    ''' </summary>
    ''' <param name="pResult"></param>
    ''' <param name="pCnt"></param>
    ''' <param name="pMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getImportError(pResult As StringBuilder,
                                   pCnt As Integer,
                                   pMsg As String) As StringBuilder
        Try
            ' This changes the caller's builder and returns the same instance, with entries
            ' separated by CrLf except before the first. Starting empty, (3, msg) gives 3人目：msg,
            ' and (5, x) then appends a line break and 5人目：x.
            If pResult.ToString <> String.Empty Then
                pResult.Append(ControlChars.CrLf)
            End If
            pResult.Append(pCnt.ToString)
            pResult.Append("人目：")
            pResult.Append(pMsg)
            Return pResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Module
