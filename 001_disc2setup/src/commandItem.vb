' Turns comma-separated setup lines into command items and carries them out. createItem parses one
' line into a command type and up to three arguments, replacing the WINDRV and PRGPATH tokens with
' real folders, and Execute then dispatches to a copy, delete or program-run routine. Sources are
' taken relative to the application's startup folder, and most targets relative to the Windows
' system drive. Each routine writes its current step to the item's label and calls
' Application.DoEvents so the form repaints during long work; errors are shown in a message box
' rather than rethrown. The folder-selecting copy records the chosen folder in a Shift_JIS
' settings file once its copy succeeds.
Imports System.IO
Imports System.Text

Public Class commandItem

    ''' <summary>
    ''' Folder under the system drive that holds the data settings file; writeDataConfig joins it
    ''' directly after the drive string.
    ''' </summary>
    Public Const veldefen_PATH As String = "\focus"
    ''' <summary>
    ''' writeDataConfig appends one section=path line to this file per call.
    ''' </summary>
    Public Const DATA_CONFIG_FILE_NAME As String = "focus-sdata.cfg"
    Public Const MDB_PATH As String = "focus.mdb"
    Public Const MDB_PASS As String = "<MDB_PASSWORD>"

    ''' <summary>
    ''' Tokens that may appear in setup line arguments; replaceSpecialPath swaps them for the system
    ''' drive and the program files folder.
    ''' </summary>
    Private Const WINDRV As String = "<WINDRV>"
    Private Const PRGPATH As String = "<PRGPATH>"

    ''' <summary>
    ''' createItem maps the line names DC, FC, FC1, DD, FD, EX, LSDT and MTRL onto these values, and
    ''' a five-field DC, FC, FC1 or DS line onto DirectorySelectAndCopy; the numbers in the comments
    ''' are the implicit member values.
    ''' </summary>
    Public Enum COMMAND_TYPE
        DirectoryCopy           '0
        FileCopy                '1
        DirectoryDelete         '2
        FileDelete              '3
        Execute                 '4
        DirectorySelectAndCopy  '5
        LSDTcopy                '6
        MaterialCopy            '7
        FileCopyOnce            '8
    End Enum

    '実行コマンド種別
    Private vCommand As COMMAND_TYPE = COMMAND_TYPE.Execute
    '引数１
    Private vArg1 As String = String.Empty
    '引数２
    Private vArg2 As String = String.Empty
    '引数３
    Private vArg3 As String = String.Empty
    '処理中項目ラベル
    Private vLbl As Label = Nothing
    'フォルダコピー失敗
    Private vCopyFailed As Boolean = False


    '************************************************************************
    ' プロパティ設定関数
    '************************************************************************
    '実行コマンド種別
    Public Property Command() As commandItem.COMMAND_TYPE
        Get
            Return vCommand
        End Get
        Set(ByVal value As commandItem.COMMAND_TYPE)
            vCommand = value
        End Set
    End Property
    '引数１
    Public Property Arg1() As String
        Get
            Return vArg1
        End Get
        Set(ByVal value As String)
            vArg1 = value
        End Set
    End Property
    '引数２
    Public Property Arg2() As String
        Get
            Return vArg2
        End Get
        Set(ByVal value As String)
            vArg2 = value
        End Set
    End Property
    '引数３
    Public Property Arg3() As String
        Get
            Return vArg3
        End Get
        Set(ByVal value As String)
            vArg3 = value
        End Set
    End Property
    '処理中項目ラベル
    Public Property Lbl() As Label
        Get
            ' Every Execute routine writes vLbl.Text, so this must be set before Execute runs;
            ' createItem sets it from its pLbl argument.
            Return vLbl
        End Get
        Set(ByVal value As Label)
            vLbl = value
        End Set
    End Property


    ''' <summary>
    ''' 特殊パスをWindowsシステムドライブ、及び、プログラムファイルを指すパスに変換し返す。
    ''' </summary>
    ''' <param name="pPath">処理対象文字列【必須】</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function replaceSpecialPath(ByVal pPath As String) As String
        ' Each token is replaced wherever it occurs; a string containing neither token is returned
        ' unchanged, and an empty string stays empty.
        Dim returnValue As String = String.Empty

        Try
            returnValue = pPath

            'プログラムファイルフォルダを示す特殊パスは、OSに応じて
            '変換前パスから実パスへ変換する。
            If pPath.IndexOf(PRGPATH) >= 0 Then
                ' PRGPATH is replaced first. Both checks test the original pPath, and the folder
                ' substituted here already begins with the drive, so the WINDRV step only affects
                ' tokens written in the line itself.
                returnValue = returnValue.Replace(PRGPATH, commandItem.getProgramFilesPath)
            End If

            'システムドライブを示す特殊パスは、OSに応じて
            '変換前パスから実パスへ変換する。
            If pPath.IndexOf(WINDRV) >= 0 Then
                returnValue = returnValue.Replace(WINDRV, commandItem.getWindowsDrive)
            End If

            Return returnValue
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' プログラムファイルフォルダのフルパスを返す。
    ''' </summary>
    ''' <returns>プログラムファイルフォルダのフルパス</returns>
    ''' <remarks></remarks>
    Public Shared Function getProgramFilesPath() As String

        Try

            ' Both spellings of the 32-bit program folder are tried, with and without a space
            ' before "(x86)"; if neither exists, the plain folder is returned. Example: with
            ' SystemDrive "C:" and only "C:\Program Files" present, the result is "C:\Program
            ' Files".
            If Directory.Exists(commandItem.getWindowsDrive & "\Program Files(x86)") = True Then
                Return commandItem.getWindowsDrive & "\Program Files(x86)"
            ElseIf Directory.Exists(commandItem.getWindowsDrive & "\Program Files (x86)") = True Then
                Return commandItem.getWindowsDrive & "\Program Files (x86)"
            Else
                Return commandItem.getWindowsDrive & "\Program Files"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 行からcommandItemオブジェクトを生成し、返す。
    ''' </summary>
    ''' <param name="pLine">設定行</param>
    ''' <param name="pLbl">処理中項目表示ラベル</param>
    ''' <returns>commandItemの実体オブジェクト</returns>
    ''' <remarks></remarks>
    Public Shared Function createItem(ByVal pLine As String, ByVal pLbl As Label) As commandItem
        Dim item As commandItem = Nothing
        Dim lineArg() As String

        Try

            ' An empty line, an unknown name and a wrong field count all yield Nothing, so callers
            ' must skip Nothing results.
            If pLine.Length < 1 Then Return Nothing

            item = New commandItem
            item.Lbl = pLbl
            ' Fields are split at every comma and not trimmed: names compare case-insensitively
            ' through ToUpper, but a space after a comma stays part of the next field. Example:
            ' "FC,bin\a.dll,app\a.dll" gives a FileCopy with Arg1 "bin\a.dll" and Arg2
            ' "app\a.dll".
            lineArg = Split(pLine, ",")
            '行の名称にしたがって、処理を振り分ける
            If (lineArg(0).ToUpper = "DC"       OrElse _
                lineArg(0).ToUpper = "FC"       OrElse _
                lineArg(0).ToUpper = "FC1"      OrElse _
                lineArg(0).ToUpper = "DS") Then
                '処理種別が「DC,FC,FC1,DS」の場合は、引数１と引数２を取得する
                If lineArg.Count = 3 Then
                    ' With three fields, DC and FC map to their own types, and any other name
                    ' reaching this point takes FileCopyOnce.
                    If lineArg(0).ToUpper = "DC" Then
                        '<DC>　ディレクトリコピー
                        item.Command = COMMAND_TYPE.DirectoryCopy
                    ElseIf lineArg(0).ToUpper = "FC" Then
                        '<FC>　ファイルコピー（上書き）
                        item.Command = COMMAND_TYPE.FileCopy
                    Else
                        '<FC1：FileCopyOnce>　ファイルコピー（初回のみ）
                        item.Command = COMMAND_TYPE.FileCopyOnce
                    End If

                    item.Arg1 = lineArg(1)
                    item.Arg2 = lineArg(2)

                ElseIf lineArg.Count = 5 Then
                    '--	引数5:表示名
                    Dim selectFolder As String = lineArg(2)

                    ' In a five-field line, field 1 is the source folder, field 2 the folder under
                    ' the system drive first offered in the dialog, field 3 the name shown in the
                    ' prompt, and field 4 the section name later written by writeDataConfig.
                    item.Command = COMMAND_TYPE.DirectorySelectAndCopy
                    item.Arg1 = lineArg(1)
                    item.Arg3 = lineArg(4)

                    Using fd As New frmSelectDirectory
                        fd.SelectedPath = commandItem.getWindowsDrive & "\" & selectFolder
                        fd.DataName = lineArg(3) & "を保存するフォルダを指定してください。"
                        ' The dialog blocks until it is closed, and whatever SelectedPath then
                        ' holds becomes the complete destination; this is why Execute passes
                        ' pIsCompletedPath as True for this type.
                        fd.ShowDialog()
                        item.Arg2 = fd.SelectedPath
                    End Using

                Else
                    Return Nothing

                End If

            ElseIf (lineArg(0).ToUpper = "LSDT") Then
                '処理種別が「LSDT」の場合は、引数１と引数２のみを取得する
                If lineArg.Count = 3 Then
                    ' Arg2 here is only a folder name; Execute prefixes it with modPublic.LsdtPath
                    ' before copying.
                    item.Command = COMMAND_TYPE.LSDTcopy
                    item.Arg1 = lineArg(1)
                    item.Arg2 = lineArg(2)
                Else
                    Return Nothing
                End If

            ElseIf (lineArg(0).ToUpper = "MTRL") Then
                '処理種別が「MTRL」の場合は、引数１と引数２のみを取得する
                If lineArg.Count = 3 Then
                    ' Arg2 here is only a folder name; Execute prefixes it with
                    ' modPublic.materialPath before copying.
                    item.Command = COMMAND_TYPE.MaterialCopy
                    item.Arg1 = lineArg(1)
                    item.Arg2 = lineArg(2)
                Else
                    Return Nothing
                End If

            ElseIf (lineArg(0).ToUpper = "DD") OrElse _
                    (lineArg(0).ToUpper = "FD") OrElse _
                    (lineArg(0).ToUpper = "EX") Then
                '処理種別が「DD,FD,EX」の場合は、引数１のみを取得する
                If lineArg.Count = 2 Then

                    If lineArg(0).ToUpper = "DD" Then
                        'DirectoryDelete
                        item.Command = COMMAND_TYPE.DirectoryDelete
                    ElseIf lineArg(0).ToUpper = "FD" Then
                        'FileDelete
                        item.Command = COMMAND_TYPE.FileDelete
                    Else
                        'Execute（プログラム実行）
                        item.Command = COMMAND_TYPE.Execute
                    End If

                    ' For EX, the whole second field is kept in Arg1, including any arguments
                    ' after a space, so that ExecuteFile can split it.
                    item.Arg1 = lineArg(1)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If


            ' Tokens are replaced in all three arguments after parsing, including a dialog-chosen
            ' Arg2; an argument that was never set stays String.Empty.
            item.Arg1 = commandItem.replaceSpecialPath(item.Arg1)
            item.Arg2 = commandItem.replaceSpecialPath(item.Arg2)
            item.Arg3 = commandItem.replaceSpecialPath(item.Arg3)

            Return item

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' データ設定ファイルにデータセクション名とパスを追記する。
    ''' </summary>
    ''' <param name="pPath">書き込むパス</param>
    ''' <param name="pDataSectionName">データセクション名称</param>
    ''' <remarks></remarks>
    Public Shared Sub writeDataConfig(ByVal pPath As String, ByVal pDataSectionName As String)

        Dim writer As StreamWriter = Nothing

        Try
            'フォルスト・システムセットアップ基準パスが存在しなければ、
            'ディレクトリを作成する。
            If Directory.Exists(commandItem.getWindowsDrive & commandItem.veldefen_PATH) = False Then
                Directory.CreateDirectory(commandItem.getWindowsDrive & commandItem.veldefen_PATH)
            End If

            'Shift_JISの文字コードを設定。
            writer = New StreamWriter(commandItem.getWindowsDrive & commandItem.veldefen_PATH & "\" & commandItem.DATA_CONFIG_FILE_NAME, True, Encoding.GetEncoding("Shift_JIS"))
            writer.WriteLine(pDataSectionName & "=" & pPath)

        Catch ex As Exception
            Throw ex
        Finally
            ' The writer is closed in Finally so the file is released even when WriteLine fails.
            If Not writer Is Nothing Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Windowsドライブを返す。
    ''' </summary>
    ''' <returns>Windows起動ドライブ</returns>
    ''' <remarks></remarks>
    Public Shared Function getWindowsDrive() As String

        ' SystemDrive holds the drive without a trailing backslash, e.g. "C:". This is why callers
        ' add "\" before relative parts and why veldefen_PATH begins with one. If the variable is
        ' unset this returns Nothing, and the joined paths lose their drive.
        Return System.Environment.GetEnvironmentVariable("SystemDrive")

    End Function

    ''' <summary>
    ''' commandItemを実行する。
    ''' </summary>
    ''' <param name="pBar">進捗表示バー［0々%印刷がある場合のみ］</param>
    ''' <remarks></remarks>
    Public Sub Execute(Optional ByVal pBar As ToolStripProgressBar = Nothing, Optional ByVal pSl As ToolStripLabel = Nothing)

        ' Only the DirectoryCopy-based types use pBar and pSl; the other types take no progress
        ' arguments.
        Select Case vCommand
            Case COMMAND_TYPE.DirectoryCopy             'ディレクトリコピー
                Me.DirectoryCopy(pBar, pSl)
            Case COMMAND_TYPE.FileCopy                  'ファイルコピー
                Me.FileCopy(False)
            Case COMMAND_TYPE.FileCopyOnce              'ファイルコピー（一回限り）
                Me.FileCopy(True)
            Case COMMAND_TYPE.DirectoryDelete           'ディレクトリ削除
                Me.DirectoryDelete()
            Case COMMAND_TYPE.FileDelete                'ファイル削除
                Me.FileDelete()
            Case COMMAND_TYPE.Execute                   'プログラム実行
                Me.ExecuteFile()
            Case COMMAND_TYPE.DirectorySelectAndCopy    'ディレクトリ選択コピー
                ' DirectoryCopy shows its own errors and never rethrows, so the folder is recorded
                ' in the data settings file only when the copy did not fail.
                vCopyFailed = False
                Me.DirectoryCopy(pBar, pSl, True)

                '選択したディレクトリをデータ設定ファイルに書き込む。
                If vCopyFailed = False Then commandItem.writeDataConfig(vArg2, vArg3)
            Case COMMAND_TYPE.LSDTcopy
                ' The prefix is written back into vArg2, so the stored argument becomes a complete
                ' path that DirectoryCopy uses as it is.
                vArg2 = modPublic.LsdtPath & "\" & vArg2
                Me.DirectoryCopy(pBar, pSl, True)

            Case COMMAND_TYPE.MaterialCopy
                ' Works as for LSDT, with modPublic.materialPath as the base folder.
                vArg2 = modPublic.materialPath & "\" & vArg2
                Me.DirectoryCopy(pBar, pSl, True)

            End Select

    End Sub

    ''' <summary>
    ''' 進捗情報の初期化を行う。
    ''' </summary>
    ''' <param name="pBar">進捗表示用プログレスバー</param>
    ''' <param name="pSl">進捗表示用ラベル</param>
    ''' <param name="pMax">進捗上限数<int></param>
    ''' <param name="pMsg">初期表示文字列</param>
    ''' <remarks></remarks>
    Private Sub initialStatus(ByVal pBar As ToolStripProgressBar, ByVal pSl As ToolStripLabel, ByVal pMax As Integer, ByVal pMsg As String)
        Try

            ' Any exception here is dropped, for example pSl being Nothing after the bar has
            ' already been set, so the progress display cannot stop the copy.
            pBar.Maximum = pMax
            pBar.Value = 0
            pSl.Text = pMsg
            Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 進捗情報を±1ステップ（完了でなければ）進行し、表示する。
    ''' </summary>
    ''' <param name="pBar">進捗表示用プログレスバー</param>
    ''' <param name="pLbl">進捗表示用ラベル</param>
    ''' <param name="pMsg">処理中情報表示文字列</param>
    ''' <remarks></remarks>
    Private Sub stepProgress(ByVal pBar As ToolStripProgressBar, ByVal pLbl As ToolStripLabel, ByVal pMsg As String)

        ' The value is clamped at Maximum because a Value above Maximum throws. Example: with
        ' Maximum 3 and Value 3, the bar stays at 3. Unlike initialStatus, this method has no
        ' handler, so a failure here reaches DirectoryCopy's catch.
        If pBar.Value + 1 <= pBar.Maximum Then
            pBar.Value += 1
        Else
            pBar.Value = pBar.Maximum
        End If
        pLbl.Text = pMsg
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' 進捗情報を100%にする。
    ''' </summary>
    ''' <param name="pBar">進捗表示用プログレスバー</param>
    ''' <param name="pSl">進捗表示用ラベル</param>
    ''' <param name="pMsg">文字列</param>
    ''' <remarks></remarks>
    Private Sub finishProgress(ByVal pBar As ToolStripProgressBar, ByVal pSl As ToolStripLabel, ByVal pMsg As String)
        ' Exceptions are swallowed here in the same way as in initialStatus.
        Try
            '終了処理
            pBar.Value = pBar.Maximum
            pSl.Text = pMsg
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 初期設定のコマンド「DirectoryCopy」の実行。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DirectoryCopy(Optional ByVal pBar As ToolStripProgressBar = Nothing, _
                              Optional ByVal pSl As ToolStripLabel = Nothing, _
                              Optional ByVal pIsCompletedPath As Boolean = False)

        Dim di As DirectoryInfo = Nothing
        Dim ipath As String = String.Empty
        Dim sb As StringBuilder = Nothing
        Dim i As Integer = 0

        Try

            ' A missing source folder ends the copy silently without setting vCopyFailed, so a
            ' select-and-copy item still writes its settings line.
            If Directory.Exists(Application.StartupPath & "\" & vArg1) = False Then Exit Sub

            ' The label shows the source and destination on separate lines with an arrow between
            ' them.
            sb = New StringBuilder
            sb.Append("フォルダのコピー中")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            If Application.StartupPath.EndsWith("\") = True Then
                sb.Append(Application.StartupPath & vArg1)
            Else
                sb.Append(Application.StartupPath & "\" & vArg1)
            End If

            sb.Append(vbCrLf)
            sb.Append("↓")
            sb.Append(vbCrLf)
            '既に完全パスが設定されている場合　vs　そうでない場合
            If pIsCompletedPath = True Then
                sb.Append(vArg2)
            Else
                sb.Append(commandItem.getWindowsDrive & "\" & vArg2)
            End If

            vLbl.Text = sb.ToString
            Application.DoEvents()

            'ディレクトリが存在しなければ、ディレクトリを作成する。
            If pIsCompletedPath = True Then
                di = New DirectoryInfo(vArg2)
            Else
                di = New DirectoryInfo(commandItem.getWindowsDrive & "\" & vArg2)
            End If
            If di.Exists = True Then
                ' The And test confirms the read-only bit is set before Xor clears it, so only
                ' that bit changes and other attributes stay as they were.
                If (di.Attributes And FileAttributes.ReadOnly) > 0 Then
                    '「読み取り専用」の属性を外す
                    di.Attributes = di.Attributes Xor FileAttributes.ReadOnly
                End If
            Else
                ' Refresh reloads the attributes of the newly created folder before they are
                ' tested.
                di.Create()
                di.Refresh()

                If (di.Attributes And FileAttributes.ReadOnly) > 0 Then
                    '「読み取り専用」の属性を外す
                    di.Attributes = di.Attributes Xor FileAttributes.ReadOnly
                End If
            End If
            di = DestroyObject(di)

            ' The folder pass runs first so that empty subfolders are also recreated; the bar's
            ' maximum is the count of all nested source folders.
            If pBar IsNot Nothing Then initialStatus(pBar, pSl, Directory.GetDirectories(Application.StartupPath & "\" & vArg1, "*.*", SearchOption.AllDirectories).Count, "フォルダ作成中")
            For Each objd As String In Directory.GetDirectories(Application.StartupPath & "\" & vArg1, "*.*", SearchOption.AllDirectories)

                '既に完全パスが設定されている場合　vs　そうでない場合
                If pIsCompletedPath = True Then
                    ' The relative part is found by removing the source root from the enumerated
                    ' path. Example: with startup folder C:\setup, vArg1 "data" and vArg2
                    ' "C:\app", the folder C:\setup\data\sub\a becomes C:\app\sub\a.
                    ipath = vArg2 & objd.Replace(Application.StartupPath & "\" & vArg1, String.Empty)
                Else
                    ipath = commandItem.getWindowsDrive() & "\" & vArg2 & objd.Replace(Application.StartupPath & "\" & vArg1, String.Empty)
                End If

                'ディレクトリが存在しなければ、ディレクトリを作成する。
                If Directory.Exists(ipath) = False Then
                    Directory.CreateDirectory(ipath)
                End If

                If pBar IsNot Nothing Then
                    stepProgress(pBar, pSl, "フォルダ作成：" & ipath)
                Else
                    Application.DoEvents()
                End If
            Next

            ' The bar is reset for the file pass, using the count of files at every depth.
            If pBar IsNot Nothing Then initialStatus(pBar, pSl, Directory.GetFiles(Application.StartupPath & "\" & vArg1, "*.*", SearchOption.AllDirectories).Count, "ファイルのコピー中")
            For Each objf As String In Directory.GetFiles(Application.StartupPath & "\" & vArg1, "*.*", SearchOption.AllDirectories)
                '既に完全パスが設定されている場合　vs　そうでない場合
                If pIsCompletedPath = True Then
                    ipath = vArg2 & objf.Replace(Application.StartupPath & "\" & vArg1, String.Empty)
                Else
                    ipath = commandItem.getWindowsDrive() & "\" & vArg2 & objf.Replace(Application.StartupPath & "\" & vArg1, String.Empty)
                End If

                Dim fi As FileInfo = New FileInfo(ipath)

                'コピー先に親ディレクトリがない場合、ディレクトリを作成する。
                If Directory.Exists(fi.DirectoryName) = False Then
                    Directory.CreateDirectory(fi.DirectoryName)
                End If
                ' File.Copy with overwrite fails on a read-only target, so the bit is cleared on
                ' an existing target first.
                If fi.Exists = True AndAlso _
                    (fi.Attributes And FileAttributes.ReadOnly) > 0 Then
                    'すでにコピー先にファイルがあり、「読み取り専用」が設定されている
                    '場合、属性を外す。但し、属性外し後上書きされる。
                    fi.Attributes = fi.Attributes Xor FileAttributes.ReadOnly

                End If

                fi = DestroyObject(fi)
                ' A source file without an extension, such as "README", is copied like any other
                ' file.
                File.Copy(objf, ipath, True)

                '[2010/09/14] ・ ファイル属性から「読み取り専用」属性を取り除く。
                Dim cpi As FileInfo = New FileInfo(ipath)

                ' File.Copy carries the source's attributes over to the target, so a read-only
                ' source would leave a read-only copy; the bit is cleared again here.
                If cpi.Exists = True _
                    AndAlso (cpi.Attributes And FileAttributes.ReadOnly) > 0 Then
                    cpi.Attributes = cpi.Attributes Xor FileAttributes.ReadOnly
                End If

                cpi = DestroyObject(cpi)

                If pBar IsNot Nothing Then
                    stepProgress(pBar, pSl, "ファイルコピー：" & ipath)
                Else
                    Application.DoEvents()
                End If
            Next objf

            If pBar IsNot Nothing Then
                finishProgress(pBar, pSl, "ファイルのコピーが終了しました。")
            End If

        Catch ex As Exception
            ' One error ends the whole copy, leaving the remaining files uncopied, and is not
            ' rethrown; vCopyFailed tells Execute not to record the folder.
            vCopyFailed = True
            MessageBox.Show("フォルダのコピー中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            di = DestroyObject(di)
        End Try

    End Sub

    ''' <summary>
    ''' 初期設定のコマンド「FileCopy」の実行。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FileCopy(ByVal isOnce As Boolean)

        Dim fi As FileInfo = Nothing
        Dim sb As StringBuilder = Nothing

        Try


            ' The source is taken from the startup folder and the destination from the system
            ' drive, both by plain string joining.
            sb = New StringBuilder
            sb.Append("ファイルのコピー中")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(Application.StartupPath & "\" & vArg1)
            sb.Append(vbCrLf)
            sb.Append("↓")
            sb.Append(vbCrLf)
            sb.Append(commandItem.getWindowsDrive & "\" & vArg2)
            vLbl.Text = sb.ToString
            Application.DoEvents()

            'ディレクトリが存在しなければ、ディレクトリを作成する。
            Dim fi2 As FileInfo = New FileInfo(commandItem.getWindowsDrive & "\" & vArg2)
            ' The target's parent folders are created before the existence check so that File.Copy
            ' has a folder to write into.
            If Directory.Exists(fi2.DirectoryName) = False Then
                Directory.CreateDirectory(fi2.DirectoryName)
            End If

            '既にファイルが存在する場合
            If fi2.Exists = True Then
                ' For FC1, an existing target is left untouched and nothing is copied; for FC, the
                ' read-only bit is cleared and the file is overwritten.
                If isOnce = True Then
                    'コマンドの実行が一度きり（すなわち、「FC1」）の場合上書きせずにスルーする。
                    fi2 = DestroyObject(fi2)
                    Exit Sub
                Else
                    '「読み取り専用」が設定されている場合、属性を外す。但し、属性外し後上書きされる。
                    If (fi2.Attributes And FileAttributes.ReadOnly) > 0 Then
                        fi2.Attributes = fi2.Attributes Xor FileAttributes.ReadOnly
                    End If
                End If

            End If
            fi2 = DestroyObject(fi2)

            ' Overwrite is True; for FC1 this line is reached only when the target did not exist.
            File.Copy(Application.StartupPath & "\" & vArg1, commandItem.getWindowsDrive & "\" & vArg2, True)

            '[2010/09/14] ・ ファイル属性から「読み取り専用」属性を取り除く。
            Dim cpi As FileInfo = New FileInfo(commandItem.getWindowsDrive & "\" & vArg2)

            ' As in DirectoryCopy, the copy inherits a read-only bit from its source, and that bit
            ' is cleared here.
            If cpi.Exists = True _
                AndAlso (cpi.Attributes And FileAttributes.ReadOnly) > 0 Then
                cpi.Attributes = cpi.Attributes Xor FileAttributes.ReadOnly
            End If

            cpi = DestroyObject(cpi)

        Catch ex As Exception
            ' A failure shows a message and is not rethrown, so Execute returns normally.
            MessageBox.Show("ファイルのコピー中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            fi = DestroyObject(fi)
        End Try

    End Sub


    ' [2010/09/14] 追加 ・　読み取り専用属性の解除
    Public Shared Sub RemoveReadonlyAttribute(ByVal dirInfo As System.IO.DirectoryInfo)
        Try
            Dim ff As System.IO.FileInfo
            Dim df As System.IO.DirectoryInfo

            ' Read-only folders and files are set to Normal, which also removes any other
            ' attribute such as Hidden or System; items without the read-only bit keep their
            ' attributes.
            If (dirInfo.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                dirInfo.Attributes = IO.FileAttributes.Normal
            End If
            ff = Nothing
            For Each ff In dirInfo.GetFiles()
                If (ff.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    ff.Attributes = IO.FileAttributes.Normal
                End If
            Next
            df = Nothing
            ' Each subfolder is handled by its own call with its own handler, so an error in one
            ' subtree shows a message and this loop continues with the next sibling.
            For Each df In dirInfo.GetDirectories()
                RemoveReadonlyAttribute(df)
            Next
        Catch ex As Exception
            ' The error is not rethrown, so DirectoryDelete still attempts the delete afterwards.
            MessageBox.Show("フォルダの属性を設定中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 初期設定のコマンド実行「DirectoryDelete」の実行。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DirectoryDelete()
        Dim di As DirectoryInfo = Nothing
        Dim sb As StringBuilder = Nothing
        Try
            sb = New StringBuilder
            sb.Append("フォルダの削除中")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            sb.Append(commandItem.getWindowsDrive & "\" & vArg1)
            vLbl.Text = sb.ToString
            Application.DoEvents()

            ' Here vArg1 is always joined under the system drive, unlike FileDelete, which also
            ' accepts a rooted path.
            di = New DirectoryInfo(commandItem.getWindowsDrive & "\" & vArg1)

            ' A recursive delete fails on read-only files, so the read-only bit is cleared across
            ' the whole tree first; Delete(True) then removes the folder with its contents.
            commandItem.RemoveReadonlyAttribute(di)

            di.Delete(True)
        Catch ex As Exception
            MessageBox.Show("フォルダの削除中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            di = DestroyObject(di)
        End Try
    End Sub

    ''' <summary>
    ''' 初期設定のコマンド「FileDelete」の実行。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FileDelete()
        Dim fi As FileInfo = Nothing
        Dim sb As StringBuilder = Nothing
        Try

            sb = New StringBuilder
            sb.Append("ファイルの削除中")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)

            ' A rooted vArg1 is used as it is; a relative one is joined under the system drive and
            ' written back into vArg1. Example: "app\old.dll" becomes "C:\app\old.dll" when
            ' SystemDrive is "C:".
            If Path.IsPathRooted(vArg1) = False Then
                vArg1 = commandItem.getWindowsDrive & "\" & vArg1
            End If

            sb.Append(vArg1)
            vLbl.Text = sb.ToString
            Application.DoEvents()

            fi = New FileInfo(vArg1)
            ' A missing file is skipped silently; only an existing file is unlocked and deleted.
            If fi.Exists = True Then
                If (fi.Attributes And FileAttributes.ReadOnly) > 0 Then
                    '「読み取り専用」の属性を外す
                    fi.Attributes = fi.Attributes Xor FileAttributes.ReadOnly
                End If
                fi.Delete()
            End If

        Catch ex As Exception
            MessageBox.Show("ファイルの削除中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            fi = DestroyObject(fi)
        End Try
    End Sub

    ''' <summary>
    ''' 初期設定のコマンド「Execute」の実行。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExecuteFile()

        Dim fi As FileInfo = Nothing
        Dim proc As Process = Nothing
        Dim sArg As String = String.Empty
        Dim sb As StringBuilder = Nothing
        Try
            'まず、起動される実行ファイルの完全パスを設定するために、
            'FileInfoオブジェクトに設定する。

            'fullPathName.exe paramname.dat
            'fullPathName.exe
            If vArg1.IndexOf(" ") > 0 Then
                fi = New FileInfo(Application.StartupPath & "\" & vArg1.Substring(0, vArg1.IndexOf(" ")))
                sArg = vArg1.Substring(vArg1.IndexOf(" ") + 1)

            ElseIf vArg1.IndexOf(":") > 0 Then
                fi = New FileInfo(vArg1)

            Else
                fi = New FileInfo(Application.StartupPath & "\" & vArg1)

            End If

            '実行ファイルが存在する場合、実行。
            If fi.Exists = True Then
                sb = New StringBuilder
                sb.Append("プログラムの実行中")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
                sb.Append(fi.FullName)
                vLbl.Text = sb.ToString
                Application.DoEvents()

                '指定プログラムの実行
                proc = Process.Start(fi.FullName, sArg)
                ' Waiting for exit keeps the commands in order, so the next item starts only after
                ' the program ends; the form does not repaint during the wait.
                proc.WaitForExit()
            End If

        Catch ex As Exception
            MessageBox.Show("プログラムの実行中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            fi = DestroyObject(fi)
            proc = DestroyObject(proc)
        End Try

    End Sub

End Class
