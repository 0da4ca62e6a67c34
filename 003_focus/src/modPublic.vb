Imports System.Data.OleDb
Module modPublic
	Public IsDebug As Boolean = False
	Public SystemContinueStatus As modConst.SYSTEM_CONTINUE_STATUS = modConst.SYSTEM_CONTINUE_STATUS.Continual

	''' <summary>
	''' focus起動状態を表す型
	''' </summary>
	''' <remarks></remarks>
	Public StartUpType As modConst.STARTUP_FORM = modConst.STARTUP_FORM.sfError

	''' <summary>
	''' データベース接続オブジェクト
	''' </summary>
	''' <remarks></remarks>
	Public conn As OleDbConnection = Nothing

	''' <summary>
	''' データベースパス
	''' </summary>
	''' <remarks></remarks>
	Public db_path As String = String.Empty

	''' <summary>
	''' システムxml設定ファイルのパス
	''' </summary>
	''' <remarks></remarks>
	Public sys_file_path As String = String.Empty

	''' <summary>
	''' システム設定情報オブジェクト
	''' </summary>
	''' <remarks></remarks>
	Public oSys As contructs.Contruct = Nothing

	''' <summary>
	''' ログ出力の補助オブジェクト
	''' </summary>
	Public oLog As utils.logCtrl = Nothing

	''' <summary>
	''' エラーメッセージボックス表示オブジェクト
	''' </summary>
	Public oMsg As et7Exception = Nothing

	''' <summary>
	''' ログインユーザ情報オブジェクト
	''' </summary>
	Public oUser As users.userInfo = Nothing

	''' <summary>
	''' テーマアイテムオブジェクト
	''' </summary>
	Public oTheme As utils.themeItem = Nothing

	''' <summary>
	''' AcrobatReaderハンドルオブジェクト
	''' </summary>
	''' <remarks></remarks>
	Public AcrobatStandardObject As Object = Nothing

	''' <summary>
	''' スプラッシュウインドウオブジェクト
	''' </summary>
	''' <remarks></remarks>
	Public fSplash As frmSplash = Nothing

	''' <summary>
	''' 処理中削除待ちファイルコレクション
	''' </summary>
	Public tmpFiles As ArrayList = Nothing

	''' <summary>
	''' Acrobat Reader Executable Path
	''' </summary>
	Public AcroRd32Path As String = String.Empty

	''' <summary>
	''' FoxIt Path
	''' </summary>
	Public FoxItPath As String = String.Empty

	''' <summary>
	''' Agent unInstall status
	''' </summary>
	''' <remarks></remarks>
	Public IsUnInstalled As Boolean = False

	''' <summary>
	''' LsDT Path
	''' </summary>
	''' <remarks></remarks>
	Public LsdtPath As String = String.Empty

	''' <summary>
	''' MaterialPath
	''' </summary>
	Public MaterialPath As String = String.Empty

	''' <summary>
	''' debugItems
	''' </summary>
	Public debugItems As ArrayList = Nothing

	''' <summary>
	''' readerWatch
	''' </summary>
	Public readerWatch As utils.readerWatcher = Nothing

	''' <summary>
	''' クリアしたアイテム数をUndo用に保管
	''' </summary>
	Public clearedListViewItems As Integer = 0

	Public fWait As frmWait = Nothing
End Module
