Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports focus.utils

Namespace contructs

''' <summary>
''' Holds the license data in four key/value tables: user, contract, subject and security.
''' isReadCurData fills them from the decrypted system file, and getCurImage turns them back into
''' text for isSetData. Most other members read these tables to work out permissions, limits and run
''' mode, or compare them with the t_contruct row of another database.
''' </summary>
Public Class Contruct

#Region "定数"
    Public Const ADDITIONAL_TRIAL_LIMIT_DAYS As Integer = 70
    Public Const FREE_TRIAL_LIMIT_DAYS As Integer = 30

    ''' <summary>
    ''' Both labels are joined into the student-limit refusal message in isConnectiveMDB.
    ''' </summary>
    Private Const NON_LIMITED_STUDENTS As String = "無制限"
    Private Const LIMITED_STUDENTS As String = "名限定"

    ''' <summary>
    ''' getDPcontruct, getDJcontruct and getDHcontruct return these labels when the matching
    ''' contract value is above zero, and isConnectiveMDB puts them in its mismatch messages.
    ''' </summary>
    Private Const CONTRUCTED_DP As String = "小"
    Private Const CONTRUCTED_DJ As String = "中"
    Private Const CONTRUCTED_DH As String = "高"
    Private Const CONTRUCTED_KK As String = "漢検"
    Private Const CONTRUCTED_EK As String = "英検"

    ''' <summary>
    ''' These are Integer keys of SubjectInfo. isReadCurData and getNewContruct both store subject
    ''' entries under Integer keys, so lookups must pass these Integer values and not their text.
    ''' </summary>
    Private Const SUBJECT_CODE_KK As Integer = 27
    Private Const SUBJECT_CODE_EK As Integer = 26
    Private Const SUBJECT_CODE_DPLA As Integer = 11
    Private Const SUBJECT_CODE_DPMA As Integer = 12

    ''' <summary>
    ''' updateByFile acts only on lines that start with this prefix, and it compares the prefix
    ''' without regard to case.
    ''' </summary>
    Private Const LIMIT_ITEM As String = "timelimit="

#End Region

#Region "列挙体"
    ''' <summary>
    ''' Of these values, getTimeLimitStatus returns only OK, OverTimeLimit, WarningTimeLimit and
    ''' IllegalOperationForDate. An uninstalled copy is reported by an exception instead.
    ''' </summary>
    Public Enum AUTH_RESULTS
        OK = 0
        NotAuthorized = 1
        IllegalOperationForDate = 4
        OverTimeLimit = 5
        WarningTimeLimit = 6
        NoticeUpdate = 10
        UnInstalled = 11
        NotFileExists = 12
    End Enum

    ''' <summary>
    ''' getDPinfo casts the stored DP integer straight to this enum, so only stored values 0 to 4
    ''' map onto a named member.
    ''' </summary>
    Public Enum CONTRUCT_DP_DETAIL
        None = 0
        Standard = 1
        LowOnly = 2
        Junior3 = 3
        Junior6 = 4
    End Enum

    ''' <summary>
    ''' Selects a section while the decrypted file is parsed. Each bracketed header switches the
    ''' table that the key=value lines after it go into.
    ''' </summary>
    Private Enum OLD_SYSTEM_MODE
        osmLogin = 0
        osmContruct = 1
        osmSubject = 2
        osmSecurity = 3
    End Enum

    ''' <summary>
    ''' isGetData returns Current, IdentifyError or NotExist. It never produces Old.
    ''' </summary>
    Public Enum AUTH_FILE_VERSION
        NotExist = -1
        IdentifyError = 0
        Current = 1
        Old = 2
    End Enum

    Public Enum ONLINE_USABLE_STATUS
        UsablePeriod = 0
        AlreadyFinish = 1
        NotYetStart = 2
        UnknownUser = 3
        UnknowError = 4
    End Enum

    ''' <summary>
    ''' Stored in SecurityInfo under StudentOnly and read back by getRunMode. isConnectiveMDB
    ''' compares it with a database row's student_only, and getSymbol uses it to pick its first
    ''' letter.
    ''' </summary>
    Public Enum RUN_SYMBOL
        ''' <summary>
        ''' 通常動作
        ''' </summary>
        Standard = 0
        ''' <summary>
        ''' 生徒専用動作
        ''' </summary>
        Child = 1
        ''' <summary>
        ''' 自己診断専用動作（1.3超）
        ''' </summary>
        Julius = 2
    End Enum

    ''' <summary>
    ''' Stored in ContructInfo as TrialDiv. getTrialDiv falls back to NotDemo when the key is
    ''' missing. getSymbol turns every value except NotDemo into one letter.
    ''' </summary>
    Public Enum TRIAL_DIV
        NotDemo = 0
        FreeTrial = 1
        RegisteredTrial = 2
        AdditionalTrial = 3
        TrialToNotmal = 4
    End Enum
#End Region

#Region "変数"
    ''' <summary>
    ''' Backing stores for the four tables. Keys are strings in every table except the subject
    ''' table, whose keys are Integer subject codes.
    ''' </summary>
    Private vUserInfo As Collections.Hashtable = Nothing
    Private vContrutInfo As Collections.Hashtable = Nothing
    Private vSubjectInfo As Collections.Hashtable = Nothing
    Private vSecurityInfo As Collections.Hashtable = Nothing
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Each property hands out the table object itself, not a copy, so a caller that adds or
    ''' changes entries changes what isSetData will write next.
    ''' </summary>
    Public Property UserInfo() As Collections.Hashtable
        Get
            UserInfo = vUserInfo
        End Get
        Set(ByVal value As Collections.Hashtable)
            vUserInfo = value
        End Set
    End Property

    Public Property ContructInfo() As Collections.Hashtable
        Get
            ContructInfo = vContrutInfo
        End Get
        Set(ByVal value As Collections.Hashtable)
            vContrutInfo = value
        End Set
    End Property

    Public Property SubjectInfo() As Collections.Hashtable
        Get
            SubjectInfo = vSubjectInfo
        End Get
        Set(ByVal value As Collections.Hashtable)
            vSubjectInfo = value
        End Set
    End Property

    Public Property SecurityInfo() As Collections.Hashtable
        Get
            SecurityInfo = vSecurityInfo
        End Get
        Set(ByVal value As Collections.Hashtable)
            vSecurityInfo = value
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Starts with empty tables so the parsing and factory code can call Add without null checks. A
    ''' new instance holds no license data until the tables are filled.
    ''' </summary>
    Public Sub New()
        UserInfo = New Hashtable
        ContructInfo = New Hashtable
        SubjectInfo = New Hashtable
        SecurityInfo = New Hashtable
    End Sub
#End Region

    ''' <summary>
    ''' 契約情報の読込を行います。
    ''' </summary>
    ''' <param name="pIsRetry">読込に成功しない場合、再試行時ならFalse/初回試行時ならTrueを設定します</param>
    ''' <returns>読込結果（-1:ファイル無し 0:バージョン識別不可 1:現バージョン 2:旧バージョン）</returns>
    Public Function isGetData(Optional ByVal pIsRetry As Boolean = True) As AUTH_FILE_VERSION
        ' Reads the system file in at most two attempts. If the file is missing or cannot be
        ' loaded, recovery copies the backup over it and the method calls itself once with
        ' pIsRetry False. A second failure shows a critical message and returns NotExist or
        ' IdentifyError instead of trying again.
        Dim fiContruct As FileInfo = Nothing

        Try
            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報の確認を行います。")
            fiContruct = New FileInfo(getSystemFilePath())
            If fiContruct.Exists = True Then
                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "現在のバージョンの契約情報ファイルを検知しました。")

                ' isGetCurData both checks and loads the file, so True here means the four tables
                ' are already filled.
                If Me.isGetCurData() = True Then
                    Return AUTH_FILE_VERSION.Current
                Else
                    If pIsRetry = True Then
                        If fiContruct IsNot Nothing Then fiContruct = Nothing
                        ' Restores the backup copy, if there is one, before the second attempt.
                        ' recovery swallows its own errors, so the retry goes ahead even when no
                        ' backup was copied.
                        recovery()
                        Return isGetData(False)
                    Else
                        oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 5, False, _
                                         "システムファイルの読み込みに失敗しました。", _
                                         MessageBoxIcon.Error, MessageBoxButtons.OK)
                        Return AUTH_FILE_VERSION.IdentifyError
                    End If
                End If
            Else
                If pIsRetry = True Then
                    If fiContruct IsNot Nothing Then fiContruct = Nothing
                    recovery()
                    Return isGetData(False)
                Else
                    oMsg.showMessage(et7Exception.ERROR_DIV.Critical, 3, True, _
                                     "システムファイルが見つかりません。", _
                                     MessageBoxIcon.Error, MessageBoxButtons.OK)
                    Return AUTH_FILE_VERSION.NotExist
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            fiContruct = DestroyObject(fiContruct)
        End Try
    End Function

#Region "認証ファイル関連"
    ''' <summary>
    ''' 現契約情報の読込を行います。
    ''' </summary>
    ''' <returns>読込に成功した場合True/読込に失敗した場合False</returns>
    Private Function isGetCurData() As Boolean
        ' Deletes any leftover .tmp file next to the system file, then loads the system file
        ' through isReadCurData. Returns False when the file is missing or isReadCurData reports
        ' failure; exceptions from decryption or parsing propagate to the caller.
        Dim fiContruct As FileInfo = Nothing

        Try
            ' The .tmp file is never read; a leftover one is only deleted so it does not remain on
            ' disk.
            fiContruct = New FileInfo(getSystemFilePath() & ".tmp")
            If fiContruct.Exists = True Then
                'テンポラリファイルが存在した場合削除
                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報テンポラリファイルを検知しました。削除します。")
                fiContruct.Delete()
                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報テンポラリファイルを削除しました。")
            End If
            fiContruct = New FileInfo(getSystemFilePath())
            If fiContruct.Exists = False Then
                Return False
            Else
                If isReadCurData(getSystemFilePath()) = False Then
                    oLog.Write(utils.logCtrl.LOG_ALIGN.laWarning, "現在のバージョンの契約情報ファイルを復号できませんでした。")
                    Return False
                End If

                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報ファイルの復号に成功しました。")
                Return True

            End If
        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(fiContruct)
        End Try
    End Function

    ''' <summary>
    ''' 現契約情報ファイルの読込を行います。
    ''' </summary>
    ''' <param name="path">契約情報ファイルのパス</param>
    ''' <returns>読込に成功した場合True/読込に失敗した場合False</returns>
    Private Function isReadCurData(ByVal path As String) As Boolean
        ' Decrypts the whole file, splits it into lines and sends each key=value line to the table
        ' of the most recent bracketed header. Lines that come before any header go into UserInfo,
        ' because the mode starts at osmLogin.
        Dim sr As StreamReader = Nothing

        Dim decLine As String = String.Empty
        Dim eqPos As Integer = 0

        Dim osMode As OLD_SYSTEM_MODE = OLD_SYSTEM_MODE.osmLogin
        Dim isFlgToMode As Boolean = False
        Dim seekKey As String = String.Empty
        Dim seekValue As String = String.Empty
        Dim tmpIntVal As Integer = 0
        Dim crypto As cryptoCtrl = Nothing

        Dim i As Integer = 0

        Try
            sr = New StreamReader(path, System.Text.Encoding.GetEncoding("utf-8"))

            crypto = New cryptoCtrl()
            ' The file holds a single encrypted string written by isSetData, so it is read in full
            ' and decrypted in one call. The UTF-8 encoding matches the writer.
            decLine = crypto.DecryptString(sr.ReadToEnd(), "CRYPTO_KEY_PLACEHOLDER")

            ' Splits on CR+LF, the separator getCurImage writes after every line. The trailing
            ' separator leaves an empty last element, which the key check skips.
            Dim strLine As String() = Split(decLine, vbNewLine)

            For i = 0 To strLine.Count - 1
                isFlgToMode = False

                ' Headers are compared after trimming, so spaces around them are tolerated, but
                ' the match is case-sensitive.
                If strLine(i).Trim = "[UserInfo]" Then
                    osMode = OLD_SYSTEM_MODE.osmLogin
                    isFlgToMode = True
                ElseIf strLine(i).Trim = "[ContructInfo]" Then
                    osMode = OLD_SYSTEM_MODE.osmContruct
                    isFlgToMode = True
                ElseIf strLine(i).Trim = "[SubjectInfo]" Then
                    osMode = OLD_SYSTEM_MODE.osmSubject
                    isFlgToMode = True
                ElseIf strLine(i).Trim = "[SecurityInfo]" Then
                    osMode = OLD_SYSTEM_MODE.osmSecurity
                    isFlgToMode = True
                End If

                If isFlgToMode = False Then
                    ' Only the first '=' splits the line, so a value may contain '='. For example,
                    ' 'Name=a=b' gives key 'Name' and value 'a=b'. A line without '=' gets an
                    ' empty key and is ignored. The key is not trimmed.
                    eqPos = strLine(i).IndexOf("=")
                    If eqPos >= 0 Then
                        seekKey = strLine(i).Substring(0, eqPos)
                        seekValue = strLine(i).Substring(eqPos + 1, strLine(i).Length - (eqPos + 1))
                    Else
                        seekKey = String.Empty
                        seekValue = String.Empty
                    End If

                    ' Entries go in with Add, so a key repeated within a section throws and stops
                    ' the read. Reading into tables that already hold the same keys fails the same
                    ' way.
                    If (seekKey <> String.Empty) Then
                        Select Case osMode
                            Case OLD_SYSTEM_MODE.osmLogin
                                UserInfo.Add(seekKey, seekValue)
                            Case OLD_SYSTEM_MODE.osmContruct
                                ContructInfo.Add(seekKey, seekValue)
                            Case OLD_SYSTEM_MODE.osmSubject
                                ' Subject keys are converted to Integer so that getSubjectContruct
                                ' and the Integer overload of getHashTable can find them;
                                ' non-numeric keys are dropped. Only the exact text 'True' counts
                                ' as True, which matches what Boolean.ToString writes back.
                                If IsNumeric(seekKey) Then
                                    tmpIntVal = seekKey
                                    If seekValue = "True" Then
                                        SubjectInfo.Add(tmpIntVal, True)
                                    Else
                                        SubjectInfo.Add(tmpIntVal, False)
                                    End If
                                End If
                            Case OLD_SYSTEM_MODE.osmSecurity
                                Me.SecurityInfo.Add(seekKey, seekValue)
                        End Select
                    End If

                End If
            Next

            Return True
        Catch ex As Exception
            Throw ex
        Finally
            If sr IsNot Nothing Then sr.Close()
            DestroyObject(sr)
        End Try
    End Function

    ''' <summary>
    ''' 契約情報の更新を行います。
    ''' </summary>
    ''' <returns>更新に成功した場合True</returns>
    Public Function isSetData() As Boolean
        ' Stamps LastAccess, makes sure TimeLimit and MacAddr are set, then encrypts the text from
        ' getCurImage and overwrites the system file. These changes to SecurityInfo stay in memory
        ' even if the write fails afterwards.
        Dim fiTemp As FileInfo = Nothing
        Dim isSuccessToWrite As Boolean = False
        Dim cryptoC As cryptoCtrl = Nothing

        Dim sw As StreamWriter = Nothing

        Dim curMacAddr As String = String.Empty

        Try
            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報を更新します。")

            ' テンポラリファイルを対象とする Fileinfo オブジェクトを生成
            fiTemp = New FileInfo(getSystemFilePath() & ".tmp")
            If fiTemp.Exists() Then fiTemp.Delete() ' 存在する場合は削除

            ' 書込直前にlast_accessを現状日に
            ' 削除やError時は、アクセスする度に日付が変わる可能性がある為。
            SecurityInfo("LastAccess") = Now().ToString("yyyy/MM/dd")

            ' TimeLimitが無い、または日付でない場合は設定する
            ' 現在時刻 + 70 日を最大値とする。
            If Not SecurityInfo.Contains("TimeLimit") Then
                SecurityInfo.Add("TimeLimit", Now().AddDays(70).ToString("yyyy/MM/dd"))
            Else
                ' IsDate accepts any date text it can parse, so an existing valid limit written in
                ' another format is left as it is.
                If Not IsDate(SecurityInfo("TimeLimit")) Then
                    SecurityInfo("TimeLimit") = Now().AddDays(70).ToString("yyyy/MM/dd")
                End If
            End If

            ' MacAdressを獲得
            curMacAddr = getMacAddress()

            ' A missing MacAddr key takes the current address. An empty or all-zero stored value
            ' is replaced even by an all-zero current address. Otherwise the stored value is
            ' replaced only when the current lookup returned a real address, so a failed WMI query
            ' never erases a known address.
            If Not SecurityInfo.Contains("MacAddr") Then
                SecurityInfo.Add("MacAddr", curMacAddr)
            Else
                If SecurityInfo.Item("MacAddr").ToString() = String.Empty OrElse SecurityInfo.Item("MacAddr").ToString() = "00:00:00:00:00:00" Then
                    'キーが存在し空白であればMacAddressを入れる
                    SecurityInfo.Item("MacAddr") = curMacAddr
                Else
                    If curMacAddr <> "00:00:00:00:00:00" Then
                        '取得したMacAddressが有効な場合は上書き
                        SecurityInfo.Item("MacAddr") = curMacAddr
                    End If
                End If
            End If

            cryptoC = New cryptoCtrl()
            ' False means overwrite: the file is truncated and rewritten in UTF-8, the encoding
            ' isReadCurData reads with.
            sw = New StreamWriter(getSystemFilePath(), False, System.Text.Encoding.GetEncoding("utf-8"))

            ' The whole image is encrypted in one call, matching isReadCurData, which decrypts the
            ' file as a single string.
            sw.Write(cryptoC.EncryptString(getCurImage(), "CRYPTO_KEY_PLACEHOLDER"))
            sw.Flush()

            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "契約情報の更新が完了しました。")

            Return True
        Catch ex As Exception
            ' The access-denied case is found by searching the exception message for the Japanese
            ' text at a position past 0, and it is rethrown as code 365 with the original as inner
            ' exception. Every other failure is rethrown unchanged.
            If ex.Message.IndexOf("アクセスが拒否") > 0 Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 365, False, _
                                        "ファイルの書き込みに失敗しました。読み取り専用になっているか、このユーザーへの書き込み権限が設定されていない可能性があります。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
            Else
                Throw ex
            End If
        Finally
            ' Errors during cleanup are ignored so they cannot replace the return value or the
            ' exception from the main block.
            Try
                If Not sw Is Nothing Then
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If
                DestroyObject(fiTemp)
            Catch ex As Exception

            End Try
        End Try
    End Function

    ''' <summary>
    ''' 現在の契約情報テキストを返します。
    ''' </summary>
    Private Function getCurImage() As String
        ' Builds the plain text that isSetData encrypts: each section header followed by that
        ' section's key=value lines. The headers are the four that isReadCurData recognizes. The
        ' order of lines within a section follows Hashtable enumeration and is not fixed.
        Dim sb As StringBuilder = Nothing

        Try
            sb = New StringBuilder()

            'ユーザー情報の書き込み
            sb.Append("[UserInfo]" & vbNewLine)
            sb.Append(getLineFromInfoTable(Me.UserInfo))
            '契約情報の書き込み
            sb.Append("[ContructInfo]" & vbNewLine)
            sb.Append(getLineFromInfoTable(Me.ContructInfo))
            '教科情報の書き込み
            sb.Append("[SubjectInfo]" & vbNewLine)
            sb.Append(getLineFromInfoTable(Me.SubjectInfo))
            'セキュリティ情報の書き込み
            sb.Append("[SecurityInfo]" & vbNewLine)
            sb.Append(getLineFromInfoTable(Me.SecurityInfo))

            Return sb.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 指定のテーブル情報を文字テキストに変換します。
    ''' </summary>
    ''' <param name="pTbl">変換対象の情報テーブル</param>
    ''' <returns>テキスト化後の情報テーブル</returns>
    Private Function getLineFromInfoTable(ByVal pTbl As Hashtable) As String
        ' Writes one key=value line per entry, each ending in CR+LF. Integer subject keys and
        ' Boolean values become their ToString text; for example, key 27 with True gives
        ' '27=True', which isReadCurData parses back into the same types. A Nothing value would
        ' fail on ToString.
        Dim sb As StringBuilder = Nothing
        Dim item As Object = Nothing

        Try
            sb = New StringBuilder()

            For Each item In pTbl.Keys
                sb.Append(item.ToString())
                sb.Append("=")
                sb.Append(pTbl(item).ToString())
                sb.Append(vbNewLine)
            Next

            Return sb.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 現在のMACアドレスを取得します
    ''' </summary>
    Public Shared Function getMacAddress() As String
        ' Queries WMI for adapters that report a MAC address. The last IP-enabled adapter wins; if
        ' none is IP-enabled, the first adapter listed is used. Any failure, or no adapter at all,
        ' gives the all-zero string, which the callers treat as having no address.
        Dim result As String = "00:00:00:00:00:00"
        Dim searcher As ManagementObjectSearcher = Nothing
        Dim collection As ManagementObjectCollection = Nothing
        Dim wmi As ManagementObject = Nothing

        Try
            searcher = New ManagementObjectSearcher( _
             "SELECT * FROM " & "Win32_NetworkAdapterConfiguration " & _
             "WHERE MACAddress is not null")

            collection = searcher.Get()

            If Not collection Is Nothing Then
                For Each wmi In collection

                    If CBool(wmi("IPEnabled")) = True Then

                        Dim IPAddresses As String() = CType(wmi("IPAddress"), String())
                        Dim Subnets As String() = CType(wmi("IPSubnet"), String())


                        ' An IP-enabled adapter overwrites the result unconditionally, so a later
                        ' IP-enabled adapter replaces an earlier one.
                        result = wmi("MacAddress").ToString()
                    Else
                        ' An adapter that is not IP-enabled only fills the result while nothing
                        ' has been found yet, so it never displaces an earlier choice.
                        If result = "00:00:00:00:00:00" Then
                            result = wmi("MacAddress").ToString()
                        End If
                    End If

                Next
            End If
            Return result
        Catch ex As Exception
            Return "00:00:00:00:00:00"
        Finally
            DestroyObject(searcher)
            DestroyObject(collection)
            DestroyObject(wmi)
        End Try
    End Function

    ''' <summary>
    ''' 現在のHDDのボリュームシリアルを取得します
    ''' </summary>
    Public Shared Function getHDDvolSerial(ByVal isSupplyZero As Boolean) As String

        ' Reads the serial number of the volume at getWindowsDrive() and returns it as uppercase
        ' hex. With isSupplyZero the hex is left-padded to eight digits; for example, serial
        ' 0x1A2B gives '1A2B', or '00001A2B' when padded.
        Dim lpVolumeSerialNumber As Integer = 0
        Dim lpMaximumComponentLength As Integer = 0
        Dim lpFileSystemFlags As Integer = 0

        ' The capacity of 260 matches the buffer sizes passed to GetVolumeInformation, so the API
        ' writes within both StringBuilders.
        Dim lpVolumeNameBuffer As New StringBuilder(260)
        Dim lpFileSystemNameBuffer As New StringBuilder(260)

        Dim vail As String = String.Empty
        Dim i As Integer

        Try
            GetVolumeInformation(getWindowsDrive() & "\", lpVolumeNameBuffer, 260, lpVolumeSerialNumber, _
                                 lpMaximumComponentLength, lpFileSystemFlags, lpFileSystemNameBuffer, 260)
            ' Hex of a negative Integer gives its two's-complement form; for example, -1 gives
            ' 'FFFFFFFF'. A serial with the high bit set is therefore already eight digits and
            ' gets no padding.
            vail = Hex(lpVolumeSerialNumber)
            If isSupplyZero = True AndAlso vail.Length < 8 Then
                For i = vail.Length To 7
                    vail = "0" & vail
                Next
            End If
            Return vail
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The ANSI entry point of the Win32 call. The serial is passed ByRef so the API can write it
    ''' back into lpVolumeSerialNumber.
    ''' </summary>
    Private Declare Ansi Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" ( _
                                                 ByVal lpRootPathName As String, _
                                                 ByVal lpVolumeNameBuffer As StringBuilder, _
                                                 ByVal nVolumeNameSize As Integer, _
                                                 ByRef lpVolumeSerialNumber As Integer, _
                                                 ByVal lpMaximumComponentLength As Integer, _
                                                 ByVal lpFileSystemFlags As Integer, _
                                                 ByVal lpFileSystemNameBuffer As StringBuilder, _
                                                 ByVal nFileSystemNameSize As Integer) _
                        As Integer

    Private Function isExistsMacAddr() As Boolean
        ' Checks whether the stored MacAddr belongs to any adapter on this machine. Returns True
        ' when no address is stored, when the WMI query fails, when an adapter's MAC equals the
        ' stored text, or when WMI lists no adapters. Returns False only when adapters exist and
        ' none of them match.
        Dim AdapterCnt As Integer = 0
        Dim searcher As ManagementObjectSearcher = Nothing
        Dim collection As ManagementObjectCollection = Nothing
        Dim wmi As ManagementObject = Nothing

        Try
            ' The missing key is added to the in-memory table only. It reaches the file at the
            ' next isSetData.
            If Not SecurityInfo.Contains("MacAddr") Then
                SecurityInfo.Add("MacAddr", "00:00:00:00:00:00")
            End If

            ' 空なら照合をスキップ
            If SecurityInfo.Item("MacAddr").ToString() = String.Empty OrElse _
               SecurityInfo.Item("MacAddr").ToString() = "00:00:00:00:00:00" Then
                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "Mac-addr is empty.")
                Return True
            End If

            Try
                searcher = New ManagementObjectSearcher( _
                 "SELECT * FROM " & "Win32_NetworkAdapterConfiguration " & _
                 "WHERE MACAddress is not null")

                collection = searcher.Get()
            Catch ex As Exception
                oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "Mac照合はスキップされます。")
                Return True
            End Try

            If Not collection Is Nothing Then
                For Each wmi In collection
                    ' An exact, case-sensitive string comparison against the WMI text.
                    ' getMacAddress stores its addresses in the same form.
                    If SecurityInfo.Item("MacAddr").ToString() = wmi("MacAddress").ToString() Then
                        Return True
                    End If
                    AdapterCnt += 1
                Next
            End If

            Return AdapterCnt < 1

        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(searcher)
            DestroyObject(collection)
            DestroyObject(wmi)
        End Try

    End Function

    Private Function isMatchHDDserial() As Boolean

        ' A missing HDDserial fails the check. For a FreeTrial contract the check passes only when
        ' the stored serial is empty. Otherwise the stored text must equal the current serial
        ' padded to eight digits, so a stored '1A2B' would not match a current '00001A2B'.
        Try
            'キー情報Vが存在しない場合無条件でFalse
            If Not Me.SecurityInfo.Contains("HDDserial") Then
                Return False
            End If
            'フリー体験のときだけ特別処理
            If oSys.getTrialDiv() = TRIAL_DIV.FreeTrial Then
                ' フリー体験のときはnullのとき
                Return (Me.SecurityInfo("HDDserial").ToString() = String.Empty)
            End If
            '通常ライセンスの場合はシリアルの一致を返す
            Return (Me.SecurityInfo("HDDserial").ToString() = getHDDvolSerial(True))

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 前回動作時の日付が現在以前であるか返します
    ''' </summary>
    Private Function isOlderLastAccess() As Boolean
        ' Returns True when LastAccess parses as a date no later than now; a future date or text
        ' that is not a date gives False. A value stored as yyyy/MM/dd parses to midnight, so
        ' today's date passes. When the key is missing, today's date is added and saved at once
        ' through isSetData, which rewrites the whole system file, and the check passes.
        Try
            If Me.SecurityInfo.Contains("LastAccess") = True Then
                If IsDate(Me.SecurityInfo("LastAccess").ToString()) = True Then
                    If DateTime.Parse(Me.SecurityInfo("LastAccess").ToString()) <= Now() Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Me.SecurityInfo.Add("LastAccess", Now().ToString("yyyy/MM/dd"))
                Me.isSetData()
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "認証チェック"
    ''' <summary>
    ''' 現在の（読込済み）契約情報に認証が下りているか確認を行います。
    ''' </summary>
    ''' <param name="fileVersion">現在の契約ファイルバージョン</param>
    Public Function getAuthorizedStatus(ByVal fileVersion As AUTH_FILE_VERSION) As AUTH_RESULTS
        ' Rejects an uninstalled copy first, then hands over to getTimeLimitStatus. Any non-empty
        ' UnInstalled value counts, and its text is included in the critical exception with code
        ' 363.
        Dim result As AUTH_RESULTS = AUTH_RESULTS.OK
        Dim tc As transCharCtrl = Nothing

        Try
            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "focusの認証を開始します。")

            'アンインストール済み情報を照合
            If Me.SecurityInfo.Contains("UnInstalled") = True _
            AndAlso Me.SecurityInfo("UnInstalled").ToString().Length > 0 Then
                ' IsUnInstalled is set before the throw, so it already holds when the caller's
                ' exception handler runs.
                IsUnInstalled = True
                tc = New transCharCtrl()
                oLog.Write(utils.logCtrl.LOG_ALIGN.laWarning, "focusは既に削除されています。")
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 363, False, "focusは既に削除されています。[" & Me.SecurityInfo("UnInstalled").ToString() & "]", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If
            ' 使用期限を照合
            Return getTimeLimitStatus()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' online-認証を行います
    ''' </summary>
    Private Sub checkUsableByOnLine()
        ' Asks the license server about this license ID and turns the reply table into updated
        ' dates or an et7Exception. The code number inside each message text tells which branch
        ' raised it.
        Dim fromDate As String = String.Empty
        Dim toDate As String = String.Empty
        Dim nowDate As String = String.Empty

        Dim sb As StringBuilder = Nothing
        Dim contLicense As Hashtable = Nothing

        Try
            ' licenseURLを作成する
            sb = New StringBuilder()
            sb.Append("http://license.example/unlock/usable_period.php")
            sb.Append("?")
            sb.Append("id=")
            sb.Append(oSys.getUserLicenseID())

            ' URLへの発行
            contLicense = webClientItem.getWebResponseTable(sb.ToString())

            ' The reply comes back as a key/value table. An empty table skips every check, so the
            ' method returns with no exception and no date changed.
            If contLicense.Count > 0 Then

                If contLicense.Contains("code") Then
                    If IsNumeric(contLicense("code")) Then
                        ' Going by the branch messages: 0 is an existing license with a valid
                        ' period, 1 is an expired period, 2 is a period that has not started, 3 is
                        ' a license that was not found, and any other number is an unknown error.
                        Select Case CInt(contLicense("code"))
                            Case 0
                                ' すでに登録されているライセンスID
                                If contLicense.Contains("to") AndAlso _
                                   contLicense.Contains("now") Then

                                    toDate = contLicense("to").ToString()
                                    nowDate = contLicense("now").ToString()

                                    ' Both dates must be exactly ten characters. Characters 0-3,
                                    ' 5-6 and 8-9 are taken as year, month and day and joined with
                                    ' '/', so any single-character separator is accepted; for
                                    ' example, 'YYYY-MM-DD' is stored as 'YYYY/MM/DD'.
                                    If toDate.Length = 10 AndAlso nowDate.Length = 10 Then
                                        If IsDate(toDate.Substring(0, 4) & "/" & toDate.Substring(5, 2) & "/" & toDate.Substring(8, 2)) = True Then
                                            ' The dates are written through oSys, not Me, and this
                                            ' branch does not call isSetData, so they reach the
                                            ' file only at a later write.
                                            If oSys.SecurityInfo.Contains("TimeLimit") Then
                                                oSys.SecurityInfo("TimeLimit") = toDate.Substring(0, 4) & "/" & toDate.Substring(5, 2) & "/" & toDate.Substring(8, 2)
                                            Else
                                                oSys.SecurityInfo.Add("TimeLimit", toDate.Substring(0, 4) & "/" & toDate.Substring(5, 2) & "/" & toDate.Substring(8, 2))
                                            End If
                                        Else
                                            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                                    "オンライン認証に失敗しました。" & vbNewLine & _
                                                                    "コード-1：認証サーバから日付以外の書式のデータを受信しました。", _
                                                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
                                        End If

                                        If IsDate(nowDate.Substring(0, 4) & "/" & nowDate.Substring(5, 2) & "/" & nowDate.Substring(8, 2)) = True Then
                                            If oSys.SecurityInfo.Contains("LastAccess") Then
                                                oSys.SecurityInfo("LastAccess") = nowDate.Substring(0, 4) & "/" & nowDate.Substring(5, 2) & "/" & nowDate.Substring(8, 2)
                                            Else
                                                oSys.SecurityInfo.Add("LastAccess", nowDate.Substring(0, 4) & "/" & nowDate.Substring(5, 2) & "/" & nowDate.Substring(8, 2))
                                            End If
                                        Else
                                            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                                    "オンライン認証に失敗しました。" & vbNewLine & _
                                                                    "コード-5：認証サーバから日付以外の書式のデータを受信しました。", _
                                                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
                                        End If
                                    Else
                                        ' When a length is wrong, empty 'from' and 'to' values
                                        ' mean the server has no contract for this ID (code 4);
                                        ' otherwise the reply is treated as incomplete (code 2).
                                        If contLicense("from").ToString() = String.Empty AndAlso _
                                           contLicense("to").ToString() = String.Empty Then
                                            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                "オンライン認証に失敗しました。" & vbNewLine & vbNewLine & _
                                                "コード-4：このfocusの契約情報が確認できませんでした。" & vbNewLine & _
                                                "ID=[" & oSys.getUserLicenseID() & "]" & vbNewLine, _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                                        Else
                                            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                                    "オンライン認証に失敗しました。" & vbNewLine & _
                                                                    "コード-2：認証サーバから受信したデータが欠損しています。", _
                                                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
                                        End If
                                    End If
                                Else
                                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                            "オンライン認証に失敗しました。" & vbNewLine & _
                                                            "コード-3：認証サーバから受信したデータが欠損しています。", _
                                                            MessageBoxIcon.Error, MessageBoxButtons.OK)
                                End If

                            Case 1
                                ' For an expired period, TimeLimit is updated and saved through
                                ' isSetData before the warning is thrown, so the server's end date
                                ' is kept locally.
                                toDate = contLicense("to").ToString()

                                ' If the date has the wrong length or does not parse, this case
                                ' and case 2 end without throwing anything.
                                If toDate.Length = 10 Then
                                    If IsDate(toDate.Substring(0, 4) & "/" & toDate.Substring(5, 2) & "/" & toDate.Substring(8, 2)) = True Then
                                        oSys.SecurityInfo("TimeLimit") = toDate.Substring(0, 4) & "/" & toDate.Substring(5, 2) & "/" & toDate.Substring(8, 2)
                                        oSys.isSetData()
                                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 381, False, _
                                                "オンライン認証に失敗しました。" & vbNewLine & _
                                                "コード-7：focusの使用期限が過ぎていまる為、起動できません。" & vbNewLine & _
                                                "お使いのfocusの利用期限日は" & toDate.Substring(0, 4) & "年" & toDate.Substring(5, 2) & "月" & toDate.Substring(8, 2) & "日です。", _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                                    End If
                                End If
                            Case 2
                                ' Only the start date is read, and nothing is stored before the
                                ' warning is thrown.
                                fromDate = contLicense("from").ToString()

                                If fromDate.Length = 10 Then
                                    If IsDate(fromDate.Substring(0, 4) & "/" & fromDate.Substring(5, 2) & "/" & fromDate.Substring(8, 2)) = True Then
                                        Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 381, False, _
                                                "オンライン認証に失敗しました。" & vbNewLine & _
                                                "コード-6：まだfocusを利用できる日になっていない為、起動できません。" & vbNewLine & _
                                                "お使いのfocusの利用開始日は" & fromDate.Substring(0, 4) & "年" & fromDate.Substring(5, 2) & "月" & fromDate.Substring(8, 2) & "日です。", _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                                    End If
                                End If

                            Case 3
                                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                        "オンライン認証に失敗しました。" & vbNewLine & _
                                                        "コード-8：お使いのfocusに該当するライセンスが見つかりませんでした。", _
                                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
                            Case Else
                                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                        "オンライン認証に失敗しました。" & vbNewLine & _
                                                        "コード-9：不明なエラーが発生しました。", _
                                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
                        End Select
                    Else
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                                "オンライン認証に失敗しました。" & vbNewLine & _
                                                "コード-10：不正な応答コードを受信しました。[" & contLicense("code").ToString() & "]", _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                    End If
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 381, True, _
                                            "オンライン認証に失敗しました。" & vbNewLine & _
                                            "コード-11：認証サーバから応答コードを取得できませんでした。", _
                                            MessageBoxIcon.Error, MessageBoxButtons.OK)
                End If
            End If

        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Function isSetTrialLimit() As Boolean
        ' Only a RegisteredTrial contract needs a TimeLimit that parses as a date; every other
        ' trial kind passes.
        Try
            If Me.getTrialDiv() = TRIAL_DIV.RegisteredTrial Then
                If Me.SecurityInfo.Contains("TimeLimit") Then
                    Return IsDate(Me.SecurityInfo.Item("TimeLimit").ToString())
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getLimitedDate() As String
        ' Returns the stored limit in yyyy/MM/dd form whether it came from the file, the server or
        ' updateByFile. Returns an empty string when the limit is missing or is not a date.
        Try
            If Me.SecurityInfo.Contains("TimeLimit") Then
                If IsDate(Me.SecurityInfo.Item("TimeLimit").ToString()) Then
                    Return CDate(Me.SecurityInfo.Item("TimeLimit")).ToString("yyyy/MM/dd")
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getTimeLimitStatus() As AUTH_RESULTS
        ' Picks a result from the stored TimeLimit and the trial kind. Registered and additional
        ' trials get a 10-day warning window, FreeTrial is not checked, and every other kind gets
        ' a 7-day window. A missing limit, or a limit that does not parse outside FreeTrial,
        ' returns IllegalOperationForDate.
        Try
            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "focusの使用期限の照合を行います。")

            If Me.SecurityInfo.Contains("TimeLimit") Then
                '使用期限日が収録されている場合
                If IsDate(Me.SecurityInfo("TimeLimit").ToString()) Then
                    '使用期限日が正常判定された場合
                    If Me.getTrialDiv = TRIAL_DIV.RegisteredTrial OrElse Me.getTrialDiv = TRIAL_DIV.AdditionalTrial Then
                        '試用版の場合
                        If Now().Date > DateTime.Parse(Me.SecurityInfo("TimeLimit").ToString()) Then
                            '使用期限を越えた
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laCritical, "focusの試用期限が切れています。")
                            Return AUTH_RESULTS.OverTimeLimit
                        ElseIf Now().Date > DateTime.Parse(Me.SecurityInfo("TimeLimit").ToString()).AddDays(-10) Then
                            '使用期限切れ間近の場合
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laWarning, "focusの試用期限が近づいています。")
                            Return AUTH_RESULTS.WarningTimeLimit
                        Else
                            '使用期限は問題なし
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "照合の結果、警告はありませんでした。")
                            Return AUTH_RESULTS.OK
                        End If
                    ElseIf Me.getTrialDiv = TRIAL_DIV.FreeTrial Then
                        'フリー体験の場合は０になる事もあるが判定しない
                        oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "無料体験版の為、使用期限の照合は行いません。")
                        Return AUTH_RESULTS.OK
                    Else
                        If Now().Date > DateTime.Parse(Me.SecurityInfo("TimeLimit").ToString()) Then
                            '使用期限を越えた
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laCritical, "focusの使用期限が切れています。")
                            Return AUTH_RESULTS.OverTimeLimit
                        ElseIf Now().Date > DateTime.Parse(Me.SecurityInfo("TimeLimit").ToString()).AddDays(-7) Then
                            '使用期限切れ間近の場合
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laWarning, "focusの使用期限が近づいています。")
                            Return AUTH_RESULTS.WarningTimeLimit
                        Else
                            '使用期限は問題なし
                            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "照合の結果、警告はありませんでした。")
                            Return AUTH_RESULTS.OK
                        End If
                    End If
                Else
                    '使用期限日が取得出来なかった場合
                    If Me.getTrialDiv = TRIAL_DIV.FreeTrial Then
                        'フリー体験の場合リミット無し
                        oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "無料体験版の為、使用期限の照合は行いません。")
                        Return AUTH_RESULTS.OK
                    End If
                    If Me.getTrialDiv = TRIAL_DIV.FreeTrial Then
                        'フリー体験の場合リミット無し
                        oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "無料体験版の為、使用期限の照合は行いません。")
                        Return AUTH_RESULTS.OK
                    Else
                        oLog.Write(utils.logCtrl.LOG_ALIGN.laCritical, "使用期限日を復号化できませんでした。")
                        Return AUTH_RESULTS.IllegalOperationForDate
                    End If
                End If
            Else
                '使用期限日が収録されていない場合
                oLog.Write(utils.logCtrl.LOG_ALIGN.laCritical, "使用期限日を取得できませんでした。")
                Return AUTH_RESULTS.IllegalOperationForDate
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function getLimitDateFromReg() As DateTime
        ' Reads the default (unnamed) value of Settings\TrialLimit through getUserRegistory. A
        ' missing key, a missing value, text that is not a date, or any error all give
        ' DateTime.MinValue, which callers can test as no date.
        Dim tmpReg As Microsoft.Win32.RegistryKey = Nothing

        Try
            tmpReg = getUserRegistory("Settings\TrialLimit")

            If tmpReg Is Nothing Then
                Return DateTime.MinValue
            ElseIf IsDate(tmpReg.GetValue("").ToString()) Then
                Return CDate(tmpReg.GetValue("").ToString())
            Else
                Return DateTime.MinValue
            End If
        Catch ex As Exception
            Return DateTime.MinValue
        End Try

    End Function

    Private Sub setLimitDateToReg(ByVal pDate As DateTime)
        ' Writes the date as yyyy/MM/dd text into the same default value that getLimitDateFromReg
        ' reads. Any failure, including a Nothing key, is ignored, so the caller is not told
        ' whether the value was saved.
        Dim tmpReg As Microsoft.Win32.RegistryKey = Nothing

        Try
            tmpReg = getUserRegistory("Settings\TrialLimit")
            tmpReg.SetValue("", pDate.ToString("yyyy/MM/dd"), Microsoft.Win32.RegistryValueKind.String)

        Catch ex As Exception

        End Try

    End Sub

    Public Function getSymbol() As String
        ' Builds a short mode code: 'U' for Julius run mode, otherwise 'V', followed by F, R, A or
        ' N for the trial kind, or nothing for NotDemo. For example, Standard mode with
        ' RegisteredTrial gives 'VR'.
        Dim result As String = String.Empty

        Try
            If getRunMode() = RUN_SYMBOL.Julius Then
                result = "U"
            Else
                result = "V"
            End If

            Select Case Me.getTrialDiv
                Case TRIAL_DIV.FreeTrial : result &= "F"
                Case TRIAL_DIV.RegisteredTrial : result &= "R"
                Case TRIAL_DIV.AdditionalTrial : result &= "A"
                Case TRIAL_DIV.TrialToNotmal : result &= "N"
            End Select

            Return result
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 19, False, _
                                    "シンボル設定時にエラーが発生しました。" & vbNewLine & ex.Message, _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
        End Try
    End Function

    Public Function getRunMode() As RUN_SYMBOL

        ' Reads StudentOnly as an integer and returns it as RUN_SYMBOL without checking that it is
        ' a defined member, so an out-of-range number passes through. A missing key means
        ' Standard, and non-numeric text raises code 255.
        Try
            If Me.SecurityInfo.Contains("StudentOnly") Then
                If IsNumeric(Me.SecurityInfo("StudentOnly")) Then
                    Return CInt(Me.SecurityInfo("StudentOnly"))
                Else
                    Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 255, False, _
                                            "契約情報（動作モード）が正しく取得できませんでした。", _
                                            MessageBoxIcon.Error, MessageBoxButtons.OK)
                End If
            Else
                Return RUN_SYMBOL.Standard
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 257, False, _
                                    "契約情報（動作モード）確認時にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try

    End Function

    Public Function getSPnumber() As String
        ' Returns the stored service pack text as it is, or '--' when none is stored.
        Try
            If Me.SecurityInfo.Contains("ServicePack") Then
                Return Me.SecurityInfo("ServicePack").ToString()
            Else
                Return "--"
            End If
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 20, False, _
                                    "SP番号取得時にエラーが発生しました。" & vbNewLine & ex.Message, _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
        End Try
    End Function

    Public Function getDPcontruct() As String
        ' Each of these three wrappers passes its ContructInfo key, a display name for messages
        ' and its label to getSchoolContruct.
        Try
            Return Me.getSchoolContruct("DP", "小学校", CONTRUCTED_DP)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getDJcontruct() As String
        Try
            Return Me.getSchoolContruct("DJ", "中学校", CONTRUCTED_DJ)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getDHcontruct() As String
        Try
            Return Me.getSchoolContruct("DH", "高校", CONTRUCTED_DH)
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getKKcontruct() As String
        ' The two subject wrappers pass an Integer subject code and the matching label to
        ' getSubjectContruct.
        Try
            Return Me.getSubjectContruct(SUBJECT_CODE_KK, CONTRUCTED_KK, "漢")
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getEKcontruct() As String
        Try
            Return Me.getSubjectContruct(SUBJECT_CODE_EK, CONTRUCTED_EK, "英")
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function getSchoolContruct(ByVal key As String, ByVal keyName As String, ByVal ContructedName As String) As String
        ' Returns ContructedName when the key's value is above zero, and an empty string when it
        ' is zero or less. A missing key raises code 156, a non-numeric value raises code 155 from
        ' getHashTable, and other failures are wrapped as code 157.
        Dim tmpCnt As Object = Nothing

        Try
            tmpCnt = getHashTable(Me.ContructInfo, "契約情報", key, True)
            If tmpCnt Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 156, False, _
                                        keyName & "契約情報が設定されていません。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If
            If CInt(Me.ContructInfo.Item(key)) > 0 Then
                Return ContructedName
            Else
                Return String.Empty
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 157, False, _
                          keyName & "契約情報取得時にエラーが発生しました。", _
                          MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function

    Private Function getSubjectContruct(ByVal key As Integer, ByVal keyName As String, ByVal ContructedName As String) As String
        ' Follows the same pattern for SubjectInfo, keyed by Integer subject code. The value is
        ' tested with CBool, so True or any non-zero number returns the label.
        Dim tmpCnt As Object = Nothing

        Try
            tmpCnt = getHashTable(Me.SubjectInfo, "教科情報", key, True)
            If tmpCnt Is Nothing Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 156, False, _
                                        keyName & "契約情報が設定されていません。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            Else
                If CBool(Me.SubjectInfo.Item(key)) Then
                    Return ContructedName
                Else
                    Return String.Empty
                End If
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 157, False, _
                          keyName & "契約情報取得時にエラーが発生しました。", _
                          MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function

    Public Function getUserLicenseID() As String
        ' Returns the ID from UserInfo as text. A missing ID raises code 158, and any other
        ' failure is wrapped as code 159.
        Dim tmpVal As Object = Nothing

        Try
            tmpVal = getHashTable(Me.UserInfo, "ユーザー情報", "ID", False)

            If tmpVal Is Nothing Then
                ' ライセンスID不明
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 158, False, _
                                        "ユーザーIDが設定されていません。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If

            Return tmpVal.ToString()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 159, False, _
                        "ユーザーID取得時にエラーが発生しました。", _
                        MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function

    Public Function getUserPassword() As String
        ' Uses the same codes, 158 and 159, as getUserLicenseID; only the message text tells them
        ' apart.
        Dim tmpVal As Object = Nothing

        Try
            tmpVal = getHashTable(Me.UserInfo, "パスワード", "Passwd", False)

            If tmpVal Is Nothing Then
                ' パスワード不明
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 158, False, _
                                        "パスワードが設定されていません。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If

            Return tmpVal.ToString()
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 159, False, _
                        "パスワード取得時にエラーが発生しました。", _
                        MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try

    End Function

    Public Shared Function getHashTable(ByVal ht As Collections.Hashtable, ByVal htName As String, ByVal key As String, ByVal isNumericValue As Boolean, Optional ByVal DefaultValue As Object = Nothing) As Object
        ' Looks up key and, when isNumericValue is set, requires the stored value to pass
        ' IsNumeric, raising code 155 otherwise. A Hashtable compares keys by type as well as
        ' value, so this String overload never finds entries stored under an Integer key, such as
        ' a subject code.
        Try
            If ht.Contains(key) Then
                If isNumericValue Then
                    If IsNumeric(ht(key)) Then
                        Return ht(key)
                    Else
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 155, False, _
                                                "システムファイルのキー情報が数値ではありません。" & vbNewLine & _
                                                "ハッシュ：" & htName & vbNewLine & "キー：" & key, _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                    End If
                Else
                    Return ht(key)
                End If
            Else
                ' DefaultValue is returned as given, without the numeric check; for example,
                ' StudentOnly defaults to 0 in saveToTable.
                Return DefaultValue
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 154, False, _
                                    "システムファイルからキー情報を取得する際にエラーが発生しました。" & vbNewLine & _
                                    "ハッシュ：" & htName & vbNewLine & "キー：" & key, _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function

    Public Shared Function getHashTable(ByVal ht As Collections.Hashtable, ByVal htName As String, ByVal key As Integer, ByVal isNumericValue As Boolean, Optional ByVal DefaultValue As Object = Nothing) As Object
        ' The Integer-key overload, used for SubjectInfo. For example, key 27 finds the entry that
        ' isReadCurData stored from the line '27=True', while the text '27' would not.
        Try
            If ht.Contains(key) Then
                If isNumericValue Then
                    If IsNumeric(ht(key)) Then
                        Return ht(key)
                    Else
                        Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 155, False, _
                                                "システムファイルのキー情報が数値ではありません。" & vbNewLine & _
                                                "ハッシュ：" & htName & vbNewLine & "キー：" & key, _
                                                MessageBoxIcon.Error, MessageBoxButtons.OK)
                    End If
                Else
                    Return ht(key)
                End If
            Else
                Return DefaultValue
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 154, False, _
                                    "システムファイルからキー情報を取得する際にエラーが発生しました。" & vbNewLine & _
                                    "ハッシュ：" & htName & vbNewLine & "キー：" & key, _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function
#End Region

    Public Sub saveToTable()
        ' Replaces the t_contruct contents of the default database with one row built from the
        ' current tables, inside a single transaction. A failure at any step rolls back and leaves
        ' the previous contents in place.
        Dim cnn As OleDbConnection = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim inst As OleDbTransaction = Nothing

        Dim cs As System.Text.StringBuilder = Nothing
        Dim cr As cryptoCtrl = Nothing

        Try
            ' Reuses the shared conn when it already points at the default database. Otherwise a
            ' separate connection is opened here and closed in Finally.
            If conn IsNot Nothing Then
                If conn.DataSource = getDefaultMdbPath() Then
                    cnn = conn
                Else
                    cnn = ConnectToMDB(cnn, getDefaultMdbPath())
                End If
            Else
                cnn = ConnectToMDB(cnn, getDefaultMdbPath())
            End If

            ' The DELETE and the INSERT run in the same transaction on the chosen connection.
            inst = cnn.BeginTransaction()
            cmd = cnn.CreateCommand()
            cmd.Transaction = inst

            ' Deleting first leaves only the row inserted below. The INSERT lists no columns, so
            ' the placeholders must follow the table's column order exactly.
            cmd.CommandText = "DELETE FROM t_contruct"
            cmd.ExecuteNonQuery()

            cs = New System.Text.StringBuilder()
            cs.Append("INSERT INTO t_contruct VALUES ")
            cs.Append("( @p_is_limited_student,@p_dp,@p_dj,@p_dh,@p_kk,@p_ek,@p_time_limit,")
            cs.Append("@p_sp_no,@p_id,@p_passwd,@p_name,@p_student_only,@p_secA,@p_secV,@p_protect_key ) ")

            cmd.CommandText = cs.ToString()

            ' OleDb binds parameters by position, so these calls follow the placeholder order. A
            ' missing numeric key comes back as Nothing and CInt turns it into 0, while a
            ' non-numeric value raises code 155 and causes a rollback.
            cmd = setDbParameter(cmd, "p_is_limited_student", CInt(getHashTable(Me.ContructInfo, "契約情報", "isLimitedStudent", True)))
            cmd = setDbParameter(cmd, "p_dp", CInt(getHashTable(Me.ContructInfo, "契約情報", "DP", True)))
            cmd = setDbParameter(cmd, "p_dj", CInt(getHashTable(Me.ContructInfo, "契約情報", "DJ", True)))
            cmd = setDbParameter(cmd, "p_dh", CInt(getHashTable(Me.ContructInfo, "契約情報", "DH", True)))
            ' Subject flags are looked up by Integer code and stored as 1 or 0. A missing subject
            ' gives CBool(Nothing), which is False.
            If CBool(getHashTable(Me.SubjectInfo, "教科情報", SUBJECT_CODE_KK, False)) Then
                cmd = setDbParameter(cmd, "p_kk", 1)
            Else
                cmd = setDbParameter(cmd, "p_kk", 0)
            End If
            If CBool(getHashTable(Me.SubjectInfo, "教科情報", SUBJECT_CODE_EK, False)) Then
                cmd = setDbParameter(cmd, "p_ek", 1)
            Else
                cmd = setDbParameter(cmd, "p_ek", 0)
            End If
            ' TimeLimit, ID, Passwd and Name have no default, so a missing key makes ToString fail
            ' and the transaction roll back.
            cmd = setDbParameter(cmd, "p_time_limit", DateTime.Parse(getHashTable(Me.SecurityInfo, "更新情報", "TimeLimit", False).ToString()))
            cmd = setDbParameter(cmd, "p_sp_no", CInt(getHashTable(Me.SecurityInfo, "更新情報", "ServicePack", True)))
            cmd = setDbParameter(cmd, "p_id", getHashTable(Me.UserInfo, "ライセンス情報", "ID", False).ToString())
            cmd = setDbParameter(cmd, "p_passwd", getHashTable(Me.UserInfo, "ライセンス情報", "Passwd", False).ToString())
            cmd = setDbParameter(cmd, "p_name", getHashTable(Me.UserInfo, "ライセンス情報", "Name", False).ToString())

            cmd = setDbParameter(cmd, "p_student_only", CInt(getHashTable(Me.SecurityInfo, "更新情報", "StudentOnly", True, 0)))
            cr = New cryptoCtrl()
            ' The MAC address and the disk serial are encrypted before storage, defaulting to the
            ' all-zero address and an empty serial. The protect key is stored as plain text.
            cmd = setDbParameter(cmd, "p_secA", cr.EncryptString(getHashTable(Me.SecurityInfo, "キー情報A", "MacAddr", False, "00:00:00:00:00:00").ToString(), "CRYPTO_KEY_PLACEHOLDER"))
            cmd = setDbParameter(cmd, "p_secV", cr.EncryptString(getHashTable(Me.SecurityInfo, "キー情報V", "HDDserial", False, String.Empty).ToString(), "CRYPTO_KEY_PLACEHOLDER"))
            cmd = setDbParameter(cmd, "p_protect_key", getHashTable(Me.SecurityInfo, "プロテクトキー", "ProtectKey", False, String.Empty).ToString())

            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "rowMac=" & getHashTable(Me.SecurityInfo, "キー情報A", "MacAddr", False, "00:00:00:00:00:00").ToString())
            oLog.Write(utils.logCtrl.LOG_ALIGN.laInfo, "encMac=" & cr.EncryptString(getHashTable(Me.SecurityInfo, "キー情報V", "HDDserial", False, String.Empty).ToString(), "CRYPTO_KEY_PLACEHOLDER"))

            cmd.ExecuteNonQuery()

            inst.Commit()
        Catch ex As et7Exception
            If inst IsNot Nothing Then inst.Rollback()
            Throw ex
        Catch ex As Exception
            If inst IsNot Nothing Then inst.Rollback()
            Throw ex
        Finally
            ' The command and the transaction are always released. The connection is closed only
            ' when this method opened it, so the shared conn stays open for its owner.
            DestroyDB(Nothing, cmd, inst)
            If conn Is Nothing Then
                Try
                    If cnn IsNot Nothing Then
                        If cnn.State <> ConnectionState.Closed Then
                            cnn.Close()
                        End If
                        cnn.Dispose()
                        cnn = Nothing
                    End If
                Catch ex As Exception

                End Try
            Else
                ' Comparing DataSource values is how a connection opened here is told apart from
                ' the shared conn.
                If cnn IsNot Nothing AndAlso conn.DataSource <> cnn.DataSource Then
                    Try
                        If cnn IsNot Nothing Then
                            If cnn.State <> ConnectionState.Closed Then
                                cnn.Close()
                            End If
                            cnn.Dispose()
                            cnn = Nothing
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

        End Try

    End Sub

#Region "初期データ（init_key.mdb）"
    ''' <summary>
    ''' インストールIDに該当する初期データ（t_contruct）から契約情報を作成します。
    ''' </summary>
    ''' <returns>該当データがない場合は Nothing</returns>
    Public Shared Function getNewContruct(ByVal pConn As OleDbConnection, ByVal pInitKey As String) As Contruct
        ' Builds a new instance from the t_contruct row matching pInitKey, filling the same keys
        ' that isReadCurData produces. Subject flags go in under the Integer subject codes and
        ' TimeLimit as yyyy/MM/dd text. Only the first matching row is used.
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim ret As Contruct = Nothing

        Try
            cmd = pConn.CreateCommand()
            cmd.CommandText = "SELECT * FROM t_contruct WHERE init_key = @p_init_key"
            cmd = setDbParameter(cmd, "p_init_key", pInitKey)
            dr = cmd.ExecuteReader()
            ' When Read returns False there is no row for this key, and the caller gets Nothing
            ' rather than an exception.
            If dr.Read() = False Then Return Nothing

            ret = New Contruct
            ret.UserInfo.Add("ID", getDataFromDataReader(dr, "id", False, String.Empty))
            ret.UserInfo.Add("Passwd", getDataFromDataReader(dr, "passwd", False, String.Empty))
            ret.UserInfo.Add("Name", getDataFromDataReader(dr, "name", True, String.Empty))
            ret.ContructInfo.Add("isLimitedStudent", getDataFromDataReader(dr, "is_limited_student", True, 0))
            ret.ContructInfo.Add("DP", getDataFromDataReader(dr, "dp", True, 0))
            ret.ContructInfo.Add("DJ", getDataFromDataReader(dr, "dj", True, 0))
            ret.ContructInfo.Add("DH", getDataFromDataReader(dr, "dh", True, 0))
            ret.ContructInfo.Add("TrialDiv", getDataFromDataReader(dr, "trial_div", True, 0))
            ret.SubjectInfo.Add(SUBJECT_CODE_KK, getDataFromDataReader(dr, "kk", True, False))
            ret.SubjectInfo.Add(SUBJECT_CODE_EK, getDataFromDataReader(dr, "ek", True, False))
            ' Date.MinValue is the fallback for time_limit, so an absent value is stored as that
            ' date in text form rather than left out.
            ret.SecurityInfo.Add("TimeLimit", getDataFromDataReader(dr, "time_limit", False, Date.MinValue).ToString("yyyy/MM/dd"))
            ret.SecurityInfo.Add("ServicePack", getDataFromDataReader(dr, "sp_no", True, 0))
            ret.SecurityInfo.Add("StudentOnly", getDataFromDataReader(dr, "student_only", True, 0))
            Return ret
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 384, False, _
                                    "初期データの取得時にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(dr, cmd, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 初期データに契約情報ファイルの作成日時を記録します。
    ''' </summary>
    Public Sub setCreateDate(ByVal pConn As OleDbConnection, ByVal pInitKey As String)
        ' Stamps the current date and time on the row identified by pInitKey. A key that matches
        ' no row updates nothing and raises no error, while command failures are wrapped as code
        ' 385.
        Dim cmd As OleDbCommand = Nothing

        Try
            cmd = pConn.CreateCommand()
            cmd.CommandText = "UPDATE t_contruct SET create_date = @p_create_date WHERE init_key = @p_init_key"
            cmd = setDbParameter(cmd, "p_create_date", Now)
            cmd = setDbParameter(cmd, "p_init_key", pInitKey)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 385, False, _
                                    "初期データの更新時にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(Nothing, cmd, Nothing)
        End Try
    End Sub
#End Region

#Region "接続中MDBとのマッチング関連"
    Public Function isConnectiveMDB(ByVal path As String) As Boolean
        ' Decides whether this machine may share the database at path by comparing its own
        ' contract tables with the first t_contruct row there. Returns True only when every check
        ' passes; otherwise it throws a warning, code 63, that names the mismatch. A missing file,
        ' an empty table and an OleDb failure give critical codes 194, 196 and 195.
        Dim fi As FileInfo = Nothing
        Dim cnn As OleDbConnection = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing
        Dim symbol As RUN_SYMBOL = RUN_SYMBOL.Standard

        Dim isDPfree As Boolean
        Dim isDPpay As Boolean

        ' The first block only confirms that the file exists. Its own missing-file warning is
        ' rewrapped as critical code 194, with the warning as inner exception.
        Try
            fi = New FileInfo(path)

            If fi.Exists = False Then
                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 62, False, _
                                        "ファイル[" & path & "]が存在しません。ご確認ください。", _
                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
            End If
        Catch ex As et7Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 194, False, _
                                    "ネットワーク接続先ファイルの確認中にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 194, False, _
                                    "ネットワーク接続先ファイルの確認中にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            If fi IsNot Nothing Then fi = Nothing
        End Try

        Try
            cnn = ConnectToMDB(cnn, path)

            cmd = cnn.CreateCommand()
            cmd.CommandText = "SELECT * FROM t_contruct "

            dr = cmd.ExecuteReader()

            If dr.Read() Then
                ' A row whose time_limit is before today is refused; the limit day itself is still
                ' accepted.
                If getDataFromDataReader(dr, "time_limit", False, DateTime.MinValue) < Now().Date Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                            "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                            "接続先のfocus データベースは使用期限が切れています。", _
                                            MessageBoxIcon.Warning, MessageBoxButtons.OK)
                End If

                ' The service pack numbers must be equal. A missing local ServicePack becomes 0
                ' through CInt(Nothing).
                If CInt(getHashTable(Me.SecurityInfo, "更新情報", "ServicePack", True)) <> getDataFromDataReader(dr, "sp_no", False, 0) Then
                    Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                            "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                            "接続先とのサービスパック番号が異なります。", _
                                            MessageBoxIcon.Warning, MessageBoxButtons.OK)
                End If

                ' student_only is read into a RUN_SYMBOL so it can be compared with getRunMode
                ' directly.
                symbol = getDataFromDataReader(dr, "student_only", False, 0)

                ' In Child mode the remote student_only must be Standard or Julius, and any other
                ' value, Child included, is refused. In every other mode the two values must be
                ' equal, and the unit checks below also apply.
                Select Case Me.getRunMode
                    Case RUN_SYMBOL.Child
                        Select Case symbol
                            Case RUN_SYMBOL.Standard, RUN_SYMBOL.Julius
                                '動作モードがジュリウスカリキュラム有り版の場合STD-DBでも可とする
                            Case Else
                                '動作モードが生徒専用時は生徒専用時とのみ接続
                                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                        "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                        "接続先との契約形態が異なります。", _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
                        End Select
                    Case Else
                        If symbol <> Me.getRunMode Then
                            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                    "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                    "接続先との契約形態が異なります。", _
                                                    MessageBoxIcon.Warning, MessageBoxButtons.OK)
                        End If

                        ' Each unit check refuses only when the remote database has something this
                        ' machine lacks: local 0 against remote 1 for the student limit, DJ and
                        ' DH; local 0 against any positive remote DP; and a local subject flag
                        ' below the remote one for KK and EK. Having more than the remote is
                        ' always allowed.
                        If CInt(getHashTable(Me.ContructInfo, "契約情報", "isLimitedStudent", True)) = 0 Then
                            If getDataFromDataReader(dr, "is_limited_student", False, 0) = 1 Then
                                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                        "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                        "このパソコンは登録人数20" & LIMITED_STUDENTS & "の契約です。登録人数が" & NON_LIMITED_STUDENTS & "のデータベースへアクセスすることはできません。", _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
                            End If
                        End If

                        ' DP is compared only as present or absent, so two different positive DP
                        ' values are accepted.
                        isDPfree = (CInt(getHashTable(Me.ContructInfo, "契約情報", "DP", True)) > 0)
                        isDPpay = (getDataFromDataReader(dr, "dp", False, 0) > 0)

                        If isDPfree = False Then
                            '小が無ければ小系は0を確認
                            If isDPpay = True Then
                                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                        "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                        "接続先との" & CONTRUCTED_DP & "学生ユニット契約が異なります。", _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
                            End If
                        End If

                        If CInt(getHashTable(Me.ContructInfo, "契約情報", "DJ", True)) = 0 Then
                            If getDataFromDataReader(dr, "dj", False, 0) = 1 Then
                                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                        "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                        "このパソコンには中学生ユニットがない為、中学生ユニットがあるデータベースへアクセスすることはできません。", _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
                            End If
                        End If

                        If CInt(getHashTable(Me.ContructInfo, "契約情報", "DH", True)) = 0 Then
                            If getDataFromDataReader(dr, "dh", False, 0) = 1 Then
                                Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                        "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                        "このパソコンには高校生ユニットがない為、高校生ユニットがあるデータベースへアクセスすることはできません。", _
                                                        MessageBoxIcon.Warning, MessageBoxButtons.OK)
                            End If
                        End If

                        ' These subject lookups pass the code as text, so they use the String
                        ' overload of getHashTable, which finds only entries stored under a String
                        ' key. When there is none, the result is Nothing and CInt turns it into 0.
                        If CInt(getHashTable(Me.SubjectInfo, "教科情報", SUBJECT_CODE_KK.ToString(), True)) < getDataFromDataReader(dr, "kk", False, 0) Then
                            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                    "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                    "接続先とのPLUSユニット（" & CONTRUCTED_KK & "）契約が異なります。", _
                                                    MessageBoxIcon.Warning, MessageBoxButtons.OK)
                        End If

                        If CInt(getHashTable(Me.SubjectInfo, "教科情報", SUBJECT_CODE_EK.ToString(), True)) < getDataFromDataReader(dr, "ek", False, 0) Then
                            Throw New et7Exception(et7Exception.ERROR_DIV.Warning, 63, False, _
                                                    "ネットワーク接続先のデータベースにアクセスできません。" & vbNewLine & _
                                                    "接続先とのPLUSユニット（" & CONTRUCTED_EK & "）契約が異なります。", _
                                                    MessageBoxIcon.Warning, MessageBoxButtons.OK)
                        End If
                End Select
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 196, False, _
                                        "ネットワーク接続先データベースの契約情報の取得に失敗しました。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If

            Return True

        Catch ex As et7Exception
            Throw ex
        Catch ex As OleDb.OleDbException
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 195, False, _
                                    "ネットワーク接続の確立中にエラーが発生しました。" & vbNewLine & _
                                    "このデータベースはフォーカス用のファイルではない可能性があります。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK)
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 195, False, _
                                    "ネットワーク接続の確立中にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            ' The connection opened in this method is disconnected whether the checks pass or
            ' throw.
            fi = DestroyObject(fi)
            DestroyDB(dr, cmd)
            DisconnectMDB(cnn)
        End Try

    End Function

    Public Function isExistsContruct(ByVal pContructName As String, ByVal isMultiValues As Boolean) As Boolean
        ' With isMultiValues, any positive value counts as present; without it, only the exact
        ' value 1 does. For example, a stored 2 gives True in the first mode and False in the
        ' second. A missing key gives False.
        Try
            If Me.ContructInfo.Contains(pContructName) Then
                If isMultiValues Then
                    Return (CInt(Me.ContructInfo.Item(pContructName)) > 0)
                Else
                    Return (CInt(Me.ContructInfo.Item(pContructName)) = 1)
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 教科プラスに関するレコードが存在するか
    ''' </summary>
    ''' <param name="pConn">チェック対象のコネクション（マスタＤＢである必要有り）</param>
    Public Shared Function isExistsPlus(ByVal pConn As OleDbConnection) As Boolean
        ' Counts m_subject rows with codes 26 and 27, the same codes as SUBJECT_CODE_EK and
        ' SUBJECT_CODE_KK. pConn must point at the master database, which holds m_subject.
        Dim cmd As OleDbCommand = Nothing
        Dim dr As OleDbDataReader = Nothing

        Try
            cmd = pConn.CreateCommand()
            cmd.CommandText = "SELECT COUNT(*) AS cnt FROM m_subject WHERE subject_code IN (26,27) "
            dr = cmd.ExecuteReader()

            If dr.Read() Then
                Return (getDataFromDataReader(dr, "cnt", False, 0) > 0)
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 295, False, _
                                        "教科情報の取得中にエラーが発生しました。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If
        Catch ex As et7Exception
            Throw ex
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 295, False, _
                                    "教科情報の取得中にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        Finally
            DestroyDB(dr, cmd)
        End Try
    End Function

    Public Function getMDBmatchStatus() As AUTH_RESULTS
        Return AUTH_RESULTS.OK
    End Function

    Public Function getLimitedStudentCount() As Integer
        ' The isLimitedStudent value is multiplied by 10, so a value of 2 allows 20 students. Zero
        ' or less means no limit and is returned as Integer.MaxValue, so callers can compare
        ' counts with no special case. The missing-key exception raised inside is caught by the
        ' same handler, so callers receive code 23 with code 22 as inner exception.
        Try
            If Me.ContructInfo.Contains("isLimitedStudent") Then
                If CInt(Me.ContructInfo.Item("isLimitedStudent")) > 0 Then
                    '制限有り
                    Return CInt(Me.ContructInfo.Item("isLimitedStudent")) * 10
                Else
                    '制限無し
                    Return Integer.MaxValue
                End If
            Else
                Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 22, False, _
                                        "生徒の制限人数取得時にエラーが発生しました。", _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 23, False, _
                                    "生徒の制限人数取得時にエラーが発生しました。", _
                                    MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
        End Try
    End Function

    Public Function getDPinfo() As CONTRUCT_DP_DETAIL
        ' Casts the DP value directly to CONTRUCT_DP_DETAIL; for example, 3 gives Junior3. A
        ' missing key gives None, and numbers outside 0 to 4 come back as unnamed enum values.
        Try
            If Me.ContructInfo.Contains("DP") Then
                Return CType(CInt(Me.ContructInfo.Item("DP")), CONTRUCT_DP_DETAIL)
            Else
                Return CONTRUCT_DP_DETAIL.None
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function getTrialDiv() As TRIAL_DIV
        ' Reads TrialDiv from the contract table with 0 (NotDemo) as the default. Any error,
        ' including a non-numeric value, ends in the empty catch, and the function then returns
        ' its default, NotDemo.
        Try
            Return CInt(getHashTable(Me.vContrutInfo, "契約情報", "TrialDiv", True, 0))
        Catch ex As Exception
        End Try
    End Function


#End Region

    Public Sub backup()
        ' Copies the system file over the backup that recovery restores from. Does nothing when
        ' the system file is missing, and ignores any copy error.
        Try
            If File.Exists(getSystemFilePath()) = False Then Exit Sub
            If Directory.Exists(getfocusPath() & "\focusBacks") = False Then Directory.CreateDirectory(getfocusPath() & "\focusBacks")
            File.Copy(getSystemFilePath(), getWindowsDrive() & "\focus\focusBacks\focus-s.vxd", True)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub recovery()
        ' Overwrites the system file with the backup copy when one exists. Errors are swallowed,
        ' so callers such as isGetData cannot tell whether anything was restored.
        Try
            If File.Exists(getWindowsDrive() & "\focus\focusBacks\focus-s.vxd") = False Then Exit Sub
            File.Copy(getWindowsDrive() & "\focus\focusBacks\focus-s.vxd", getSystemFilePath(), True)
        Catch ex As Exception

        End Try
    End Sub

    Public Function updateByFile(ByVal pPath As String) As Boolean
        ' Applies a plain Shift_JIS update file line by line. Each 'timelimit=' line with a valid
        ' date replaces TimeLimit and is written out at once through isSetData. Returns True when
        ' at least one line was applied, and False when the file is missing or nothing matched.
        Dim oneLine As String = String.Empty
        Dim isUpdated As Boolean
        Dim vals As String = String.Empty

        Dim updateFlg As Boolean = False

        isUpdated = False

        Try
            If File.Exists(pPath) = False Then
                '指定のファイルが存在しない
                updateByFile = False
                Exit Function
            End If

            Using sr As StreamReader = New StreamReader(pPath, System.Text.Encoding.GetEncoding("Shift_JIS"))

                oneLine = sr.ReadLine()
                ' VB treats Nothing as equal to String.Empty, so the loop stops at the end of the
                ' file and also at the first blank line; lines after a blank line are never read.
                Do Until oneLine = String.Empty

                    updateFlg = False

                    'タイムリミット案件の判定
                    If oneLine.Substring(0, LIMIT_ITEM.Length).ToUpper() = LIMIT_ITEM.ToUpper() Then
                        vals = oneLine.Replace(LIMIT_ITEM, String.Empty)

                        If IsDate(vals) Then
                            If Me.vSecurityInfo.Contains("TimeLimit") Then
                                Me.vSecurityInfo("TimeLimit") = vals
                            Else
                                Me.vSecurityInfo.Add("TimeLimit", vals)
                            End If
                            updateFlg = True
                        End If
                    End If

                    If updateFlg = True Then
                        ' Each applied line triggers its own isSetData, so the file is rewritten
                        ' once per matching line, and LastAccess and MacAddr are refreshed each
                        ' time.
                        isSetData()
                        updateFlg = False
                        isUpdated = True
                    End If

                    oneLine = sr.ReadLine()
                Loop

                sr.Close()
            End Using

            updateByFile = isUpdated
        Catch ex As Exception

        End Try
    End Function

End Class

End Namespace
