' Carries the identity and settings of one application (names, version, service pack text, backup
' count, a message ResourceManager and an icon name) and builds values from them. getAplTitle
' composes the displayed title, and the shared getSPinfo formats a service pack suffix that can be
' stored in SpInfo. The registry helpers root every key under HKEY_CURRENT_USER at Software, then
' ProductionName, then SystemName, so both names must be set before any registry call.
' getRegistryData and setRegistryData open that key through getUserRegistory and close it
' themselves.
Imports System.Text
Imports Microsoft.Win32

'*********************************************************************************
' システム情報定数セットクラス
'
' @Class Name : systemInfoItem.vb
' @Version    : 1.00
' @Creation Date  : 2008.12.6
' @Last Update Date :
' @Class Description
'
'
'*********************************************************************************

Public Class systemInfoItem

    ''' <summary>
    ''' Top of the per-user path; getUserRegistory appends ProductionName and SystemName below it.
    ''' </summary>
    Private Const REG_KEY As String = "Software"          'レジストリキー

    ''' <summary>
    ''' Lowest fixed level of the registry path; any subkey passed to getUserRegistory goes below
    ''' it.
    ''' </summary>
    Private vSystemName As String = String.Empty            'システム名称
    Private vAplTitle As String = String.Empty          'アプリケーションタイトル名
    ''' <summary>
    ''' Middle level of the registry path, between Software and SystemName.
    ''' </summary>
    Private vProductionName As String = String.Empty    '製品名
    Private vProductVersion As String = String.Empty    '製品バージョン
    ''' <summary>
    ''' Appended directly after the version in getAplTitle, so it needs its own leading separator,
    ''' as getSPinfo output has.
    ''' </summary>
    Private vSpInfo As String = String.Empty            'サービスパック情報
    Private vDebugTitle As String = String.Empty        'デバッグショートカット名
    ''' <summary>
    ''' Defaults to 5, the same value as the constructor's optional argument, so both ways of
    ''' building the object agree.
    ''' </summary>
    Private vBackupRotationTimes As Integer = 5       'バックアップ回転数
    ''' <summary>
    ''' Only stored and handed back; this class makes no lookups with it.
    ''' </summary>
    Private vMsgRm As System.Resources.ResourceManager = Nothing    'メッセージ管理リソースマネージャ
    Private vCommonIconName As String = String.Empty            '共通アイコン

    '*********************************************************************************
    '
    ' 機能Summary    : システム名称プロパティー
    ' 機能Description : システム名称を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property SystemName() As String
        Get
            Return vSystemName
        End Get
        Set(ByVal value As String)
            vSystemName = value
        End Set
    End Property

    '*********************************************************************************
    '
    ' 機能Summary    : アプリケーションタイトル名プロパティー
    ' 機能Description : アプリケーションタイトル名を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property AplTitle() As String
        Get
            Return vAplTitle
        End Get
        Set(ByVal value As String)
            vAplTitle = value
        End Set
    End Property

    '*********************************************************************************
    '
    ' 機能Summary    : 製品名プロパティー
    ' 機能Description : 製品名を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property ProductionName() As String
        Get
            Return vProductionName
        End Get
        Set(ByVal value As String)
            vProductionName = value
        End Set
    End Property


    '*********************************************************************************
    '
    ' 機能Summary    : 製品バージョンプロパティー
    ' 機能Description : 製品バージョンを取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property ProductVersion() As String
        Get
            Return vProductVersion
        End Get
        Set(ByVal value As String)
            vProductVersion = value
        End Set
    End Property

    '*********************************************************************************
    '
    ' 機能Summary    : サービスパック情報プロパティー
    ' 機能Description : サービスパック情報を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property SpInfo() As String
        Get
            Return vSpInfo
        End Get
        Set(ByVal value As String)
            vSpInfo = value
        End Set
    End Property

    '*********************************************************************************
    '
    ' 機能Summary    : デバックショートカットプロパティー
    ' 機能Description : デバックショートカット名を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property DebugTitle() As String
        Get
            Return vDebugTitle
        End Get
        Set(ByVal value As String)
            vDebugTitle = value
        End Set
    End Property

    '*********************************************************************************
    '
    ' 機能Summary    : バックアップ回転数プロパティー
    ' 機能Description : バックアップ回転数を取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property BackupRotationTimes() As Integer
        Get
            Return vBackupRotationTimes
        End Get
        Set(ByVal value As Integer)
            vBackupRotationTimes = value
        End Set
    End Property
    '*********************************************************************************
    '
    ' 機能Summary    : メッセージリストリソースマネージャプロパティー
    ' 機能Description : メッセージリストリソースマネージャを取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property MsgRm() As System.Resources.ResourceManager
        Get
            Return vMsgRm
        End Get
        Set(ByVal value As System.Resources.ResourceManager)
            vMsgRm = value
        End Set
    End Property


    '*********************************************************************************
    '
    ' 機能Summary    : 共通アイコンプロパティー
    ' 機能Description : 共通アイコンを取得、設定する
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Property CommonIconName() As String
        Get
            Return vCommonIconName
        End Get
        Set(ByVal value As String)
            vCommonIconName = value
        End Set
    End Property


    '*********************************************************************************
    '
    ' 機能Summary    : コンストラクタ
    ' 機能Description :
    '                   各種プロパティーの初期化を行う
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Sub New(ByVal pSystemName As String, ByVal pApltitle As String, ByVal pProductionName As String, ByVal pProductVersion As String, ByVal pSpInfo As String, ByVal pDebugTitle As String, ByVal pMsgRm As System.Resources.ResourceManager, ByVal pCommonIconName As String, Optional ByVal pBackupRotationTimes As Integer = 5)
        ' Plain assignments in parameter order; no argument is checked, so Nothing values are
        ' stored as given.
        Try
            vSystemName = pSystemName
            vAplTitle = pApltitle
            vProductionName = pProductionName
            vProductVersion = pProductVersion
            vSpInfo = pSpInfo
            vDebugTitle = pDebugTitle
            vBackupRotationTimes = pBackupRotationTimes
            vMsgRm = pMsgRm
            vCommonIconName = pCommonIconName
        Catch ex As Exception

        End Try
    End Sub

    '*********************************************************************************
    '
    ' 機能Summary    : アプリケーションタイトル名を取得する
    ' 機能Description :   アプリケーションタイトルを作成する。
    '                     アプリケーションタイトル名＋バージョン＋SPの形式で作成される
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Function getAplTitle() As String
        Dim vNewString As System.Text.StringBuilder = Nothing
        Dim vRet As String = Nothing
        Try

            vNewString = New System.Text.StringBuilder()

            ' The result is the title, one space, the version, and then SpInfo with no separator.
            ' For AplTitle "App", ProductVersion "1.2" and SpInfo "- SP3", the result is "App 1.2-
            ' SP3".
            vNewString.Append(vAplTitle)
            vNewString.Append(" ")
            ' ProductVersion must not be Nothing here, since ToString is called on it.
            vNewString.Append(vProductVersion.ToString())
            ' In Visual Basic, an empty or Nothing SpInfo compares equal to String.Empty, so
            ' either one adds nothing.
            If Me.vSpInfo <> String.Empty Then
                vNewString.Append(vSpInfo)
            End If
            vRet = vNewString.ToString()
        Catch ex As Exception
            Throw ex
        End Try
        Return vRet
    End Function

    '*********************************************************************************
    '
    ' 機能Summary    : SPを設定する
    ' 機能Description :  SP+バージョン番号　の形式で返します。
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Shared Function getSPinfo(ByVal pSpNum As Integer, ByVal pSymbol As String) As String
        Try
            ' The symbol comes first, then a space, "SP" and the number: getSPinfo(3, "-") returns
            ' "- SP3".
            Return pSymbol + " SP" + pSpNum.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '*********************************************************************************
    '
    ' 機能Summary    : ユーザー環境を返す
    ' 機能Description :
    '                   パスが存在している場合はレジストリキーを返し、存在しない場合は作成します。
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Function getUserRegistory(ByVal subkey As String) As Microsoft.Win32.RegistryKey
        Dim vRet As Microsoft.Win32.RegistryKey
        Dim vRegKey As String = String.Empty
        Try
            ' For ProductionName "P", SystemName "S" and subkey "Opt", the path is
            ' Software\P\S\Opt; a Nothing subkey stops at Software\P\S.
            vRegKey = REG_KEY + "\" + vProductionName + "\" + vSystemName
            If subkey IsNot Nothing Then
                vRegKey += "\" + subkey
            End If
            ' CreateSubKey opens the key if it exists and otherwise creates each missing level,
            ' returning the key writable. The caller owns the returned key and must dispose it.
            vRet = Registry.CurrentUser.CreateSubKey(vRegKey)
        Catch ex As Exception
            ' Registry errors, such as lacking permission to create the key, reach the caller.
            Throw ex
        End Try
        Return vRet
    End Function

    '*********************************************************************************
    '
    ' 機能Summary    : レジストリデータを取得する
    ' 機能Description :
    '                   パスが存在している場合はレジストリデータを返し、存在しない場合はデフォルト値を返します。
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Function getRegistryData(ByVal pRegPath As String, ByVal pKeyName As String, ByVal pDefaultValue As Integer) As Integer
        Dim vRet As Integer
        Try
            ' The key is opened through getUserRegistory, so even a read creates the key path if
            ' it is absent; Using closes the key afterwards.
            Using vRegKey As Microsoft.Win32.RegistryKey = Me.getUserRegistory(pRegPath)
                ' GetValue returns pDefaultValue when the name is absent. A stored string such as
                ' "800", the form setRegistryData writes, is converted by CInt, and a non-numeric
                ' value makes CInt throw.
                vRet = CInt(vRegKey.GetValue(pKeyName, pDefaultValue))
            End Using
        Catch ex As Exception
            ' A missing key never causes a failure here, since the path is created first; failures
            ' come from registry access or from the conversion.
            Throw ex
        End Try
        Return vRet
    End Function


    '*********************************************************************************
    '
    ' 機能Summary    : レジストリデータを設定する
    ' 機能Description :
    '                   レジストリデータを設定する。
    ' 機能Remarks     :
    '
    '*********************************************************************************
    Public Sub setRegistryData(ByVal pRegPath As String, ByVal pKeyName As String, ByVal pValue As Integer)
        Try
            Using vRegKey As Microsoft.Win32.RegistryKey = Me.getUserRegistory(pRegPath)
                ' The integer is stored as a REG_SZ string rather than a DWORD, for example 800 as
                ' "800", so getRegistryData relies on CInt to turn it back into a number.
                vRegKey.SetValue(pKeyName, pValue.ToString, Microsoft.Win32.RegistryValueKind.String)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
