''' <summary>
''' Holds the constants and enumerations shared by the application: its title, run-mode symbols,
''' registry key names, folder and file names, database settings and support contact text. Folder
''' and file names are relative and contain no drive; modCommon puts getWindowsDrive and
''' PATH_SEPARATOR in front of them to build absolute paths. MDB_CONNECT_PREFIX contains the
''' MDB_REPLACE_PATH and MDB_REPLACE_PASS tokens, which must be replaced to get a usable Jet
''' connection string; getMDBconnectionPhrase fills in only the password. MSG_SUPPORT repeats the
''' separate MSG_ values as a single block, so a change to a contact detail has to be made in both
''' places.
''' </summary>
Module modConst
    Public Const APL_TITLE As String = "Focus KT 初期データ作成"
    Public Const SP_NUM As Integer = 0
    Public Const IS_SET_LIMIT_DATE As Boolean = True
    Public Enum CONTRUCTS_MODE
        Parent
        Child
        Julius
    End Enum
    Public Enum CONTRUCT_DP_DETAIL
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

    Public Const PATH_SEPARATOR As String = "\"
    Public Const WILD_CARD As String = "*"
    Public Const TEMP_FILE_EXT As String = ".tmp"
    Public Const XL_COLUMNS As Integer = 2

    Public Const USER_REGISTORY_KEY As String = "Software\focus-s\focus"
    Public Const GENERAL_REGISTORY_PATH As String = "Settings"
    Public Const VALUE_PATH As String = "Value"
    Public Const SYSTEM_FILE_PATH As String = "focus\focus-s.vxd"
    Public Const SYSTEM_DECRYPT_KEY As String = "<DECRYPT_KEY>"
    Public Const DEFAULT_MAC_ADDR As String = "00:00:00:00:00:00"
    ''' <summary>Focus KT標準モード</summary>
    Public Const RUN_SYMBOL_STANDARD As String = "V"
    ''' <summary>Juliusモード</summary>
    Public Const RUN_SYMBOL_JULIUS As String = "U"
    ''' <summary>体験お申し込みモード</summary>
    Public Const RUN_SYMBOL_REGISTERED_TRIAL As String = "R"

    Public Const CONTRUCT_STUDENT_COUNT As String = "isLimitedStudent"
    Public Const CONTRUCT_DP As String = "DP"
    Public Const CONTRUCT_DJ As String = "DJ"
    Public Const CONTRUCT_DH As String = "DH"
    ''' <summary>BOXログディレクトリパス</summary>
    Public Const LOG_PATH As String = "focus\log"
    ''' <summary>BOXログネーム</summary>
    Public Const LOG_NAME As String = "initVxd-YYYY-MM-DD-HH-MI-SS.log"
    Public Const LSDT_PATH As String = "plsdt"
    Public Const veldefen_PATH As String = "focus"
    Public Const DEFAULT_DB_PATH As String = "focus\data\sp\init_key.mdb"
    Public Const MDB_PASSWD As String = "<MDB_PASSWORD>"
    Public Const MDB_REPLACE_PATH As String = "***MDB_PATH***"
    Public Const MDB_REPLACE_PASS As String = "***MDB_PASS***"
    Public Const MDB_CONNECT_PREFIX = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                      "Data Source=***MDB_PATH***;" & _
                                      "Jet OLEDB:Database Password=***MDB_PASS***"
    Public Const QUERY_WILD_CARD As String = "%"

    Public Const MSG_NUM_LEFT = "<<"
    Public Const MSG_NUM_RIGHT = ">>"

    Public Const MSG_SUPPORT As String = _
    "サポート" & vbCrLf & _
    "　　TEL　 　 03-0000-0000" & vbCrLf & _
    "　　FAX　 　 0120-000-000" & vbCrLf & _
    "　　Email 　 support@vendor.example" & vbCrLf & _
    "    営業時間 平日 10:00～18:00"
    Public Const MSG_TEL As String = "03-0000-0000"
    Public Const MSG_FAX As String = "0120-000-000"
    Public Const MSG_MAIL As String = "support@vendor.example"
    Public Const MSG_URL As String = "http://www.vendor.example"
    Public Const MSG_SUPPORT_NAME As String = "サポート"
    Public Const MSG_USER_PAGE As String = "http://www.vendor.example/"
    Public Const MSG_OPEN As String = "平日 10:00～18:00"

    Public Const NOT_BY_BATCH As Integer = 0

    Public Const ALL_RESULT As Integer = -1
End Module
