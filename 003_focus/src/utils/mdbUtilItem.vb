' Copies the application database file, found through getDefaultMdbPath, to backup folders under
' focus on the Windows drive, and copies it back. The single backup is overwritten on every call
' and is the source for recovery. The rotating set keeps numbered copies, shifting older ones up
' before the current file becomes number 1. A copy is skipped without notice when its source file
' is absent, and IO failures reach the caller. A private helper polls once a second until the
' database's lock file disappears.
Namespace utils
''' <summary>
''' デフォルトMDB関連処理を行うためのクラス
''' </summary>
''' <remarks></remarks>
Public Class mdbUtilItem
    ''' <summary>
    ''' バックアップファイルのデフォルト名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BACKUP_MDB_NAME As String = "focus前回終了時バックアップ.mdbs00"

    ''' <summary>
    ''' 最適化を行う際にデータベースの再構成を行うテンポラリファイルの名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Const COMPACTION_TMP_NAME As String = "focus_tmp.mdb"

    ''' <summary>
    ''' 最適化を行う際に使用するコネクション文字列1
    ''' </summary>
    ''' <remarks></remarks>
    Public Const COMPACTION_CON_STRING1 As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="

    ''' <summary>
    ''' 最適化を行う際に使用するコネクション文字列2
    ''' </summary>
    ''' <remarks></remarks>
    Public Const COMPACTION_CON_STRING2 As String = ";Jet OLEDB:Database Password="

    ''' <summary>
    ''' 60秒だけ相手の応答を待つ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const WAIT_FOR_COMPACT As Integer = 60

    ''' <summary>
    ''' デフォルトMDBをバックアップする
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Backup()
        Dim oDir As System.IO.DirectoryInfo = Nothing
        Dim oFileBackup As System.IO.FileInfo = Nothing

        Try
            oDir = New System.IO.DirectoryInfo(getWindowsDrive() & "\focus\backup")

            If Not oDir.Exists Then
                oDir.Create()
            End If

            oDir = DestroyObject(oDir)

            oFileBackup = New System.IO.FileInfo(getDefaultMdbPath())

            If oFileBackup.Exists Then
                ' Overwrite True replaces the previous backup, so only the latest copy is kept.
                oFileBackup.CopyTo(getWindowsDrive() & "\focus\backup\" & BACKUP_MDB_NAME, True)
            End If
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            oDir = DestroyObject(oDir)
            oFileBackup = DestroyObject(oFileBackup)
        End Try
    End Sub

    ''' <summary>
    ''' ローテートバックアップを行う
    ''' </summary>
    ''' <param name="rotateTimes"></param>
    ''' <remarks></remarks>
    Public Shared Sub rotateBackup(ByVal rotateTimes As Integer)
        Dim oDir As System.IO.DirectoryInfo = Nothing
        Dim oFileBack As System.IO.FileInfo = Nothing
        Dim i As Integer = 0

        Try
            oDir = New System.IO.DirectoryInfo(getWindowsDrive() & "\focus\backup\rotate")

            If Not oDir.Exists Then
                oDir.Create()
            End If

            DestroyObject(oDir)

            ' Walking downward moves each file into a slot already emptied. Example with
            ' rotateTimes 3: 3 is deleted, 2 becomes 3, 1 becomes 2, and then the database is
            ' copied to 1.
            For i = rotateTimes To 1 Step -1
                oFileBack = New System.IO.FileInfo(getWindowsDrive() & "\focus\backup\rotate\" & i.ToString & ".mdbs00")

                If oFileBack.Exists Then
                    If i = rotateTimes Then
                        oFileBack.Delete()
                    Else
                        ' MoveTo fails when the target exists; here the target was moved or
                        ' deleted on the previous pass, or never existed.
                        oFileBack.MoveTo(getWindowsDrive() & "\focus\backup\rotate\" & (i + 1).ToString & ".mdbs00")
                    End If
                End If

                DestroyObject(oFileBack)
            Next

            oFileBack = New System.IO.FileInfo(getDefaultMdbPath())

            If oFileBack.Exists Then
                ' Overwrite True matters when rotateTimes is below 1: the loop does not run, and
                ' an existing 1 is replaced.
                oFileBack.CopyTo(getWindowsDrive() & "\focus\backup\rotate\1.mdbs00", True)
            End If
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(oDir)
            DestroyObject(oFileBack)
        End Try
    End Sub

    ''' <summary>
    ''' 前回ログイン時のバックアップからリカバリする
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub RecoveryFromRecent()
        Dim oFile As System.IO.FileInfo = Nothing

        ' A missing backup is skipped and reports nothing, but a failed copy is passed to the
        ' caller.
        Try
            ' This is the same name that Backup writes, so recovery always reads the latest single
            ' backup.
            oFile = New System.IO.FileInfo(getWindowsDrive() & "\focus\backup\" & BACKUP_MDB_NAME)

            If oFile.Exists() Then
                oFile.CopyTo(getDefaultMdbPath, True)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(oFile)
        End Try
    End Sub

    ''' <summary>
    ''' 相手がプロセス解放を行うのを待つ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function waitForUnlock() As Boolean
        Dim oLdbFile As System.IO.FileInfo = Nothing
        Dim i As Integer = 0

        Try
            ' The lock file path is the database path with the text .mdb replaced by .ldb.
            oLdbFile = New System.IO.FileInfo(getDefaultMdbPath().Replace(".mdb", ".ldb"))

            ' Returns True at once when there is no lock file.
            While oLdbFile.Exists
                ' The check is i > WAIT_FOR_COMPACT, so with 60 the loop sleeps 61 times before
                ' giving up with False.
                If i > WAIT_FOR_COMPACT Then
                    Return False
                End If
                Threading.Thread.Sleep(1000)
                i = i + 1
            End While

            Return True
        Catch ex1 As et7Exception
            Throw ex1
        Catch ex As Exception
            Throw ex
        Finally
            DestroyObject(oLdbFile)
        End Try
    End Function

End Class
End Namespace
