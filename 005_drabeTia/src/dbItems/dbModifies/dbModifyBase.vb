' Base for master-update steps: dbModifyLaunch calls Execute with a connection on each item in
' list order. Subclasses override Execute and isExecutable, which do nothing here, and may keep a
' command in vCmd, which Dispose releases and clears.
Imports System.Data.Common

Namespace dbItems.dbModifies
    ''' <summary>
    ''' データベースマスタの更新を行う憲章となるクラスです。
    ''' このクラスを継承したクラスが具体的な処理を実行する事となります。
    ''' </summary>
    Public Class dbModifyBase
        Implements IDisposable

        Protected vCmd As DbCommand = Nothing

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()

        End Sub

        Public Overridable Sub Execute(ByVal pConn As DbConnection)

        End Sub

        ''' <summary>
        ''' 実行時に実行してよいかを確認するのに利用します。
        ''' ファイルの有無や、ｍｄｂの場合はテーブルの有無などで判断する想定
        ''' </summary>
        Protected Overridable Function isExecutable(ByVal pConn As DbConnection) As Boolean

        End Function

        ''' <summary>
        ''' オブジェクト削除時に呼び出す処理です
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If vCmd IsNot Nothing Then
                vCmd.Dispose()
                vCmd = Nothing
            End If
            Me.Finalize()
        End Sub
    End Class
End Namespace
