' Runs the application's start-up and shut-down from a hidden main form. The constructor refuses a
' second running instance. The Load handler checks the license state, opens the database, applies
' pending path changes and then loops over modal menu dialogs. Load always ends by closing the
' form, so all shutdown work runs through FormClosing: releasing shared objects, backing up and
' rebuilding the database, and stopping the print agent. State is shared through modPublic: oSys
' holds the license contract, conn the open database, fSplash the splash form, and
' SystemContinueStatus decides whether the menu loop repeats.
Imports System.Data.OleDb

Public Class frmMain

#Region "Windows API"
    ''' <summary>
    ''' FindWindow returns a zero handle when no top-level window with the given title exists, and
    ''' QuitPrintAgent relies on that to choose between messaging the agent and ending its process.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' This overload passes a COPYDATASTRUCT by reference, so a WM_COPYDATA message can carry a
    ''' string to another process's window for the length of the call.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As COPYDATASTRUCT) As Integer
    Public Const WM_COPYDATA As Integer = &H4A
    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT: dwData is a free-form tag, cbData is the byte count of the
    ''' payload, and lpData is the payload, marshaled as a string pointer.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Dim dwData As Integer
        Dim cbData As Integer
        Dim lpData As String
    End Structure

    Public Const WM_USER = &H400
#End Region

    ''' <summary>
    ''' Set by the constructor when another instance is already running. Load, FormClosing and
    ''' OnIdle all check it, so the duplicate instance closes without touching the log, database or
    ''' license state.
    ''' </summary>
    Private vIsLoadCancel As Boolean = False
    ''' <summary>
    ''' Turned on in Load only after the paths are checked and just before the menu loop, and turned
    ''' off again if Load catches an error. FormClosing backs up the database only when this is
    ''' True, so a failed start makes no backup.
    ''' </summary>
    Private vIsEnableBackup As Boolean = False

    ''' <summary>
    ''' Detects a duplicate by counting processes that share this executable's process name. With
    ''' more than one, it warns, sets vIsLoadCancel and hooks Application.Idle, so the close waits
    ''' for the first idle moment once the message loop runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '起動チェック
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            'すでに起動していると判断する場合
            MessageBox.Show("focusは既に起動しています。", "フォーカス", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            'アイドル中に閉じるべく起動キャンセルフラグ立て
            vIsLoadCancel = True
            AddHandler Application.Idle, AddressOf OnIdle
        End If

        'フォームデザイナのサポートに必要です。
        'この呼び出しは 削除しないでください。
        InitializeComponent()

        Return
    End Sub

#Region "認証系メソッド処理"
    ''' <summary>
    ''' Loads the stored license contract into modPublic.oSys, works out its status, and returns
    ''' True only when start-up may go on; on False, Load switches to sfError. OK, WarningTimeLimit,
    ''' NoticeUpdate and UnInstalled pass straight through the Select. OverTimeLimit also passes but
    ''' is rejected further down. Any other result opens the license dialog. Errors, including the
    ''' lock-file check, are rethrown to Load, which shows them and turns backup off.
    ''' </summary>
    Private Function isAuthorized() As Boolean
        Dim resultAuth As contructs.Contruct.AUTH_RESULTS = contructs.Contruct.AUTH_RESULTS.OK
        Dim retVal As Boolean
        Dim verAuth As contructs.Contruct.AUTH_FILE_VERSION = contructs.Contruct.AUTH_FILE_VERSION.NotExist
        Dim tCls As utils.transCharCtrl
        Dim strLicenseID As String = String.Empty
        tCls = Nothing

        Try
            modPublic.IsDebug = modCommon.isDebugFileExists()

            'システムの状態コントラクトインスタンス生成
            modPublic.oSys = New contructs.Contruct

            'システム簡易テーブルよりデータをロードすることを試みる
            verAuth = modPublic.oSys.isGetData(True)
            ' A file version of Current or Old counts as loaded data. NotExist means no contract
            ' has been saved yet and returns False at once. Any other version is forced to
            ' NotAuthorized, so the license dialog opens.
            If verAuth = contructs.Contruct.AUTH_FILE_VERSION.Current Or verAuth = contructs.Contruct.AUTH_FILE_VERSION.Old Then
                'データを正常にロードできたら認証
                resultAuth = modPublic.oSys.getAuthorizedStatus(verAuth)
            Else
                'データを正常にロードできなかった時＝初回起動時のみの場合はデータがなくNotExist状態
                'そのためコントラクトデータがない場合は認証NGとする
                '認証結果がNGである場合は認証の画面に移行させる
                If verAuth = contructs.Contruct.AUTH_FILE_VERSION.NotExist Then Return False
                resultAuth = contructs.Contruct.AUTH_RESULTS.NotAuthorized
            End If

            Select Case resultAuth
                Case contructs.Contruct.AUTH_RESULTS.OK
                    'OK
                Case contructs.Contruct.AUTH_RESULTS.WarningTimeLimit
                Case contructs.Contruct.AUTH_RESULTS.OverTimeLimit, _
                   contructs.Contruct.AUTH_RESULTS.NoticeUpdate
                Case contructs.Contruct.AUTH_RESULTS.UnInstalled
                ' Only statuses not listed in the cases above reach the license dialog. The splash
                ' is closed first so it cannot sit over the modal dialog.
                Case Else

                    'NG 警告およびライセンス入力画面を表示
                    'ライセンス入力処理
                    Using fLicense As New frmLicense
                        fLicense.AuthResultType = resultAuth

                        'スプラッシュの終了
                        If modPublic.fSplash IsNot Nothing Then
                            Try
                                modPublic.fSplash.Close()
                                ' DestroyObject's return value is stored back into the shared
                                ' field; Load later tests fSplash for Nothing and recreates the
                                ' splash if this path removed it.
                                modPublic.fSplash = DirectCast(modCommon.DestroyObject(modPublic.fSplash), frmSplash)
                            Catch ex As Exception

                            End Try
                        End If

                        fLicense.ShowDialog()

                        ' The dialog writes its outcome back into AuthResultType. Anything but OK,
                        ' or a failure to save or reload afterwards, returns False.
                        If fLicense.AuthResultType = contructs.Contruct.AUTH_RESULTS.OK Then
                            If modPublic.oSys.isSetData() Then
                                '認証成功
                                modPublic.oSys.saveToTable()
                            Else
                                Return False
                            End If

                            'ライセンス画面でライセンスが通った場合は情報を再読込する（ライセンス期間を再設定する必要があるため）
                            If modPublic.oSys IsNot Nothing Then
                                modPublic.oSys = Nothing
                            End If
                            modPublic.oSys = New contructs.Contruct
                            'データのロードを行う


                            If modPublic.oSys.isGetData(True) = contructs.Contruct.AUTH_FILE_VERSION.Current Then
                                resultAuth = modPublic.oSys.getAuthorizedStatus(verAuth)
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End Using

            End Select

            '上限日を超えている場合の処理
            '上限日を超えている場合は直接起動はできない
            If resultAuth = contructs.Contruct.AUTH_RESULTS.OverTimeLimit Then
                Try
                    strLicenseID = modPublic.oSys.getUserLicenseID()
                Catch ex As Exception
                End Try

                Select Case modPublic.oSys.getTrialDiv()
                    Case contructs.Contruct.TRIAL_DIV.FreeTrial '無料お試し版の場合
                    Case contructs.Contruct.TRIAL_DIV.RegisteredTrial
                        'イメージ確認後に終了しても本登録に進んでもらわないとおかしいので
                        '訪問後案内の画面で終わらせる
                        Using fGuide As New frmAlertFinishedTrial()
                            fGuide.ShowDialog()
                        End Using
                    Case contructs.Contruct.TRIAL_DIV.AdditionalTrial
                        '期間を超過した旨のメッセージを表示し、アプリケーション終了
                        'focusシステムは開始しない
                        Using fGuide As New frmAlertFinishedTrialAddition()
                            fGuide.ShowDialog()
                        End Using
                    Case Else

                        Using fOvertime As New frmOvertime()
                            ' The result of getLimitedDate is cast to DateTime and cut to its date
                            ' part, so the notice gets a day without a time.
                            fOvertime.TimeLimit = CType(modPublic.oSys.getLimitedDate(), DateTime).Date
                            fOvertime.ShowDialog()
                        End Using
                End Select

                Return False
            End If

            'バックアップの前に認証状態保存の実行をしておくこと
            If modPublic.oSys.isSetData() = False Then Return False
            'バックアップ処理
            modPublic.oSys.backup()


            'ロックファイルチェック
            If System.IO.File.Exists(modCommon.getLockFilePath) Then
                'ロック状態にあってアクティベーションを通していない場合
                Throw New et7Exception( _
                    et7Exception.ERROR_DIV.Critical, _
                    357, _
                    True, _
                    "システムがロックされています。下記IDを控えたうえ、西北出版株式会社までご連絡ください。" & vbCrLf & "[" & modPublic.oSys.getUserLicenseID & "-" & modPublic.oSys.getUserPassword & "]" _
                    , MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
            End If
            
            retVal = True

        Catch e2 As et7Exception
            'これ以上システムを進める必要は無いのでフォームは閉じる
            Throw e2
        Catch ex As Exception
            'これ以上システムを進める必要は無いのでフォームは閉じる
            Throw ex
        End Try

        Return retVal
    End Function
#End Region

#Region "スタートアップ起動フォームタイプの切り替え処理"
    ''' <summary>
    ''' Chooses the start mode from the SecurityInfo entry StudentOnly. The text "1" gives sfChild;
    ''' any other value, or a missing key, gives sfParent. A missing key is added as "0", so later
    ''' readers of SecurityInfo find it present.
    ''' </summary>
    Private Function getStartUpForm() As modConst.STARTUP_FORM

        Try

            If modPublic.oSys.SecurityInfo.ContainsKey("StudentOnly") = True Then
                If modPublic.oSys.SecurityInfo("StudentOnly").ToString() = "1" Then Return modConst.STARTUP_FORM.sfChild
            Else
                modPublic.oSys.SecurityInfo.Add("StudentOnly", "0")
            End If

            Return modConst.STARTUP_FORM.sfParent
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "フォームイベント"
    '主に初期設定完了後のシステム制御に伴うイベント
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim fi As System.IO.FileInfo = Nothing

        Try
            If vIsLoadCancel = True Then Exit Sub

            ' Shutdown runs in a fixed order: release the shared automation object and end its
            ' process, close the database, stop the print agent, back up, delete temporary files,
            ' run the rebuild tool, and dispose the log. The log goes last so every earlier step
            ' can still write to it. Each step catches its own errors, so one failure does not
            ' stop the rest.
            modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "focus 終了処理を開始します。")

            '印刷エージェントに終了を通達
            'アプリケーション自身にて起動した状態で記録
            'また、アクロバットは共用となる
            '終了処理の際に双方を終了とする

            Try
                modPublic.AcrobatStandardObject = modCommon.DestroyObject(modPublic.AcrobatStandardObject)
                modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "AcrobatStandardオブジェクトを削除しました。")
            Catch ex As Exception
                '特にすることなし
            End Try
            Try
                modCommon.QuitProcess("Acrobat", True)
                modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "Acrobatプロセスが終了しました。")
            Catch ex As Exception
                '特にすることなし
            End Try

            ' The shared connection is closed and disposed before the backup and rebuild steps, so
            ' this application holds no open connection while they run. conn is set to Nothing so
            ' no later code reuses it.
            If modPublic.conn IsNot Nothing Then
                If modPublic.conn.State <> ConnectionState.Closed Then
                    Try
                        'データベースを閉じる
                        modPublic.conn.Close()
                    Catch ex As Exception
                        '何もしない
                    End Try
                End If
                modPublic.conn.Dispose()
                modPublic.conn = Nothing
                modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "データベースを切断しました。")
            End If

            Try
                '印刷エージェントへ終了通知
                QuitPrintAgent()
            Catch ex As Exception

            End Try

            '起動中にアンインストールしている場合にバックアップを動かすとフォルダを作ってしまうため制限をかける必要がある
            If modPublic.IsUnInstalled = False Then

                If vIsEnableBackup = True Then
                    Try
                        ' rotateBackup runs only after Backup returns, because an exception from
                        ' Backup jumps straight to the handlers below.
                        modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "データベースのバックアップを行います。")
                        '閉じる前にバックアップ
                        utils.mdbUtilItem.Backup()
                        'ローテーション処理
                        utils.mdbUtilItem.rotateBackup(5)
                        modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "データベースのバックアップが完了しました。")
                    Catch ex2 As et7Exception
                        'ダイアログで表示
                        ex2.showMessage()
                    Catch ex As Exception
                        modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 232, False _
                        , "データベースファイルのバックアップ中にエラーが発生しました。" _
                        , MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
                    End Try
                End If
            End If

            '一時ファイルの削除
            modCommon.deleteTemporaryFiles(True)

            If modPublic.IsUnInstalled = False Then
                '上記バックアップ作業の後（ダメになったデータが複製されないように)データの整理
                Try
                    '.exeを起動の場合はフルパスを指定しないと起動できないケースがある    
                    modCommon.StartProcess( _
                          System.Windows.Forms.Application.StartupPath & "\e7c\e7c.exe" _
                        , String.Empty _
                        , True _
                        , False _
                    )

                    modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "データベースの再構築が完了しました。")
                Catch ex2 As et7Exception
                    'ダイアログで表示
                    ex2.showMessage()
                    'ログは残した上で終了
                Catch ex As Exception
                    modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 233, False _
                    , "データベースの最適化中にエラーが発生しました。" _
                    , MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
                End Try
            End If

            ' The log is disposed and set to Nothing, so nothing after this point may write to it.
            Try
                modPublic.oLog.Dispose()
                modPublic.oLog = Nothing
            Catch ex As Exception

            End Try

        Catch ex As Exception
            '終了時の例外処理なのでなにも通知する必要なし
        End Try
    End Sub
#End Region

#Region "初期処理向けロジック"
    ''' <summary>
    ''' Runs the whole start-up in order: splash, log, license check, database connection, path
    ''' updates, path checks, then the menu loop. Whatever happens, the Finally block clears oSys,
    ''' closes the splash and closes this form. That close raises FormClosing, so leaving the menu
    ''' loop ends the application's main form.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '以前のフォームには最前面表示|しない が設定されていたがフォーカスを持ったときに背面に入るため
        '明示的にフォーカス設定している

        '起動チェック　二重起動不可
        Try
            If vIsLoadCancel = True Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        'フォームの非表示化
        Try
            ' Moves the form to the bottom-right corner of the primary screen's working area. For
            ' example, a 1920x1040 working area and a 300x200 form give Left 1620 and Top 840.
            Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
            Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
            modPublic.IsDebug = modCommon.isDebugFileExists()
        Catch ex As Exception

        End Try

        'スプラッシュの表示
        Try
            ' The splash is shown before the slow steps, and DoEvents lets it paint. IncrementBar
            ' is called after each later stage to advance its progress.
            modPublic.fSplash = New frmSplash
            modPublic.fSplash.Show()
            Application.DoEvents()
        Catch ex As Exception

        End Try

        '残存する一時ファイルを全て削除(一応安全策）
        Try
            modCommon.deleteTemporaryFiles(True)
            modPublic.fSplash.IncrementBar()
        Catch ex As Exception

        End Try


        '初期にログオブジェクト使用(もし大量にログが吐かれる場合はシステムの再割り当てが行われるのでコンストラクタで必りオブジェクトを生成するべき）
        Try
            'focusログファイルパス
            modPublic.oLog = New utils.logCtrl(String.Concat(modCommon.getWindowsDrive(), "\focus\log"), "focus-YYYY-MM-DD-HH-MI-SS.log")
            modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "focusを起動します。")
            Application.DoEvents()

            'エラー（ワーニング）表示オブジェクト
            modPublic.oMsg = New et7Exception
            Application.DoEvents()
            '認証システムをコール
            ' isAuthorized はライセンス認証の処理とコントラクト関連の処理を行う
            If isAuthorized() Then
                modPublic.StartUpType = getStartUpForm()
            Else
                modPublic.StartUpType = modConst.STARTUP_FORM.sfError
            End If

            'スプラッシュの表示
            If modPublic.fSplash Is Nothing Then
                modPublic.fSplash = New frmSplash
                modPublic.fSplash.Show()
                Application.DoEvents()
            End If
            modPublic.fSplash.IncrementBar()

            ' Everything below needs a valid license. With sfError, control goes straight to
            ' Finally and the form closes.
            If modPublic.StartUpType <> modConst.STARTUP_FORM.sfError Then

                '一時ファイルの参照コレクション初期化
                modPublic.tmpFiles = New Collections.ArrayList

                '認証状態を保存
                'すぐに保存することでロック処理を行っている場合にアンロックコードを打ち込めばロックが解除され起動することができる
                modPublic.oSys.saveToTable()
                'スプラッシュの表示
                modPublic.fSplash.IncrementBar()

                'データベースへの接続処理
                Connect()
                'スプラッシュの表示
                modPublic.fSplash.IncrementBar()

                'パス変更があったか？
                Dim IsChanged As Boolean = isResetPublicPath()
                Application.DoEvents()

                'データファイルパス
                modPublic.LsdtPath = config.clsConfig.getLsdtPath(modPublic.conn)
                modPublic.MaterialPath = config.clsConfig.getEtrMaterialPath(modPublic.conn)
                Application.DoEvents()

                If IsChanged = True Then
                    '書き換えがあった場合にその旨をログに残す
                    config.movelog.Write(modPublic.LsdtPath, modPublic.MaterialPath)
                End If
                'スプラッシュの表示
                modPublic.fSplash.IncrementBar()

                'ここに至る場合はエラーとしない

                'プリントデータへのパス
                Try
                    ' A missing data location only produces a message; start-up continues to the
                    ' menu either way.
                    modCommon.checkExistsAnyFile(modPublic.LsdtPath, "プリントデータ")
                Catch ex As et7Exception
                    'エラーメッセージを表示する必要がある場合にメッセージ表示
                    ex.showMessage()
                Catch ex As Exception
                    modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 375, False _
                    , "データファイルの場所の確認中にエラーが発生しました。" _
                    , MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
                End Try
                Application.DoEvents()

                'Focusマテリアルへのパス
                Try
                    modCommon.checkExistsAnyFile(modPublic.MaterialPath, "focus資料")
                Catch ex As et7Exception
                    'エラーメッセージを表示する必要がある場合にメッセージ表示
                    ex.showMessage()
                Catch ex As Exception
                    modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 375, False _
                    , "データファイルの場所の確認中にエラーが発生しました。" _
                    , MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
                End Try
                'スプラッシュの表示
                modPublic.fSplash.IncrementBar()

                '★★★システムの続行状態に応じた振り分け処理
                vIsEnableBackup = True

                ' The loop repeats while the status is Continual or ResumeBase. In this method
                ' only the student-count check and the child case set a status that ends it;
                ' otherwise the status left after each menu dialog decides whether the loop runs
                ' again.
                While modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.Continual _
                        OrElse modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.ResumeBase

                    'スタートアップタイプによる画面振り分け
                    Select Case modPublic.StartUpType
                        ' Trace for parent mode: the first pass with Continual runs
                        ' restructedStudents. True keeps Continual, opens the menu, and Continue
                        ' While re-tests whatever status the menu left. False sets
                        ' QuitWithConfirm, neither branch below runs, and the loop ends.
                        Case modConst.STARTUP_FORM.sfParent
                            'システムが通常続行の場合は整理を行う
                            '再起動の場合は整理不要
                            If modPublic.SystemContinueStatus <> modConst.SYSTEM_CONTINUE_STATUS.ResumeBase Then
                                If restructedStudents() Then
                                    modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.Continual
                                Else
                                    modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.QuitWithConfirm
                                End If
                            End If
                            Application.DoEvents()
                            '整理が完了したときにのみメニューへ移行
                            If modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.Continual Then
                                Using fmenu As New frmMenu()
                                    'スプラッシュの終了
                                    If modPublic.fSplash IsNot Nothing Then
                                        modPublic.fSplash.Close()
                                        modPublic.fSplash = DirectCast(modCommon.DestroyObject(modPublic.fSplash), frmSplash)
                                    End If

                                    ' The main form stays hidden while the menu is modal. Continue
                                    ' While leaves the Using block, so the menu is disposed before
                                    ' the loop condition is checked again.
                                    Me.Hide()
                                    fmenu.ShowDialog()
                                    Continue While
                                End Using
                            End If

                            '再起動である場合は以下のコードを実行
                            If modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.ResumeBase Then
                                ' On ResumeBase, any previous wait form is destroyed and a new one
                                ' is shown in waitForFormShow mode before the menu opens again.
                                modCommon.DestroyObject(modPublic.fWait)
                                modPublic.fWait = New frmWait
                                modPublic.fWait.ShowMode = frmWait.SHOW_MODE.waitForFormShow
                                modPublic.fWait.Show()

                                Using fmenu As New frmMenu()
                                    fmenu.ShowDialog()
                                End Using
                            End If
                        Case Else
                            'スプラッシュの終了
                            If modPublic.fSplash IsNot Nothing Then
                                modPublic.fSplash.Close()
                                modPublic.fSplash = DirectCast(modCommon.DestroyObject(modPublic.fSplash), frmSplash)
                            End If
                            ' The program has no child-mode screen to show, so the start ends here.
                            modPublic.SystemContinueStatus = modConst.SYSTEM_CONTINUE_STATUS.QuitNotConfirm
                    End Select

                End While
            End If

        Catch ex As et7Exception
            ex.showMessage()
            'バックアップが実行されないようにする
            vIsEnableBackup = False
            'スプラッシュの閉じは無条件に行わせる
        Catch ex As Exception
            MessageBox.Show("起動中にグローバルエラーが発生しました。" & vbCrLf _
            & ex.Message, modCommon.getAplTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            'バックアップが実行されないようにする
            vIsEnableBackup = False
        Finally
            'メイン変数クリア
            modPublic.oSys = Nothing
            'セカンダリ変数クリア
            'DBは閉じない

            'スプラッシュの終了
            Try
                If modPublic.fSplash IsNot Nothing Then
                    modPublic.fSplash.Close()
                    modPublic.fSplash = DirectCast(modCommon.DestroyObject(modPublic.fSplash), frmSplash)
                End If
            Catch ex As Exception

            End Try

            'フォームを閉じる
            Try
                ' Closing here raises FormClosing, which performs all shutdown work.
                Me.Close()
            Catch ex As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Applies a pending path-change file, focusPath.cfg in the application folder, to the database
    ''' settings, then deletes the file so the change applies once. Returns False only when the file
    ''' is absent. If the file exists, True is returned even when reading stops on an error.
    ''' </summary>
    Private Function isResetPublicPath() As Boolean
        'マスタデータのファイルバス記録ファイルの読み込み
        Dim c As IO.StreamReader = Nothing
        Dim s As String = String.Empty

        Try
            '授業データパス及び、アップロードファイるパスのパス変更をチェック
            If IO.File.Exists(modCommon.getfocusPath() & "\focusPath.cfg") = False Then Return False

            c = New IO.StreamReader(modCommon.getfocusPath() & "\focusPath.cfg", System.Text.Encoding.GetEncoding("Shift_JIS"))
            s = c.ReadLine
            ' In VB a Nothing string compares equal to String.Empty, so the loop stops both at end
            ' of file and at the first blank line.
            While s <> String.Empty
                ' Each key is matched anywhere in the line, and every occurrence of the key text
                ' is removed. For example, the line lsdt=D:\data stores D:\data as the LsdtPath
                ' setting. A line holding both keys is tried against both.
                If s.IndexOf("lsdt=") >= 0 Then
                    config.clsConfig.setLsdtPath(modPublic.conn, s.Replace("lsdt=", String.Empty))
                End If
                If s.IndexOf("materials=") >= 0 Then
                    config.clsConfig.setEtrMaterialPath(modPublic.conn, s.Replace("materials=", String.Empty))
                End If
                s = c.ReadLine
            End While
        Catch iex As Exception
            'パス記録ファイルの読み込み時にエラー発生しても
        Finally
            If c IsNot Nothing Then
                Try
                    c.Close()
                Catch iex As Exception
                End Try
                c.Dispose()
                c = Nothing
            End If
        End Try

        Try
            ' The file is deleted even if reading failed, so a partly applied change is not
            ' retried on the next start.
            System.IO.File.Delete(modCommon.getfocusPath() & "\focusPath.cfg")
        Catch ex As Exception
            '特にすることなし
        End Try

        Return True
    End Function

#Region "Connect() に関連するサブルーチン"
    ''' <summary>
    ''' Opens the default database, reads a target path from its m_config row and reconnects. Parent
    ''' mode uses mdb_path and stays on the default file when that is empty. Child mode uses
    ''' master_path and always reconnects, then follows that database's own mdb_path when it is a
    ''' network path. A failed reconnect falls back to the default file in parent mode but only
    ''' reports an error in child mode. A missing m_config row shows a message and keeps the default
    ''' connection.
    ''' </summary>
    Private Sub Connect()
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing

        '' modPublic.db_path : 現在接続しているパス
        '' dbName : databaseファイルのパス
        Dim dbName As String = String.Empty
        Dim dbPathChild As String = String.Empty
        Dim msg As String = String.Empty

        Try

            'エラーの場合起動は全てキャンセル
            If modPublic.StartUpType = modConst.STARTUP_FORM.sfError Then Exit Sub

            modPublic.db_path = modCommon.getDefaultMdbPath()

            modPublic.conn = modDB.ConnectToMDB(modPublic.conn, modPublic.db_path)

            ' The theme is read from the default database here and read again after a successful
            ' reconnect, so it follows the database finally in use.
            modPublic.oTheme = utils.themeItem.getThemeInfo(modPublic.conn)

            cmd = modPublic.conn.CreateCommand()

            cmd.CommandText = "SELECT master_path,mdb_path FROM m_config"
            dr = cmd.ExecuteReader()

            ' Only the first m_config row is read.
            If dr.Read Then
                If modPublic.StartUpType = modConst.STARTUP_FORM.sfParent Then
                    dbName = getDataFromDataReader(dr, "mdb_path", True, String.Empty)
                Else
                    dbName = getDataFromDataReader(dr, "master_path", True, String.Empty)
                End If

                '' DBパス情報がからでないなら再接続
                If dbName <> String.Empty OrElse modPublic.StartUpType = modConst.STARTUP_FORM.sfChild Then
                    ' The reader and command on the default database are released and the
                    ' connection closed before reconnecting, because the same variables are reused
                    ' for the new connection.
                    modDB.DestroyDB(dr, cmd, Nothing)
                    modDB.DisconnectMDB(modPublic.conn)

                    Try
                        modPublic.conn = modDB.ConnectToMDB(modPublic.conn, dbName)
                        If modPublic.conn IsNot Nothing Then
                            '' 子機起動の場合は、子機のmdb_pathを確認
                            If modPublic.StartUpType = modConst.STARTUP_FORM.sfChild Then
                                cmd = modPublic.conn.CreateCommand()
                                cmd.CommandText = "SELECT mdb_path FROM m_config"
                                dr = cmd.ExecuteReader()

                                If dr.Read Then
                                    dbPathChild = modDB.getDataFromDataReader(dr, "mdb_path", True, String.Empty)
                                    If dbPathChild <> String.Empty Then
                                        'mdb_pathが\\から始まる場合はネットワークモード
                                        If dbPathChild.Substring(0, 2) = "\\" Then
                                            modDB.DestroyDB(dr, cmd, Nothing)
                                            modDB.DisconnectMDB(modPublic.conn)

                                            '上記の切断終了の挙動はすでに確認済み
                                            '名前つなぎ変え作業のため親機mdb_pathをネットワーク上にある論理パスと一致させる作業
                                            '編集後の書き込み作業の前に行っているため、書き込みも正常に行われる
                                            Try
                                                modPublic.conn = modDB.ConnectToMDB(modPublic.conn, dbPathChild)
                                                ' dbName changes only when the network connect
                                                ' succeeds, so db_path records the file actually in
                                                ' use. On failure, the catch reconnects to the
                                                ' master_path database.
                                                dbName = dbPathChild
                                            Catch ex As Exception
                                                msg = "親機のネットワークモード接続先へ接続ができませんでした。" & vbCrLf
                                                msg += "緊急的にデフォルトmdbへ接続します。" & vbCrLf
                                                msg += "下記ファイルが存在するか確認してください。" & vbCrLf
                                                '*** 下記ファイルとはデータベース.mdbへのフルパス ***
                                                'jpgなどのフルパス情報をmdbから取得するときに備え
                                                '全てのmdb_pathのうちmdbファイルへのパスはすべて\\などの論理パス or ドライブがマップされている前提
                                                msg += "[" & dbPathChild & "]"

                                                modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 106, False _
                                                , msg _
                                                , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                                                modPublic.conn = modDB.ConnectToMDB(modPublic.conn, dbName)
                                            End Try
                                        Else
                                            '子機起動の場合は子機のmdb_pathがローカルパスである旨をエラー表示する
                                            '緊急的にデフォルトmdbへ接続
                                            msg = "親機のネットワークモード接続先がローカルパスを示しています。" & vbCrLf
                                            msg += "[" & dbPathChild & "]" & vbCrLf
                                            msg += "子機（生徒採点モード）ではローカスパスへの接続はできません。" & vbCrLf & vbCrLf
                                            msg += "親機（通常モード）の[システム管理][その他の設定]画面にある[ネットワークモード][ネットワーク接続先データベース]の欄をご確認ください。"

                                            modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 105, False _
                                            , msg _
                                            , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)

                                        End If

                                    End If
                                End If

                            End If

                            modPublic.db_path = dbName
                            '一旦テーマをクリア
                            modPublic.oTheme = Nothing
                            modPublic.oTheme = utils.themeItem.getThemeInfo(modPublic.conn)
                        End If

                    Catch eex As et7Exception
                        If modPublic.StartUpType = modConst.STARTUP_FORM.sfParent Then
                            eex.showMessage(et7Exception.ERROR_DIV.Warning, 20, False _
                            , "[" & dbName & "]へ接続できませんでした。デフォルトのmdbを利用します。" _
                            , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                            modPublic.conn = modDB.ConnectToMDB(modPublic.conn, modCommon.getDefaultMdbPath())
                        Else
                            eex.showMessage(et7Exception.ERROR_DIV.Critical, 21, False _
                            , "親機のデータベースが見つかりません。親機データベースの場所を確認してください。" _
                            , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                        End If
                    Catch ex As Exception
                        If modPublic.StartUpType = modConst.STARTUP_FORM.sfParent Then
                            modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Warning, 20, False _
                            , "[" & dbName & "]へ接続できませんでした。デフォルトのmdbを利用します。" _
                            , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                            modPublic.conn = modDB.ConnectToMDB(modPublic.conn, modCommon.getDefaultMdbPath())
                        Else
                            modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 21, False _
                            , "親機のデータベースが見つかりません。親機データベースの場所を確認してください。" _
                            , MessageBoxIcon.Warning, MessageBoxButtons.OK, ex)
                        End If
                    End Try

                End If

            Else
                ' With no m_config row, the default connection is kept and Load goes on with it
                ' after the message.
                modPublic.oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 19, False _
                , "環境設定データが存在しません。「システム設定」画面で環境設定データを再登録してください。" _
                , MessageBoxIcon.Warning, MessageBoxButtons.OK, Nothing)
                Exit Sub
            End If

        Catch eex As et7Exception
            Throw eex
        Catch ex As Exception
            Throw New et7Exception( _
                et7Exception.ERROR_DIV.Critical, _
                22, _
                False, _
                "データベースへの接続中にエラーが発生しました。" & vbCrLf & ex.Message _
                , MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing _
            )
        Finally
            modDB.DestroyDB(dr, cmd, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False only when the student count is over the license limit and the trimming dialog
    ''' reports that it cannot continue; Load then sets QuitWithConfirm. No limit (isLimitedStudent
    ''' 0), or a database other than the default file, returns True without counting. Example: a
    ''' limit of 30 and 35 stored students opens frmDeleteStudents with LimitedCount 30.
    ''' </summary>
    Private Function restructedStudents() As Boolean
        Dim cnt As Integer = 0

        Try
            modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "データベースに登録されている人数を確認します。")
            If CType(modPublic.oSys.ContructInfo("isLimitedStudent"), Integer) = 0 Then
                modPublic.oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "確認処理が終了しました。")
                Return True
            End If

            '接続されているデータベースがデフォルトのものでなければチェックは行わない
            If modPublic.conn.DataSource <> modCommon.getDefaultMdbPath() Then Return True

            cnt = students.studentCtrl.getStudentCount(modPublic.conn)

            'パラメータの生徒分を超えてる場合は整理画面を表示して削除する
            If cnt > modPublic.oSys.getLimitedStudentCount() Then

                Using fDeleteStudents As New frmDeleteStudents
                    fDeleteStudents.LimitedCount = modPublic.oSys.getLimitedStudentCount()
                    fDeleteStudents.ShowDialog()
                    If fDeleteStudents.IsContinuable = False Then Return False
                End Using
            End If
            Return True

        Catch ex2 As et7Exception
            Throw ex2
        Catch ex As Exception
            Throw New et7Exception( _
                  et7Exception.ERROR_DIV.Critical, _
                  277, _
                  False, _
                  "生徒情報を整理する際、エラーが発生しました。", _
                  MessageBoxIcon.Error, _
                  MessageBoxButtons.OK, _
                  ex _
              )
        End Try
    End Function

    ''' <summary>
    ''' Returns up to pCnt unq_code values from t_student, highest first. With fewer rows the list
    ''' is shorter, and a pCnt of 0 or less gives an empty list. Example: codes 1 to 5 with pCnt 3
    ''' give 5, 4, 3.
    ''' </summary>
    Private Function getOverUnqNo(ByVal pCnt As Integer) As Collections.ArrayList
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim i As Integer = 0
        Dim rtn As Collections.ArrayList = Nothing

        Try

            cmd = modPublic.conn.CreateCommand()
            cmd.CommandText = "SELECT unq_code FROM t_student ORDER BY unq_code DESC "
            dr = cmd.ExecuteReader()

            rtn = New Collections.ArrayList()

            While i < pCnt
                If dr.Read() Then
                    rtn.Add(modDB.getDataFromDataReader(dr, "unq_code", False, 0L))
                    i += 1
                Else
                    Exit While
                End If
            End While

            Return rtn
        Catch ex2 As et7Exception
            Throw ex2
        Catch ex As Exception
            Throw New et7Exception( _
                  et7Exception.ERROR_DIV.Critical, _
                  277, _
                  False, _
                  "生徒情報を整理する際、エラーが発生しました。", _
                  MessageBoxIcon.Error, _
                  MessageBoxButtons.OK, _
                  ex _
              )
        Finally
            ' The reader and command are released on every path, including after an exception.
            modDB.DestroyDB(dr, cmd, Nothing)
        End Try

    End Function

#End Region


#End Region

#Region "自身のアプリケーション終了処理"
    ''' <summary>
    ''' Runs on idle events once the message loop starts. For a duplicate instance it closes the
    ''' form, and the Load and FormClosing handlers see vIsLoadCancel and do nothing.
    ''' </summary>
    Private Sub OnIdle(ByVal sender As Object, ByVal e As System.EventArgs)
        '自身のアプリケーションを閉じる命令
        Try
            If vIsLoadCancel = True Then
                Me.Close()
            End If
        Catch ex As Exception
            '起動しない旨にないので何もしない
        End Try
    End Sub
#End Region

#Region "印刷エージェント制御処理"
    ''' <summary>
    ''' Asks the print agent to quit by sending the one-character string Q to the agent's window
    ''' through WM_COPYDATA. If no window with that title is found, the e7w process is ended by name
    ''' instead. Errors are ignored because this runs during shutdown.
    ''' </summary>
    Private Sub QuitPrintAgent()
        Dim ret As Integer = 0
        Dim hwnd As Integer = 0
        Try

            hwnd = FindWindow(Nothing, "focus 印刷エージェント")
            If hwnd = 0 Then
                '存在しない場合強制的に終了
                modCommon.QuitProcess("e7w", False)
                Exit Sub
            End If
            Dim b As Byte() = System.Text.Encoding.Default.GetBytes("Q")

            Dim len As Integer = b.Length

            Dim s_data As COPYDATASTRUCT
            s_data.dwData = 0
            s_data.lpData = "Q"
            ' cbData counts the encoded bytes plus one for the terminating null. "Q" encodes to
            ' one byte, so cbData is 2.
            s_data.cbData = len + 1
            ' SendMessage returns only after the agent's window has handled the message. Its
            ' return value is stored in ret and not examined.
            ret = SendMessage(hwnd, WM_COPYDATA, 0&, s_data)
        Catch ex As Exception
            'なにもしない
        End Try
    End Sub
#End Region

End Class
