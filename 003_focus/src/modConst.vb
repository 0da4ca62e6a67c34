''' <summary>
''' Holds the program-wide constants and enumerations that other code reads by name. They cover
''' display texts, folder and file names relative to a base directory, database connection text,
''' helper executable paths, list colors, reserved codes meaning "all", "other" or "none", and
''' pieces of registration queries. Nothing here runs or keeps state: every member is a Const or an
''' Enum, so a changed value takes effect only after rebuilding the code that references it. Many
''' values repeat the same literal text instead of being built from one another, so related
''' constants must be edited together.
''' </summary>
Module modConst

#Region "コンストレーション（定数）"
    Public Const APL_TITLE As String = "フォーカス"

    'Debugモードファイル（配置ディレクトリを全てカレント   DataConfigの設定を無視）
    Public Const DEBUG_MODE_FILE_NAME As String = "focus.debug"

    'Excel利用
    Public Const USING_EXCEL As Boolean = False

    ''' <summary>
    ''' The three limit dates are kept as zero-padded year/month/day text rather than Date values,
    ''' so any parse or text comparison depends on keeping exactly that layout.
    ''' </summary>
    Public Const LIMIT_DATE As String = "2015/03/31"            '無制限に有効な期限
    Public Const INITIAL_LIMIT_DATE As String = "2000/01/01"    '無制限に有効な初期値期限
    Public Const LIMIT_TRIAL_DATE As String = "2011/04/10"      'Trial無効の期限

    ''' <summary>
    ''' A Const switch: flipping it changes behaviour only after a rebuild, because the value is
    ''' compiled into every place that reads it.
    ''' </summary>
    Public Const ALLOW_ONLINE_REGIST As Boolean = False          'オンライン登録
    ''' <summary>
    ''' Alert thresholds are negative day counts. Of the three, the trial window is the widest (10
    ''' days), the free version the narrowest (5) and the standard one sits between (7).
    ''' </summary>
    Public Const WARNING_ALERT_DAYS As Integer = -7             '警告を表す残数日
    Public Const WARNING_ALERT_TRIAL_DAYS As Integer = -10      'Trialの場合の警告を表す残数日
    Public Const WARNING_ALERT_FREE_DAYS As Integer = -5        'Free版の場合の警告を表す残数日

    '--------------------------------------------------------------------
    Public Const QMASTER_DEBUG As Boolean = True
    '--------------------------------------------------------------------

#Region " ファイル、パス関連 "
    ''' <summary>
    ''' Windows directory separator. UNZIP_PATH and the reader install paths below already begin
    ''' with it, while the folder constants embed it in the middle, so those pieces are appended to
    ''' a folder path that has no trailing separator.
    ''' </summary>
    Public Const PATH_SEPARATOR As String = "\"

    ''' <summary>
    ''' File-name pattern wildcard; database queries use QUERY_WILD_CARD instead.
    ''' </summary>
    Public Const WILD_CARD As String = "*"              'ワイルドカード
    Public Const TEMP_FILE_EXT As String = ".tmp"       '作業ファイル拡張子
    Public Const PDF_FILE_EXT As String = ".pdf"        'PDFファイル拡張子

    Public Const PDF_A As String = "A"                  'PDFファイル最後に付く文字
    Public Const PDF_Q As String = "Q"                  'PDFファイル最後尾（問題）

    Public Const BACKUP_EXT As String = "mdbs00"        'バックアップファイル拡張子（通常の）
    Public Const ETR_MATERIAL_FOLDER_PATH As String = "focus資料"
    Public Const ETR_MATERIALS_TOP As String = "EX\focus_materials.html"
    Public Const IEXPLORE_PATH As String = "Internet Explorer\iexplore.exe"
    Public Const ROTATE_BACKUP_TIMES As Integer = 5     '世代管理（メモリを優先）
    Public Const GC_LISTVIEW_ITEM_COUNT As Integer = 1000   'この表示数以上になったら一旦GC呼び出し（1000件以上だとメモリ不足におちいりやすい）

    Public Const LOCK_FILE_NAME As String = "beeps.wav"

    '印刷間隔（最小値）
    Public Const MINIMUM_INTERVAL_READER_DIRECT As Integer = 3
    ''' <summary>
    ''' Of the two minimum print intervals, direct reader printing needs three times the Foxit
    ''' minimum (3 against 1).
    ''' </summary>
    Public Const MINIMUM_INTERVAL_FOXIT As Integer = 1

    'PDFアプリケーションのパス
    Public Const FOXIT_REG_PATH As String = "Applications\Foxit Reader.exe\shell\open\command"
    ''' <summary>
    ''' A document-type key, used as an alternative to the application key above. Both end in
    ''' shell\open\command, the registry key whose default value holds the command line that opens
    ''' the file.
    ''' </summary>
    Public Const FOXIT_REG_PATH2 As String = "FoxitReader.Document\shell\open\command"
    Public Const FOXIT_APP_PATH As String = "\Foxit Software\Foxit Reader\Foxit Reader.exe"
    ''' <summary>
    ''' Reader install locations for 11.0, 10.0 and 9.0. Each starts with a separator, so it is
    ''' appended to a base folder.
    ''' </summary>
    Public Const ACRORD_PATH_11 As String = "\Adobe\Reader 11.0\Reader\AcroRd32.exe"
    Public Const ACRORD_PATH_10 As String = "\Adobe\Reader 10.0\Reader\AcroRd32.exe"
    Public Const ACRORD_PATH_09 As String = "\Adobe\Reader 9.0\Reader\AcroRd32.exe"

    '成績表示
    Public Const RESULT_LEVEL_1 As String = "金"
    Public Const RESULT_LEVEL_2 As String = "銀"
    Public Const RESULT_LEVEL_3 As String = "銅"
    Public Const RESULT_NOT_JUDGE As String = "－"
    Public Const RESULT_NOT_YET As String = "未採点"
    Public Const RESULT_UNIT As String = "枚"

    'ログ
    Public Const LOG_PATH As String = "focus\log"
    ''' <summary>
    ''' The uppercase tokens stand in for year, month, day, hour, minute and second, so this text is
    ''' a pattern for log file names rather than a literal name.
    ''' </summary>
    Public Const LOG_NAME As String = "focus-YYYY-MM-DD-HH-MI-SS.log"

#Region "フォルダパス"
    Public Const LSDT_PATH As String = "fklsdt"
    ''' <summary>
    ''' First-level folder. The second- and third-level paths below repeat its text literally
    ''' instead of being built from it, so renaming it means editing every path that starts with it,
    ''' including LOG_PATH, DEFAULT_DB_PATH and the system file paths.
    ''' </summary>
    Public Const focus_PATH As String = "focus"                       '第一階層
    Public Const SOUNDS_PATH As String = "focus\sounds"               '第二階層
    Public Const IMAGE_PATH As String = "focus\images"                '第二階層
    Public Const DECODED_PATH As String = "focus\tmp"                 '第二階層
    Public Const BACKUP_PATH As String = "focus\backup"               '第二階層
    ''' <summary>
    ''' Third level: BACKUP_PATH's text plus one more folder.
    ''' </summary>
    Public Const ROTATE_BACKUP_PATH As String = "focus\backup\rotate" '第三階層
    ''' <summary>
    ''' Same text as POINT_PDF_FOLDER, and PREFIX_POINT_FILENAME matches PDF_FILE_PREFIX. Each pair
    ''' holds duplicate literals that must change together.
    ''' </summary>
    Public Const LSDT_POINT_FOLDER As String = "fkpo"
    Public Const PREFIX_POINT_FILENAME As String = "fk"
#End Region

#Region "固定ファイル・フォルダ名"
    Public Const UNZIP_PATH As String = "\unzip"

    'ファイル名キーワード
    Public Const RESULT_FILENAME_KEYWORD As String = "成績"
    Public Const MASTER_FILENAME_KEYWORD As String = "小問"
    Public Const FEEDBACK_FILENAME_KEYWORD As String = "復習"
    ''' <summary>
    ''' Unlike the keywords above it, this is a whole file name with its extension.
    ''' </summary>
    Public Const CONFIG_FILENAME_KEYWORD As String = "KTcfg.dat"

    'PDFファイル保存フォルダ
    Public Const POINT_PDF_FOLDER As String = "fkpo"
    'PDFファイル前行
    Public Const PDF_FILE_PREFIX As String = "fk"
#End Region

#End Region

#Region "コンフィグファイル（focusPath.cfg）"
    Public Const DATA_CONFIG_FILE_NAME As String = "focusPath.cfg"
    ''' <summary>
    ''' Each key includes its "=". For a line of the form key=value, dropping the first 5 characters
    ''' for "lsdt=" or 10 for "materials=" leaves just the value.
    ''' </summary>
    Public Const DATA_CONFIG_LSDT As String = "lsdt="
    Public Const DATA_CONFIG_MATERIAL As String = "materials="
#End Region

#Region "データベース"
    ''' <summary>
    ''' Relative path inside the focus folder, like the log and system file paths.
    ''' </summary>
    Public Const DEFAULT_DB_PATH As String = "focus\focus-s.mdb"
    Public Const MDB_PASSWD As String = "<MDB_PASSWORD>"
    ''' <summary>
    ''' These two tokens appear word for word inside MDB_CONNECT_PREFIX, so a text replace only
    ''' finds them while both copies stay identical.
    ''' </summary>
    Public Const MDB_REPLACE_PATH As String = "***MDB_PATH***"
    Public Const MDB_REPLACE_PASS As String = "***MDB_PASS***"
    ''' <summary>
    ''' Jet 4.0 OLE DB connection template; the data source and database password slots are the
    ''' placeholder tokens above, not real values.
    ''' </summary>
    Public Const MDB_CONNECT_PREFIX As String = _
        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=***MDB_PATH***;Jet OLEDB:Database Password=***MDB_PASS***"

    ''' <summary>
    ''' SQL LIKE wildcard for queries through the Jet OLE DB provider, which takes % rather than the
    ''' * file pattern.
    ''' </summary>
    Public Const QUERY_WILD_CARD As String = "%"

#End Region

#Region "システムファイル（.Net Framework dll）"
    ''' <summary>
    ''' The same file name in two folders: a working copy under focus and a second copy under
    ''' focus\focusBacks.
    ''' </summary>
    Public Const SYSTEM_FILE_PATH As String = "focus\focus-s.vxd"
    Public Const SYSTEM_FILE_BACKUP_PATH As String = "focus\focusBacks\focus-s.vxd"

    Public Const SYSTEM_DECRYPT_KEY As String = "<SYSTEM_DECRYPT_KEY>"

#End Region

#Region "MacAddress"

    Public Const DEFAULT_MAC_ADDR As String = "00:00:00:00:00:00"

#End Region

#Region "CRYSTAL REPORT"

    ''' <summary>
    ''' One-letter run codes. All six letters differ, so each code identifies exactly one mode.
    ''' </summary>
    Public Const RUN_SYMBOL_STANDARD As String = "V"
    Public Const RUN_SYMBOL_JULIUS As String = "U"
    Public Const RUN_SYMBOL_FREE_TRIAL As String = "F"
    Public Const RUN_SYMBOL_REGISTERED_TRIAL As String = "R"
    Public Const RUN_SYMBOL_ADDITIONAL_TRIAL As String = "A"
    Public Const RUN_SYMBOL_TRIAL_TO_NORMAL As String = "N"

    Public Const CONTRUCT_STUDENT_COUNT As String = "isLimitedStudent"
    Public Const CONTRUCT_DP As String = "DP"
    Public Const CONTRUCT_DJ As String = "DJ"
    Public Const CONTRUCT_DH As String = "DH"

#End Region

#Region "保存レジストリ"
    ''' <summary>
    ''' Base registry key text; GENERAL_REGISTORY_PATH and FORM_REGISTORY_PATH are plain subkey
    ''' names with no separator of their own.
    ''' </summary>
    Public Const USER_REGISTORY_KEY As String = "Software\focus-s\focus"

    '一般
    Public Const GENERAL_REGISTORY_PATH As String = "General"

    Public Const FORM_REGISTORY_PATH As String = "Forms"

#End Region

#Region "メッセージ関連"
    Public Const MSG_NUM_LEFT As String = "<<"
    Public Const MSG_NUM_RIGHT As String = ">>"

    ''' <summary>
    ''' Repeats, as literals, the texts of MSG_SUPPORT_NAME, MSG_TEL, MSG_FAX and MSG_OPEN below, so
    ''' a change to any of them must also be made here.
    ''' </summary>
    Public Const MSG_SUPPORT As String = _
        "見本書房" & ControlChars.CrLf & _
        "　　TEL　 　 03-0000-0000" & ControlChars.CrLf & _
        "　　FAX　 　 03-0000-0001" & ControlChars.CrLf & _
        "    営業時間 平日10:00～18:00（土・日祝祭日除く）"

    Public Const MSG_TEL As String = "03-0000-0000"
    Public Const MSG_FAX As String = "03-0000-0001"
    Public Const MSG_SUPPORT_NAME As String = "見本書房"
    Public Const MSG_OPEN As String = "平日10:00～18:00（土・日祝祭日除く）"

#End Region

#Region "色設定"
    ''' <summary>
    ''' Same text as SELECT_ALL_TEXT and GRADE_ALL, but the three are separate constants, so code
    ''' comparing against one does not follow an edit to another.
    ''' </summary>
    Public Const SELECTION_ALL_TEXT As String = "すべて"    '選択リストで「すべて」を表す文字列

    '項目一覧（行全て）＝単一項目
    Public Const ACTIVE_ROW_FORECOLOR As KnownColor = KnownColor.MidnightBlue
    ''' <summary>
    ''' Colors are stored as KnownColor enum values because a Const cannot hold a Color structure;
    ''' Color.FromKnownColor turns one into a Color.
    ''' </summary>
    Public Const ACTIVE_ROW_BACKCOLOR As KnownColor = KnownColor.Orange
    Public Const ACTIVE_ROW_FORECOLOR_SELECTED As KnownColor = KnownColor.Yellow
    ''' <summary>
    ''' MediumBlue is the selected background for the active, template and warning rows, and also
    ''' the normal row background.
    ''' </summary>
    Public Const ACTIVE_ROW_BACKCOLOR_SELECTED As KnownColor = KnownColor.MediumBlue
    ''' <summary>
    ''' LightSkyBlue is the checked background for active, normal and warning rows; template rows
    ''' use DarkSlateBlue instead.
    ''' </summary>
    Public Const ACTIVE_ROW_BACKCOLOR_CHECKED As KnownColor = KnownColor.LightSkyBlue

    '雛形計画の上の行
    Public Const TEMPLATE_PLAN_FORECOLOR As KnownColor = KnownColor.RoyalBlue
    Public Const TEMPLATE_PLAN_BACKCOLOR As KnownColor = KnownColor.Window
    Public Const TEMPLATE_PLAN_FORECOLOR_SELECTED As KnownColor = KnownColor.AliceBlue
    Public Const TEMPLATE_PLAN_BACKCOLOR_SELECTED As KnownColor = KnownColor.MediumBlue
    Public Const TEMPLATE_PLAN_FORECOLOR_CHECKED As KnownColor = KnownColor.AliceBlue
    Public Const TEMPLATE_PLAN_BACKCOLOR_CHECKED As KnownColor = KnownColor.DarkSlateBlue

    '項目一覧最下位層（生徒）＝単一項目
    Public Const NORMAL_ROW_FORECOLOR As KnownColor = KnownColor.White
    Public Const NORMAL_ROW_BACKCOLOR As KnownColor = KnownColor.MediumBlue
    Public Const NORMAL_ROW_BACKCOLOR_CHECKED As KnownColor = KnownColor.LightSkyBlue

    '項目一覧（上位層：採点、生徒問題、項目指定）
    Public Const WARNING_GROUP_FORECOLOR As KnownColor = KnownColor.Red
    Public Const WARNING_GROUP_BACKCOLOR As KnownColor = KnownColor.Window
    Public Const WARNING_GROUP_FORECOLOR_SELECTED As KnownColor = KnownColor.PeachPuff
    Public Const WARNING_GROUP_BACKCOLOR_SELECTED As KnownColor = KnownColor.MediumBlue
    Public Const WARNING_GROUP_BACKCOLOR_CHECKED As KnownColor = KnownColor.LightSkyBlue

    '出題区分設定枠
    Public Const QUESTION_DIV_FORECOLOR As KnownColor = KnownColor.DarkBlue

    Public Const QUESTION_BASIC_BACKCOLOR As KnownColor = KnownColor.MistyRose
    Public Const QUESTION_PRACTICE_ONE_BACKCOLOR As KnownColor = KnownColor.LightCyan
    Public Const QUESTION_PRACTICE_TWO_BACKCOLOR As KnownColor = KnownColor.LightYellow
#End Region

#Region "すべて・nullを表す特殊数値"
    Public Const SELECT_ALL_TEXT As String = "すべて"                           '特定の文字を指さない   PlanListView用

    ''' <summary>
    ''' Reserved plan numbers are zero or below: -1 for all plans, -3 for no plan level, 0 for not
    ''' yet assigned. Since 0 is the Integer default, a plan variable never set reads as NOT_PLAN.
    ''' </summary>
    Public Const ALL_PLAN As Integer = -1                                       '全ての計画を表す予約計画番号
    Public Const ANY_PLAN As Integer = -3                                       '計画レベルを指さないことを表す予約計画番号
    Public Const NOT_PLAN As Integer = 0                                        'まだ計画番号に割り当てられていないことを表す番号
    ''' <summary>
    ''' Same value as UNDEFINED_TEXTBOOK_CODE (-1), so the number alone does not tell which meaning
    ''' applies.
    ''' </summary>
    Public Const GLOBAL_TEXTBOOK_CODE As Integer = -1                           '汎用（科目のみ）の教科書コードを表す番号（単元ではない）

    Public Const FINISH_PLAN_MESSAGE As String = _
            "この計画は終了しました。次の計画を選択してください。"
    Public Const FINISH_SUBJECT_MESSAGE As String = _
            "次の問題を選択してください。"

    '出題グレード　select用
    Public Const GRADE_ALL As String = "すべて"                                 '全てのグレードを表す
    Public Const GRADE_PRI As String = "小学校"
    Public Const GRADE_JUN As String = "中学校"
    Public Const GRADE_HIG As String = "高校"
    Public Const GRADE_PLS As String = "PLUS"                                   '高校、中学校どの高校生でも受けられる問題（おそらく、今後なくなるであろう）

    Public Const NOT_YET_JUDGEMENT As String = "（このプリントはまだ採点されていません）" '点をつけていない採点履歴表示

    ''' <summary>
    ''' 0, like NOT_BY_BATCH and DEFAULT_PLAN_SUBJECT, so an unset Integer already carries this
    ''' meaning.
    ''' </summary>
    Public Const NEW_BATCH_SET_NO As Integer = 0                                'まだセットに配置（ロット）されていない場合の値
    ''' <summary>
    ''' Declared Long while the other plan codes are Integer. Its -1 equals ALL_PLAN, so the two are
    ''' told apart only by where each is used.
    ''' </summary>
    Public Const TEMPLATE_PLAN_CODE As Long = -1                                '生徒の計画投入の場合に表示させない通常計画（雛型）

    Public Const DEFAULT_PLAN_SUBJECT As Integer = 0                            '計画のその他科目のデフォルト値

    Public Const UNDEFINED_LEVEL As Integer = -1                                'レベル未指定
    Public Const UNDEFINED_PLAN_SEQ As Integer = -1                             '通常計画中（研修の終了問題に）に出てくる問題の通常計画中の番号

    '科目
    Public Const UNDEFINED_SUBJECT_CODE As Integer = -1                         'その他の科目を表す予約科目コード
    ''' <summary>
    ''' -2 stands for all and -1 for other; the textbook codes below and GRADE_DIV use the same pair
    ''' of values.
    ''' </summary>
    Public Const ALL_SUBJECT_CODE As Integer = -2                               'すべての科目を表す科目コード（TextBook選択用）
    Public Const UNDEFINED_SUBJECT_NAME As String = "その他"                   'その他の科目を表す予約科目コードに対応する文字列
    Public Const UNDEFINED_SUBJECT_NAME_GROUP As String = "指定しない"          '特に科目を指定しないことを表する科目コード（フォルダ）

    Public Const UNDEFINED_TEXTBOOK_CODE As Integer = -1                        'その他の教科書を表す予約教科書コード
    Public Const UNDEFINED_TEXTBOOK_NAME As String = "その他"                  'その他の教科書を表す予約科目コードに対応する文字列
    Public Const ALL_TEXTBOOK_CODE As Integer = -2                              'すべての科目を表す科目コード（TextBook選択用）

    Public Const NOT_BY_BATCH As Integer = 0                                    'ロット（バッチセット）によらない

    Public Const ALL_RESULT As Integer = -1                                     'すべての成績（ext_score）
    Public Const MULTI_SELECTION As String = "複数の生徒を選んでいます"
    Public Const NOT_SELECTION As String = "生徒は選択されていません"
#End Region

#Region "QMaster-----------------------------------------------------------------------------------------"

#Region "------>installerに代入するための変数"
    'QMaster
    Public Const APL_COMPACTION As String = "e7c\e7c.exe"
    Public Const APL_COMPACTION_TITLE As String = "e7c"
    ''' <summary>
    ''' Of these executable names, the compaction and worker EXECNAME values include .exe, while
    ''' WORKER_EXE and the score, print and preview names do not.
    ''' </summary>
    Public Const APL_COMPACTION_EXECNAME As String = "e7c.exe"

    'Worker（QMasterの機能が閉じれらないため、二つに分けた  10.8.30）
    Public Const WORKER_NAME As String = "e7w\e7w.exe"
    Public Const WORKER_EXE As String = "e7w"
    Public Const WORKER_EXECNAME As String = "e7w.exe"
    Public Const WORKER_QUIT_MSG As String = "Q"

    'QMasterが起動するプレビュー
    Public Const APL_SCORE_STANDARD As String = "e7zs\e7zs.exe"
    Public Const APL_SCORE_STANDARD_EXECNAME As String = "e7zs"

    Public Const APL_SCORE_READER As String = "e7zr\e7zr.exe"
    Public Const APL_SCORE_READER_EXECNAME As String = "e7zr"

    Public Const APL_SCORE_FOXIT As String = "e7zf\e7zf.exe"
    Public Const APL_SCORE_FOXIT_EXECNAME As String = "e7zf"

    '印刷、プレビュー
    '印刷
    Public Const PRINT_READER_EXE As String = "e7or\e7or.exe"
    Public Const PRINT_READER_EXECNAME As String = "e7or"

    Public Const PRINT_STANDARD_EXE As String = "e7os\e7os.exe"
    Public Const PRINT_STANDARD_EXECNAME As String = "e7os"

    'プレビュー
    Public Const PREVIEW_READER_EXE As String = "e7vr\e7vr.exe"
    Public Const PREVIEW_READER_EXECNAME As String = "e7vr"

    Public Const PREVIEW_STANDARD_EXE As String = "e7vs\e7vs.exe"
    Public Const PREVIEW_STANDARD_EXECNAME As String = "e7vs"

    Public Const PREVIEW_FOXIT_EXE As String = "e7vf\e7vf.exe"
    Public Const PREVIEW_FOXIT_EXECNAME As String = "e7vf"

#Region "------>QMasterで起動するアプリケーション"  'QMasterが起動する外部アプリケーション
    Public Const APL_ADOBE_READER_EXECNAME As String = "AcroRd32"
    Public Const APL_ACORBAT_STANDARD_EXECNAME As String = "Acrobat"
    Public Const APL_WAIT_WINDOW As String = "e7msg.exe"
    Public Const APL_FOXIT_EXECNAME As String = "Foxit Reader"  '番号つきはどんなバージョンでも可  11.4.14
    ''' <summary>
    ''' Same text as FOXIT_APP_PATH.
    ''' </summary>
    Public Const FOXIT_EXECPATH As String = "\Foxit Software\Foxit Reader\Foxit Reader.exe"

    ''' <summary>
    ''' Paired with QUIT_CONFIRM_INTERVAL: five checks 500 units apart, a span of 2500 units in all.
    ''' </summary>
    Public Const QUIT_CONFIRM_TIMES As Integer = 5  '強制終了した場合は、０.１秒間隔を複数回繰り返す
    Public Const QUIT_CONFIRM_INTERVAL As Integer = 500
#End Region

#Region "------->utility.exe"
    Public Const DATA_MOVE_EXE As String = "utilities\focusMove.exe"
    Public Const DATA_MOVE_EXECNAME As String = "focusMove"
#End Region

#End Region

#End Region

#Region "データ入出力関連"

    'datagridview
    Public Enum IO_FILE_FORMAT
        ''' <summary>
        ''' Csv is 0, the default of an unset enum variable, so an unset format reads as Csv;
        ''' ExcelWorksheet is 1.
        ''' </summary>
        Csv = 0
        ExcelWorksheet
    End Enum

    Public Const COMMA As String = ","

    ''' <summary>
    ''' The four export headers differ only in their data-type word and share the same version
    ''' suffix.
    ''' </summary>
    Public Const EXPORT_PLAN_DATA As String = "focus Export pData ver 1.1"
    Public Const EXPORT_STUDENT_DATA As String = "focus Export sData ver 1.1"
    Public Const EXPORT_RESULT_DATA As String = "focus Export rData ver 1.1"
    Public Const EXPORT_PROGRESS_DATA As String = "focus Export prData ver 1.1"

#End Region

#Region "共通化"
    Public Const PROCESSING_MSG As String = "印刷用ファイルの作成中です。しばらくお待ちください。"
    Public Const FINISHED_MSG As String = "印刷処理を行いました。"
#End Region

#Region "Web登録"
    ''' <summary>
    ''' Query pieces assemble as uri?name=value&amp;name=value, with "?" before the first field, "="
    ''' inside each field and "&amp;" between fields.
    ''' </summary>
    Public Const WEB_QUERY_STRING_START As String = "?"
    Public Const WEB_FIELD_SEPARATOR As String = "&"
    Public Const WEB_DATA_SEPARATOR As String = "="
    Public Const REGIST_INITIAL_URI As String = "http://registration.example/unlock/unlock_key.php"
    Public Const REGIST_CONTINUE_URI As String = "http://registration.example/unlock/usable_period.php"
    'Basic認証ID,PW
    Public Const BASIC_AUTH_ID As String = "<BASIC_AUTH_ID>"
    Public Const BASIC_AUTH_PW As String = "<BASIC_AUTH_PASSWORD>"

#End Region

#End Region

#Region "列挙子"

    ''' <summary>
    ''' Continual is 0, so an unset status means continue; the other four are 1 to 4 in the order
    ''' listed.
    ''' </summary>
    Public Enum SYSTEM_CONTINUE_STATUS
        Continual
        QuitWithConfirm
        QuitNotConfirm
        ResumeBase
        ApplicationRestart
    End Enum

    ''' <summary>
    ''' FormのLoad（呼び出し順）中でエラーになった場合にどのFormを呼び出し元とするかを示す
    ''' </summary>
    ''' <remarks>エラーの場合もっとも上位の起動Formに戻る（主にStudent系、Plan系は終了）</remarks>
    Public Enum STARTUP_FORM
        ''' <summary>
        ''' sfError is 0, so an unset STARTUP_FORM reads as the error case; sfParent is 1 and
        ''' sfChild is 2.
        ''' </summary>
        sfError 'エラーの場合
        sfParent
        sfChild
    End Enum

    Public Enum CORRECT_SELECTION_MODE
        ''' <summary>
        ''' Undefined is set to -1, so Both gets 0 and becomes the default of an unset variable,
        ''' followed by AllStudents at 1 and RoomOnly at 2.
        ''' </summary>
        Undefined = -1
        Both
        AllStudents
        RoomOnly
    End Enum

    Public Enum PRINTING_STATUS
        ''' <summary>
        ''' Running is -1, Queued 0 (the default), TimeOut 1 and OtherException 2.
        ''' </summary>
        Running = -1
        Queued
        TimeOut
        OtherException
    End Enum

    Public Enum GRADE_DIV
        ''' <summary>
        ''' All and Other take the reserved -2 and -1, leaving Primary 0, Junior 1 and High 2.
        ''' </summary>
        All = -2
        Other = -1
        Primary
        Junior
        High
    End Enum

    Public Enum LISTVIEW_TYPE
        ''' <summary>
        ''' Values 0 to 3 in the order subject, division, section, question.
        ''' </summary>
        Subject = 0
        Division
        Section
        Question
    End Enum

    '------------------------------------------------------------------------
    'STEP_LEVEL　
    '------------------------------------------------------------------------
    ''' <summary>
    ''' 問題のレベルを表す。
    ''' </summary>
    ''' <remarks>
    ''' 問題の段階（ステップ）Lessonに出てくる段階（ステップ）Learning, Train1, Train2の問題、すべてを表す
    ''' </remarks>
    Public Enum STEP_LEVEL
        ''' <summary>
        ''' Numbering starts at 1, so Training1 is 2, Training2 is 3, and 0 matches no member.
        ''' </summary>
        Learning = 1
        Training1
        Training2
    End Enum

    '------------------------------------------------------------------------
    'QUESTIONCODE
    '------------------------------------------------------------------------
    ''' <summary>
    ''' 問題から科目の教材、問題レベルを表します
    ''' </summary>

    Public Enum QUESTIONCODE
        ''' <summary>
        ''' The tens digit equals the STEP_LEVEL value: Learning 1 gives 11, Training1 2 gives 21,
        ''' Training2 3 gives 31, that is, level times 10 plus 1.
        ''' </summary>
        Basic = 11
        Training1 = 21
        Training2 = 31
    End Enum

#Region "CRYSTAL REPORT"
    ''' <summary>
    ''' Parent is 0 and so the default, Child is 1, Julius is 2.
    ''' </summary>
    Public Enum CONTRUCTS_MODE
        Parent
        Child
        Julius
    End Enum

    Public Enum CONTRUCT_DP_DETAIL
        ''' <summary>
        ''' None is 0 and Standard 1 here and in the DJ and DH enums, so Standard has the same
        ''' number in all three; only DP goes further, up to Junior6 at 4.
        ''' </summary>
        None
        Standard
        LowOnly
        Junior3
        Junior6
    End Enum
    Public Enum CONTRUCT_DJ_DETAIL
        None
        Standard
    End Enum
    Public Enum CONTRUCT_DH_DETAIL
        None
        Standard
    End Enum

#End Region

#End Region

#Region "物品管理共通"
    Public Enum USING_PROGRAMS
        ''' <summary>
        ''' Reader is 0 and so the default, followed by Standard 1, ReaderDirect 2, Foxit 3 and
        ''' Other 4.
        ''' </summary>
        Reader = 0
        Standard
        ReaderDirect
        Foxit
        Other
    End Enum


    Public Enum WW_STATUS
        ''' <summary>
        ''' MoveToPrevious is 0, so an unset status means going back to the previous form.
        ''' </summary>
        MoveToPrevious  'prevFormへ戻る場合に呼ぶもの（i.e.検索ボタンクリック）
        FinishAll       'すべて終了し、再度はじめからやり直す（確認ダイアログ× 印刷画面で現在のタブから印刷を選択後）
    End Enum

    Public Enum EXCEL_VERSION
        ''' <summary>
        ''' Explicit, non-sequential values: converting an Integer to this enum names a member only
        ''' for 43 or 56, and values such as 0 or 1 match neither.
        ''' </summary>
        to2003 = 43
        from2007 = 56
    End Enum

#End Region

End Module
