' Runs a one-shot setup. On load it reads command entries from setup.cfg beside the executable
' into vScripts and resolves the lsdt and materials folder paths. On the first idle pass after
' loading it executes the entries, reports the outcome and closes the form. vIsInitializing and
' vIsProcessing make the Idle handler wait for Load to finish and act only once. Folder paths come
' first from focus-sdata.cfg, then from the m_config table of focus-s.mdb for any still empty,
' then from fixed defaults on the Windows drive.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.IO

Public Class frmMain

    ''構成ファイル処理中フラグ
    Private vIsProcessing As Boolean = False

    ''初期化中フラグ
    Private vIsInitializing As Boolean = False

    ''処理内容
    Private vScripts As ArrayList = Nothing

    ''処理開始可フラグ
    Private vCanProcessing As Boolean = False

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vReader As StreamReader = Nothing
        Dim vLine As String = String.Empty
        Try
            vIsInitializing = True

            ss.Visible = True

            ''構成ファイルから処理内容を読み込み
            AddHandler Application.Idle, AddressOf onIdle

            If File.Exists(Application.StartupPath & "\setup.cfg") = True Then
                vReader = New StreamReader(Application.StartupPath & "\setup.cfg", System.Text.Encoding.GetEncoding("Shift_JIS"))
                vScripts = New ArrayList
                vLine = vReader.ReadLine

                ' Reading stops at end of file or at the first blank line, because a Nothing from
                ' ReadLine also compares equal to String.Empty, so lines after a blank line are
                ' never read. Entries for which createItem returns Nothing are skipped.
                Do Until vLine = String.Empty
                    Dim vItem As commandItem = commandItem.createItem(vLine, lblInfo)
                    If vItem IsNot Nothing Then vScripts.Add(vItem)
                    vLine = vReader.ReadLine
                Loop
                vReader.Close()
                vReader = CType(DestroyObject(vReader), StreamReader)

                ' Set only when setup.cfg exists and was read without error; otherwise onIdle
                ' closes the form without running anything or showing a completion message.
                vCanProcessing = True
            End If

            getPublicFolderPath()

        Catch ex As Exception
            MessageBox.Show("エラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Cleared even after an error, so the next Idle event reaches onIdle's body, which
            ' then closes the form.
            vIsInitializing = False
        End Try
    End Sub

    Private Sub onIdle(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim vCommand As commandItem

        If vIsInitializing = True Then
            Exit Sub
        End If

        If vIsProcessing = True Then
            Exit Sub
        End If

        Try

            ' Set before the vCanProcessing check and never cleared, so every later Idle event
            ' exits at the check above and the body below runs only once.
            vIsProcessing = True

            If vCanProcessing = False Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' Entries run in file order; the first exception skips the remaining entries and goes
            ' to the error message.
            For Each vCommand In vScripts
                vCommand.Execute(pBar, tsl)
            Next

            MessageBox.Show("セットアップが完了しました。", "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show("セットアップ中にエラーが発生しました。" & vbCrLf & ex.Message, "focus セットアップ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
            ' Runs after success, after an error and after the vCanProcessing exit alike, so the
            ' form always closes after its single pass.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 公開フォルダーのパスを取得します。
    ''' </summary>
    Private Sub getPublicFolderPath()
        Dim vCon As OleDbConnection = Nothing

        Try
            If File.Exists(commandItem.getWindowsDrive & "\focus\focus-sdata.cfg") = True Then

                ''公開フォルダーのパスを取得
                LsdtPath = getConfigLine("lsdt")
                materialPath = getConfigLine("materials")

            End If

            ' For example, if focus-sdata.cfg gives lsdt but no materials entry, only
            ' material_path is read from the database; if the database file is absent too,
            ' materialPath becomes the Windows drive followed by "\focus資料".
            If LsdtPath = String.Empty OrElse materialPath = String.Empty Then
                ''公開フォルダーのパスを取得
                If System.IO.File.Exists(commandItem.getWindowsDrive & "\focus\focus-s.mdb") = True Then
                    Try
                        vCon = ConnectToMDB(vCon, commandItem.getWindowsDrive & "\focus\focus-s.mdb")
                        If vCon Is Nothing = False Then
                            If LsdtPath = String.Empty Then
                                LsdtPath = getConfigLineFromDB(vCon, "lsdt_path")
                            End If
                            If materialPath = String.Empty Then
                                materialPath = getConfigLineFromDB(vCon, "material_path")
                            End If
                        End If

                    Catch ex As Exception
                    Finally
                        ' The connection is opened and released in this method;
                        ' getConfigLineFromDB only uses it.
                        DisconnectMDB(vCon)
                        If vCon IsNot Nothing Then
                            vCon.Dispose()
                        End If
                        vCon = Nothing
                    End Try
                End If
            End If

            ' Reached when both sources left a value empty; errors above are swallowed, so these
            ' defaults still apply after a failure.
            If LsdtPath = String.Empty Then
                LsdtPath = commandItem.getWindowsDrive & "\plsdt"
            End If
            If materialPath = String.Empty Then
                materialPath = commandItem.getWindowsDrive & "\focus資料"
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' コンフィグファイルから、パラメタの値を取得します。
    ''' </summary>
    ''' <param name="pDataName">パラメタ名</param>
    Private Function getConfigLine(ByVal pDataName As String) As String
        Dim vReader As StreamReader = Nothing
        Dim vBuf As String = String.Empty
        Dim vExistDataLine As String = String.Empty

        ' Reopens the file for each name. A line matches if it starts with "name=", its
        ' value is the line with "name=" removed, and the last match wins. For example,
        ' "lsdt=D:\plsdt" gives "D:\plsdt". Any error returns empty so the caller falls back.
        Try
            vReader = New StreamReader(commandItem.getWindowsDrive & "\focus\focus-sdata.cfg", System.Text.Encoding.GetEncoding("Shift_JIS"))
            vBuf = vReader.ReadLine

            ' Replace removes every occurrence of "name=", not only the prefix, so "lsdt=X\lsdt=Y"
            ' yields "X\Y".
            Do Until vBuf = String.Empty
                If vBuf.StartsWith(pDataName & "=") Then
                    vExistDataLine = vBuf.Replace(pDataName & "=", String.Empty)
                End If
                vBuf = vReader.ReadLine
            Loop

            Return vExistDataLine

        Catch ex As Exception
            Return String.Empty
        Finally
            If vReader Is Nothing = False Then
                Try
                    vReader.Close()
                Catch ex As Exception

                End Try
                vReader.Dispose()
                vReader = Nothing
            End If

        End Try
    End Function

    ''' <summary>
    ''' フォーカスDB(mdb)から、パラメタの値を取得します。
    ''' </summary>
    ''' <param name="pConn">コネクション</param>
    ''' <param name="pDataName">パラメタ名</param>
    Private Function getConfigLineFromDB(ByVal pConn As OleDbConnection, ByVal pDataName As String) As String
        Dim vCmd As OleDbCommand = Nothing
        Dim vReader As OleDbDataReader = Nothing

        Try
            vCmd = pConn.CreateCommand()
            ' The parameter name is used directly as the column name; only the first row of
            ' m_config is read, and a table with no rows gives empty.
            vCmd.CommandText = "SELECT " & pDataName & " FROM m_config"
            vReader = vCmd.ExecuteReader()
            If vReader.Read() Then
                Return getDataFromDataReader(vReader, pDataName, True, String.Empty)
            End If

            Return String.Empty

        Catch ex As Exception
            Return String.Empty
        Finally
            ' Releases the reader and command only; the connection stays open for the caller to
            ' close.
            DestroyDB(vReader, vCmd)
        End Try
    End Function
End Class
