Imports System.Data.Common

Namespace dbItems.dbModifies
    ''' <summary>
    ''' データベースマスター更新クラスのランチャークラス
    ''' </summary>
    Public Class dbModifyLaunch
        ''' <summary>
        ''' 配列に保持した更新処理を全件、実行するメソッド
        ''' </summary>
        ''' <param name="pConn">更新対象となっている条件データベースコネクション</param>
        ''' <param name="pItems">データベースの更新が必要となるクラスが保持している更新処理群</param>
        Public Shared Sub Execute(ByVal pConn As DbConnection, ByVal pItems As ArrayList)
            Try
                If pItems Is Nothing = False Then
                    ' Items run in list order, and each must be a dbModifyBase. Any exception ends
                    ' the loop and is passed on to the caller, so later steps are skipped. A
                    ' Nothing list does nothing.
                    For Each m As dbModifyBase In pItems
                        m.Execute(pConn)
                    Next
                End If
            Catch ex As Exception
                Throw

            End Try
        End Sub
    End Class
End Namespace
