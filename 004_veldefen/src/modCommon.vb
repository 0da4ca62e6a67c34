' Shared helpers for the application. They build paths under the Windows system drive and a Jet
' database connection string from modConst constants, format support contact text, check form
' input, start and wait on external processes, split comma-delimited text, read file associations
' and user keys from the registry, and release objects. Several helpers catch unexpected
' exceptions and rethrow them as et7Exception with a severity, a number and a message, while an
' et7Exception that is already thrown passes through unchanged. The process and file helpers call
' DestroyObject in Finally blocks, so cleanup runs whether the call succeeds or fails. The module
' keeps no fields, so calls share no state.
Option Explicit On
Imports Microsoft.Win32

Module modCommon

    '''<summary>
    '''アプリケーションの起動タイトルを生成する
    '''</summary>
    Public Function getAplTitle() As String

        Dim sb As System.Text.StringBuilder = Nothing
        ' An et7Exception is rethrown as it is; any other failure is wrapped as a Critical
        ' et7Exception with number 21, and the inner message is appended after a line break.
        Try
            sb = New System.Text.StringBuilder
            sb.Append(modConst.APL_TITLE)
            Return sb.ToString

        Catch ex7 As et7Exception
            Throw ex7
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical _
        , 21 _
        , False _
        , "アプリケーションタイトル設定時にエラーが発生しました。" & vbCrLf & ex.Message _
        , Windows.Forms.MessageBoxIcon.Hand _
        , Windows.Forms.MessageBoxButtons.OK _
        , Nothing)
        End Try

    End Function

    ''' <summary>
    ''' SystemDrive holds a drive such as "C:" with no trailing separator, which is why each path
    ''' helper below inserts PATH_SEPARATOR itself. If the variable is unset, the result is Nothing,
    ''' and the concatenations treat it as empty, which gives a root-relative path such as "\focus".
    ''' </summary>
    public Function getWindowsDrive() as String
        Return Environment.GetEnvironmentVariable("SystemDrive")
    End function

    Public Function getDefaultMdbPath() As String
        ' For example, "C:" & "\" & DEFAULT_DB_PATH gives C:\focus\data\sp\init_key.mdb.
        Return getWindowsDrive() & modConst.PATH_SEPARATOR & modConst.DEFAULT_DB_PATH
    End Function

    Public Function getSystemFilePath() As String
        Return getWindowsDrive() & modConst.PATH_SEPARATOR & modConst.SYSTEM_FILE_PATH
    End Function

    Public Function getBasePdfPath() As String
        Return getWindowsDrive() & modConst.PATH_SEPARATOR & modConst.LSDT_PATH
    End Function

    Public Function getfolstPath() As String
        Return getWindowsDrive() & modConst.PATH_SEPARATOR & modConst.veldefen_PATH
    End Function

    ''' <summary>
    ''' 用途:mdb接続文字列を返却する
    ''' </summary>
    Public Function getMDBconnectionPhrase() As String
        ' Only the password token is substituted. The returned string still contains the
        ' MDB_REPLACE_PATH token, so a caller must replace it with the database file path (for
        ' example getDefaultMdbPath) before opening a connection.
        Return modConst.MDB_CONNECT_PREFIX.Replace(modConst.MDB_REPLACE_PASS, modConst.MDB_PASSWD)
    End Function

    ''' <summary>
    ''' This function and the contact helpers after it share one pattern: with isShowTitle True, a
    ''' fixed label is put in front of the modConst value, for example "TEL : " plus MSG_TEL. With
    ''' False, only the bare value is returned.
    ''' </summary>
    Public Function getEsupportTel(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "TEL : "
        End If
        Return title & modConst.MSG_TEL
    End Function

    Public Function getEsupportFax(ByVal isshowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isshowTitle = True Then
            title = "FAX : "
        End If
        Return title & modConst.MSG_FAX
    End Function

    Public Function getEsupportMail(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "Email : "
        End If
        Return title & modConst.MSG_MAIL
    End Function

    Public Function getEsupportOpen(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "営業時間："
        End If
        Return title & modConst.MSG_OPEN
    End Function

    Public Function getEsupportUrl(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "URL : "
        End If
        Return title & modConst.MSG_URL
    End Function

    ''' <summary>
    ''' This uses the same "URL : " label as getEsupportUrl, but it appends MSG_USER_PAGE instead of
    ''' MSG_URL.
    ''' </summary>
    Public Function getEtrUserPage(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "URL : "
        End If
        Return title & modConst.MSG_USER_PAGE
    End Function

    Public Function getSupportName(ByVal isShowTitle As Boolean) As String
        Dim title As String = String.Empty
        If isShowTitle = True Then
            title = "お問い合わせ : "
        End If
        Return title & modConst.MSG_SUPPORT_NAME
    End Function

    '''<summary>
    '''入力チェックを行います
    '''</summary>
    '''<param name="t">対象のコントロール</param>
    '''<param name="pName">対象の項目名</param>
    Public Function isNullEntry(ByVal t As Windows.Forms.Control, _
    ByVal pName As String) _
    As Boolean
        Try
            ' The text is trimmed first, so input made only of spaces counts as empty. For "   ",
            ' the trimmed length is 0, the control gets focus, a warning is shown, and the
            ' function returns False. Any non-blank text returns True.
            If t.Text.Trim.Length <= 0 Then
                t.Focus()
                oMsg.showMessage(et7Exception.ERROR_DIV.Warning _
                , pName & "が未入力です。" _
                , Windows.Forms.MessageBoxIcon.Exclamation _
                , Windows.Forms.MessageBoxButtons.OK _
                , Nothing)
                Return False
            End If
            Return True

        Catch ex As Exception
            ' A failure here is any exception from reading the control or showing the message, for
            ' example t being Nothing. It is wrapped as a Critical error with number 24.
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical _
            , 24 _
            , False _
            , "入力チェック時にエラーが発生しました。" & vbCrLf & ex.Message _
            , Windows.Forms.MessageBoxIcon.Hand _
            , Windows.Forms.MessageBoxButtons.OK _
            , Nothing)
        End Try

    End Function

    ''' <summary>
    ''' エラーメッセージ用例外メッセージを返却する
    ''' </summary>
    ''' <param name="ex">例外クラス</param>
    ''' <returns>エラーメッセージ</returns>
    Public Function getExMessage(ByVal ex As Exception) As String
        ' The leading line break lets callers append the result directly after their own message
        ' text.
        Return vbCrLf & ex.Message
    End Function

    ''' <summary>
    ''' プロセスを起動する
    ''' </summary>
    ''' <param name="execPath">実行ファイルのパス</param>
    ''' <param name="args">実行引数、実行引数なしの場合はnullを指定する</param>
    ''' <param name="isSingleProcess">処理開始時に実行対象プロセスが起動中の場合、新たなプロセスを起動しないのならTrue</param>
    ''' <param name="isWait">プロセスの終了時に戻る場合はTrue</param>
    Public Sub StartProcess(ByVal execPath As String, ByVal args As String, ByVal isSingleProcess As Boolean _
                            , Optional ByVal isWait As Boolean = False)

        Dim fi As System.IO.FileInfo = Nothing
        Dim prc As System.Diagnostics.Process = Nothing
        Dim processes() As Process
        Dim proc As Process

        Try
            fi = New System.IO.FileInfo(execPath)
            ' If the file does not exist, the method returns without starting anything and without
            ' any error.
            If fi.Exists = True Then
                If isSingleProcess = True Then
                    processes = System.Diagnostics.Process.GetProcesses()
                    For Each proc In processes
                        ' The process name is the file name with its extension removed. For
                        ' example, "tool.exe" is compared with "tool", so any running process with
                        ' that name stops the launch.
                        If proc.ProcessName = fi.Name.Replace(fi.Extension, String.Empty) Then
                            Exit Sub
                        End If
                    Next
                End If
                prc = System.Diagnostics.Process.Start(execPath, args)
                ' Without isWait, the method returns as soon as the process has started. With it,
                ' the caller blocks until the process exits.
                If isWait = True Then
                    prc.WaitForExit()
                End If
            End If

        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning _
                                , 39 _
                                , False _
                                , "連携アプリケーションの起動に失敗しました。" _
                                , Windows.Forms.MessageBoxIcon.Exclamation _
                                , Windows.Forms.MessageBoxButtons.OK _
                                , ex)
        Finally
            ' Disposing the Process object here releases only the handle; the started program
            ' keeps running.
            fi = DestroyObject(fi)
            prc = DirectCast(DestroyObject(prc), System.Diagnostics.Process)
        End Try

    End Sub
    ''' <summary>
    ''' 起動した実行ファイルの終了コードを返す
    ''' </summary>
    ''' <param name="execPath">実行ファイルのフルパスとファイル名</param>
    ''' <param name="args">実行引数、なしの場合はnullを指定する</param>
    ''' <returns>終了コード、ファイルが存在しなければ-2を返却</returns>
    Public Function getProcessExitCode(ByVal execPath As String, ByVal args As String) As Integer

        Dim fi As System.IO.FileInfo = Nothing
        Dim prc As System.Diagnostics.Process = Nothing

        Try
            fi = New System.IO.FileInfo(execPath)
            ' When the file is missing, -2 is returned instead of starting anything. Otherwise the
            ' call blocks until exit, and the exit code is read before the Finally block disposes
            ' prc.
            If fi.Exists Then
                prc = System.Diagnostics.Process.Start(execPath, args)
                prc.WaitForExit()
                Return prc.ExitCode
            Else
                Return -2
            End If

        Catch ex7 As et7Exception
            Throw ex7
        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(fi)
            DestroyObject(prc)
        End Try


    End Function

    ''' <summary>
    ''' 外部プログラムを起動する
    ''' </summary>
    Public Sub StartByLinkLabel(ByVal lbl As System.Windows.Forms.LinkLabel _
    , Optional ByVal pStartString As String = Nothing)

        Try
            ' The label is marked visited before the launch, so it shows as visited even when
            ' Start fails.
            lbl.LinkVisited = True

            ' An explicit pStartString wins. Otherwise the label's own visible text is what gets
            ' launched, so the text must be a valid path or URL.
            If Not pStartString Is Nothing Then
                System.Diagnostics.Process.Start(pStartString)
            Else
                System.Diagnostics.Process.Start(lbl.Text)
            End If

        Catch ex7 As et7Exception
            Throw ex7
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Warning _
                , 55 _
                , False _
                , "外部プログラムの起動に失敗しました。" _
                , System.Windows.Forms.MessageBoxIcon.Exclamation _
                , System.Windows.Forms.MessageBoxButtons.OK _
                , ex)

        End Try

    End Sub

    ''' <summary>
    ''' ダブルクォートを追加した文字列を返す
    ''' </summary>
    ''' <param name="s">チェック対象の文字列</param>
    ''' <returns>ダブルクォートで開始し終端するようにした文字列</returns>
    Public Function getAppendedDoubleQuote(ByVal s As String) As String

        ' Double quotes already inside s are left as they are; only one quote is added at each
        ' end.
        Return """" & s & """"

    End Function
    ''' <summary>
    ''' 文字列内のカンマを元に分割した文字列を返す
    ''' </summary>
    ''' <param name="s">カンマでデリミタされる文字列</param>
    ''' <param name="usingDoubleQuote">双引用符で囲った文字列を分割する場合はTrue</param>
    ''' <returns>分割済み文字列配列</returns>
    Public Function SplitByComma(ByVal s As String, ByVal usingDoubleQuote As Boolean) As String()
        Try
            ' Quoted mode expects fields written as "a","b". After the outer quotes are stripped,
            ' the text is split on the three-character sequence "," so commas inside a field
            ' survive. For example, "a","b" becomes a","b, which splits into a and b.
            If usingDoubleQuote = True Then

                If s.StartsWith("""") Then
                    s = s.Substring(1, s.Length - 1)
                End If

                ' This case handles input that begins with an empty first field. For example, ,"b"
                ' loses its first two characters, then its trailing quote, and returns the single
                ' element b.
                If s.StartsWith(",""") Then
                    s = s.Substring(2, s.Length - 2)
                End If

                If s.EndsWith("""") Then
                    s = s.Substring(0, s.Length - 1)
                End If

                Return s.Split(New String() {""","""}, StringSplitOptions.None)
            Else
                ' Plain mode splits on every comma and keeps empty fields, so "a,,b" gives three
                ' elements, the middle one empty.
                Return s.Split(New Char() {","c})
            End If
        Catch ex7 As et7Exception
            Throw ex7
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' The lookup has two steps. The default value of HKEY_CLASSES_ROOT\pExt gives a class name,
    ''' and the default value of that class's shell\extra\command key is returned unparsed. For
    ''' example, pExt ".pdf" and extra "open" read HKCR\.pdf, then
    ''' HKCR\&lt;class&gt;\shell\open\command.
    ''' </summary>
    Public Function FindAssociatedExecutableFile(ByVal pExt As String, ByVal extra As String) As String

        Dim re As String = String.Empty '実行形式ファイルのフルパス文字列を含む

        Dim sh As String = String.Empty
        Dim rcr As RegistryKey = Nothing
        Dim rc As RegistryKey = Nothing

        Try

            'HKEY_CLASSES_ROOT.[拡張子].既定値の属性が表す値を得る
            rcr = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(pExt)

            ' Error 301 means the extension key itself is missing, and 302 means the command key
            ' for that verb is missing. Unexpected failures are also reported with 302, but as
            ' Critical.
            If rcr Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning _
                                   , 301 _
                                   , False _
                                   , "pdfファイルを表示するプログラムが見つかりません。" _
                                   , MessageBoxIcon.Exclamation _
                                   , MessageBoxButtons.OK _
                                   , Nothing)
            Else
                sh = CStr(rcr.GetValue(""))

                rcr.Close()

            End If

            'PDFファイルを開くのに用いられるプログラムファイルのパスを得る
            'レジストリサブキー名を作る
            rc = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(String.Format("{0}\shell\{1}\command", sh, extra))

            'レジストリサブキーを開く
            If rc Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning _
                                   , 302 _
                                   , False _
                                   , "pdfファイルを表示するプログラムが見つかりません。" _
                                   , MessageBoxIcon.Exclamation _
                                   , MessageBoxButtons.OK _
                                   , Nothing)
            Else
                re = CStr(rc.GetValue(""))
                rc.Close()

            End If
            Return re

        Catch ex7 As et7Exception
            Throw ex7
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical _
                                  , 302 _
                                  , False _
                                  , "pdfファイルを表示するプログラムを検索する際、エラーが発生しました。" & ex.Message _
                                  , MessageBoxIcon.Hand _
                                  , MessageBoxButtons.OK _
                                  , Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Disposes p when it implements IDisposable, or when its runtime type itself declares a
    ''' public instance method named Dispose, matched case-insensitively. Because of
    ''' DeclaredOnly, the member lookup does not find an inherited Dispose. Always returns
    ''' Nothing, so callers write x = DestroyObject(x) to clear their
    ''' own reference.
    ''' </summary>
    Public Function DestroyObject(ByVal p As Object) As Object
        Dim mi() As System.Reflection.MemberInfo = Nothing
        Dim t As Type = Nothing

        Try
            ' A Nothing argument returns at once, without any reflection.
            If p Is Nothing Then
                Return Nothing
            Else
                t = p.GetType
                mi = t.GetMember("Dispose", _
                         System.Reflection.MemberTypes.Method, _
                         System.Reflection.BindingFlags.IgnoreCase _
                         Or System.Reflection.BindingFlags.Public _
                         Or System.Reflection.BindingFlags.Instance _
                         Or System.Reflection.BindingFlags.DeclaredOnly)
                If mi.Length > 0 OrElse TypeOf p Is System.IDisposable Then
                    DirectCast(p, System.IDisposable).Dispose()
                End If
                p = Nothing
                Return Nothing
            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

    Public Sub deleteAllFiles(ByVal pDirectory As String)

        Dim di As System.IO.DirectoryInfo = Nothing
        Dim fi As System.IO.FileInfo

        Try
            ' Exit Try jumps straight to the Finally block. So an empty path or a missing
            ' directory ends the method quietly.
            If pDirectory = String.Empty Then Exit Try

            di = New System.IO.DirectoryInfo(pDirectory)
            If di.Exists = False Then Exit Try

            ' Only files directly in the directory are deleted; subdirectories and their contents
            ' are left untouched. A file that cannot be deleted is skipped, and the loop goes on
            ' with the rest.
            For Each fi In di.GetFiles("*.*")

                Try
                    fi.Delete()
                Catch
                    'do nothing
                Finally
                    DestroyObject(fi)
                End Try

            Next

        Catch
            'do nothing

        Finally
            DestroyObject(di)
        End Try


    End Sub

    '<Summary>
    ' Acrobat　Object　修得関数
    ' RevolObjへの参照設定は不要
    '</Summary>
    Public Function getAcrobatWorker(ByVal pObject As Object, ByVal pName As String _
    , ByVal pIsThrowException As Boolean) As Object

        Dim ta As Object
        Try
            ' When pObject is not Nothing, pName is ignored. A new instance is created from the
            ' AcroExch.App ProgID, and CloseAllDocs is called on it through late binding. That new
            ' instance replaces the passed object as the return value. When pObject is Nothing,
            ' CreateObject(pName) is used instead.
            If pObject IsNot Nothing Then

                '取得時にエラーが発生する場合、activexコンポーネントを作成することができないときに発生する
                '未インストール、インストール後設定が破損している場合発生
                ta = Nothing
                ' GetTypeFromProgID returns Nothing when the ProgID is not registered.
                ' CreateInstance then fails with an argument error, whose message does not match
                ' the one checked below, so that error is rethrown as it is.
                ta = Type.GetTypeFromProgID("AcroExch.App")
                pObject = System.Activator.CreateInstance(ta)

                pObject.GetType().InvokeMember("CloseAllDocs" _
                                             , System.Reflection.BindingFlags.InvokeMethod _
                                             , Nothing _
                                             , pObject _
                                             , Nothing)
            Else
                pObject = CreateObject(pName)
            End If

        Catch ex As Exception

            ' With pIsThrowException False, every error is swallowed, and the function returns
            ' pObject as it stood when the failure happened.
            If pIsThrowException = True Then
                ' This matches the exact localized text of the error raised when a COM component
                ' cannot be created. Only that case becomes error 356; other messages are rethrown
                ' unchanged.
                If ex.Message = "ActiveX コンポーネントを作成できません。" Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical _
                    , 356 _
                    , False _
                    , "Adobe Acrobat Standardを利用してのプリント表示に失敗しました。Adobe Acrobat Standardが正しくインストールされているか確認してください。" _
                    , MessageBoxIcon.Hand _
                    , MessageBoxButtons.OK _
                    , Nothing)
                Else
                    Throw ex

                End If
            End If

        End Try
        Return pObject

    End Function

    ''' <summary>
    ''' 文字列が全て半角かどうか
    ''' </summary>
    ''' <param name="s">チェック対象文字列</param>
    ''' <returns>半角の場合True</returns>
    Public Function isSingleByteCharacters(ByVal s As String) As Boolean

        Dim jis As System.Text.Encoding = Nothing
        Try
            jis = System.Text.Encoding.GetEncoding("Shift_JIS")
            ' In Shift_JIS, single-byte characters take one byte and full-width ones take two. So
            ' "abc" gives 3 = 3 and returns True, while "あ" gives 1 against 2 and returns False.
            ' Half-width katakana also count as single-byte.
            Return s.Length = jis.GetByteCount(s)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function getUserRegistory(ByVal subkey As String) As RegistryKey
        Dim keyName As String = String.Empty
        Try
            keyName = modConst.USER_REGISTORY_KEY
            ' A Nothing subkey opens the base key itself. For example, passing
            ' GENERAL_REGISTORY_PATH opens USER_REGISTORY_KEY\Settings.
            If subkey IsNot Nothing Then
                keyName &= PATH_SEPARATOR & subkey
            End If
            ' CreateSubKey opens the key if it exists and creates it if it does not, returning it
            ' writable. The caller owns the returned key and must close it.
            Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName) ' HKEY_CURRENT_USER
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Module
