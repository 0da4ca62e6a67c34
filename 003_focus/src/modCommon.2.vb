Public Module modCommon
	Friend Const FILE_PASS_SYSTEM_XML As String = "\focus.xml"
	Friend Const FILE_PASS_DB As String = "\focus.dat"

	''' <summary>
	''' Null処理
	''' </summary>
	''' <param name="Value"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ReplaceNull(ByVal Value As Object) As String
		If Value Is Nothing Then Return ""
		If Value Is System.DBNull.Value Then Return ""
		Return CType(Value, String)
	End Function
	Public Function ReplaceNull(ByVal Value As Object, ByVal ExchangeTo As Long) As Long
		If Value Is Nothing Then Return ExchangeTo
		If Value Is System.DBNull.Value Then Return ExchangeTo
		Return CType(Value, Long)
	End Function

	''' <summary>
	''' Mdb先接続文字列を得る
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getMDBconnectionPhrase() As String
		Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=***MDB_PATH***;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"
	End Function


	''' <summary>
	''' オブジェクトを破棄する
	''' </summary>
	''' <param name="pObj"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function DestroyObject(ByVal pObj As Object) As Object
		If pObj IsNot Nothing Then
			pObj = Nothing
		End If

		Return pObj
	End Function

End Module
