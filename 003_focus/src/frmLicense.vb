' Shows a licence notice form that tells the user why the program is locked and how to reach
' support. The caller sets AuthResultType before the form loads, because the Load handler turns
' that value into the message text. getProtectKeyPhrase builds a dash-separated key from this
' machine's MAC address, disk volume serial and an encrypted time value. It builds a new key when
' security info holds none, and otherwise splits a stored key back into those parts, keeping them
' in shared fields.
Imports System.Text
Imports System.IO
Imports System.Data.OleDb
Imports focus.forms.modFormCommon
Imports focus.utils
Imports focus.modCommon
Imports focus.contructs.Contruct
Public Class frmLicense
    Private Enum WEB_RESPONSE_CODE
        Registered = 0      'ライセンス登録完了(初回登録)
        LicenseNotFound = 1 'ライセンスキーが存在しません。
        IllegalLicense = 2  'ライセンスキーがすでに存在する場合に、ライセンスがプロテクトキーと一致しない場合
        IllegalKey = 3      'プロテクトキーが空である場合
        DataBaseError = 4   'DB接続エラー
        GlobalError = 5     'その他エラー
        AlreadyRegistered = 6    'すでにライセンス登録されている場合
        NotMatchHW = 7          '過去に登録されている事のあるライセンスキーにてアクセスした場合で、ハードウェア値が異なる場合
    End Enum

    '2010-06-03 侵害対応 START　
    Private Const FORM_TITLE As String = "focus ライセンス取得のご案内"
    ''' <summary>
    ''' Read by getMessage during Load, so it must be assigned before the form is shown.
    ''' </summary>
    Private vAuthResultType As AUTH_RESULTS = AUTH_RESULTS.OK
    ''' <summary>
    ''' These three fields are filled by getProtectKeyPhrase, either from the hardware or from the
    ''' stored key, so they hold values only after it has run.
    ''' </summary>
    Private vHDDserial As String = String.Empty
    Private vMacAddr As String = String.Empty
    Private vTotalTimeValue As Integer = 0
    Private vIsWarningQuit As Boolean = True

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Property AuthResultType() As AUTH_RESULTS
        Get
            Return vAuthResultType
        End Get
        Set(ByVal value As AUTH_RESULTS)
            vAuthResultType = value
        End Set
    End Property

    Private Sub frmLicense_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the labels from the authentication result and the support contact helpers, with a wait
    ''' cursor shown until it finishes.
    ''' </summary>
    Private Sub frmLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim vComputerDate As String = String.Empty
        Try
            Cursor = Cursors.WaitCursor
            Call InitializeForm(Me, FORM_TITLE, conn, False)
            If Not oSys Is Nothing Then
                '日付表示
                Try
                    vComputerDate = oSys.getUserLicenseID & " "
                Catch ex As Exception
                End Try
            End If
            lblDate.Text = vComputerDate & Now.ToString("yyyy/MM/dd")
            lblSupportName.Text = getSupportName(False)
            lblMessage.Text = getMessage()

            lblOpen.Text = getEsupportOpen(False)
            lblFAX.Text = getEsupportFax(False)
            ' The offline group is usable only when the system file exists on disk.
            grpOffline.Enabled = File.Exists(getSystemFilePath)
        Catch ex As Exception
            Throw ex
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' 認証エラー発生時のメッセージを返す。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getMessage() As String
        Try
            Select Case vAuthResultType
                Case AUTH_RESULTS.IllegalOperationForDate
                    Return "コンピューターの日付の設定について不整合が発見されました。" & vbCrLf & _
                    "コンピューターの日付をご確認のうえ、サポートまでご連絡ください。"
                Case AUTH_RESULTS.NotFileExists
                    Return "focusのシステムファイルが破損しています。" & vbCrLf & _
                    "focusを再インストールする必要があります。"
                ' Any other result is shown with its numeric enum value, so support can tell which
                ' lock occurred.
                Case Else
                    Return "focusがロックされています。" & vbCrLf & _
                    "（コード=" & CInt(vAuthResultType).ToString & "）"
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function getProtectKeyPhrase() As String
        Dim vStrBuilder As StringBuilder = Nothing
        Dim vMac As String = String.Empty
        Dim vHDDBuildStr As String = String.Empty
        Dim vProtectKey As String = String.Empty
        Dim vValue As String = String.Empty
        Dim vConvert As transCharCtrl = Nothing

        Try
            vStrBuilder = New StringBuilder
            vConvert = New transCharCtrl
            '2010-05-25 侵害対応
            vValue = getHashTable(oSys.SecurityInfo, _
                "プロテクトキー", "ProtectKey", False, _
                String.Empty).ToString

            ' With no stored key a new one is composed; otherwise the stored key is reused and
            ' decomposed.
            If vValue = String.Empty Then
                '2010-06-03 侵害対応 START　
                vMacAddr = getMacAddress()
                vMac = vMacAddr.Replace(":", String.Empty)
                vMac = vConvert.EncryptoDecrypto(transCharCtrl.ENCRYPTO_MODE.emEncrypto, vMac)
                ' The dashes go in after the MAC has been encrypted, so they split the encrypted
                ' text rather than the raw address.
                vMac = vMac.Insert(4, "-")
                vMac = vMac.Insert(9, "-")
                '先頭の12桁にMAC
                vStrBuilder.Append(vMac)
                vStrBuilder.Append("-")

                vHDDserial = getHDDvolSerial(True)
                vHDDBuildStr = vHDDserial.Insert(4, "-")
                '概ね4-8桁がシリアル
                vStrBuilder.Append(vHDDBuildStr)

                ' The sum is at most 23+59+59=141, so the "0000" format always yields four digits;
                ' at 10:20:30 it gives 60, which becomes "0060" before encryption.
                vTotalTimeValue = Now.Hour + Now.Minute + Now.Second
                '20桁目からが秘密キー(4桁, WINTEGERの最大値は4バイトに収まっている）
                vStrBuilder.Append("-")
                '2010-07-05 V1.3.0　侵害対応
                vStrBuilder.Append(vConvert.EncryptoDecrypto(transCharCtrl.ENCRYPTO_MODE.emEncrypto, _
                vTotalTimeValue.ToString("0000")))
            Else
                ' The stored key is returned exactly as saved; only the copy with dashes removed
                ' is parsed.
                vStrBuilder.Append(vValue)

                ' Parsing needs at least 24 characters once dashes are removed: 0-11 are the MAC,
                ' 12-19 the disk serial and 20-23 the time value. A shorter key makes Substring
                ' throw, and that exception is rethrown to the caller.
                vValue = vValue.Replace("-", String.Empty)
                '2010-07-05 V1.3.0
                vMacAddr = vConvert.EncryptoDecrypto(transCharCtrl.ENCRYPTO_MODE.emDecrypto, vValue.Substring(0, 12))
                ' Each insert shifts later characters, so the positions 2, 5, 8, 11 and 14 turn
                ' "AABBCCDDEEFF" into "AA:BB:CC:DD:EE:FF".
                vMacAddr = vMacAddr.Insert(2, ":")
                vMacAddr = vMacAddr.Insert(5, ":")
                vMacAddr = vMacAddr.Insert(8, ":")
                vMacAddr = vMacAddr.Insert(11, ":")
                vMacAddr = vMacAddr.Insert(14, ":")
                vHDDserial = vValue.Substring(12, 8)
                ' If the decrypted time text is not an integer, the error is ignored and
                ' vTotalTimeValue keeps its earlier value.
                Try
                    '2010-07-05 V1.3.0
                    vTotalTimeValue = Integer.Parse( _
                    vConvert.EncryptoDecrypto(transCharCtrl.ENCRYPTO_MODE.emDecrypto, _
                    vValue.Substring(20, 4)))
                Catch ex As Exception
                End Try
            End If
            Return vStrBuilder.ToString
        Catch ex As Exception
            Throw ex
        Finally
            If Not vConvert Is Nothing Then
                vConvert = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Moves focus forward once a text box is full and the caret sits at its end, so typing can
    ''' continue straight into the next field.
    ''' </summary>
    Private Sub isGotoNext(ByVal t As TextBox)
        If t.Text.Length >= t.MaxLength AndAlso t.SelectionStart = t.Text.Length Then
            Me.SelectNextControl(t, True, True, True, True)
        End If
    End Sub

    '2010-06-03 侵害対応 END　
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closing errors are swallowed, so the button never raises an exception out of the form.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
