Imports System.Data.OleDb

Module modDB

	''' <summary>
	''' ConnectToMDB compares an OleDbException's ErrorCode with this value to choose between errors
	''' 349 and 350.
	''' </summary>
	Private Const INVALID_PASSWD_ERROR As Integer = &H80040E4D

	''' <summary>
	''' mdbに接続する
	''' </summary>
	''' <param name="path">mdbファイルパス</param>
	''' <returns>OleDbConnection</returns>
	''' <remarks></remarks>
	Public Function ConnectToMDB(ByVal pConn As OleDb.OleDbConnection, ByVal path As String) As OleDb.OleDbConnection
		' ConnectToMDB checks that the file exists and releases the connection passed in. It then
		' fills the path into the template from getMDBconnectionPhrase, opens the connection and
		' runs dbModifies.dbModifyLaunch.Execute on it. pConn is ByVal, so the caller must keep
		' the returned connection; assigning pConn inside does not change the caller's variable.
		Dim oFile As IO.FileInfo = Nothing

		Try
			oFile = New IO.FileInfo(path)
			' A missing file is reported before pConn is touched, so in that case the caller's old
			' connection is left as it was.
			If oFile.Exists = False Then
				Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H8, True, "データベースファイル[" & path & "]がありません。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
			End If

			' From here on the caller's connection object is closed and disposed even if opening
			' the new one fails, so it must not be reused after this call.
			If pConn IsNot Nothing Then
				If pConn.State <> ConnectionState.Closed Then
					pConn.Close()
				End If
				pConn.Dispose()
				pConn = Nothing
			End If

			Try
				' The path is inserted by plain text replacement, so every occurrence of
				' ***MDB_PATH*** in the template receives the same path.
				pConn = New OleDb.OleDbConnection(getMDBconnectionPhrase().Replace("***MDB_PATH***", path))
				pConn.Open()
			Catch ex As OleDbException
				' Only the code equal to INVALID_PASSWD_ERROR gives error 349, without the inner
				' exception; any other OLE DB error gives 350 and carries the original exception.
				If ex.ErrorCode = INVALID_PASSWD_ERROR Then
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 349, False, "focusのデータベースが正しくありません。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 350, False, "focusのデータベースに異常が発見されました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
				End If
			Catch ex As Exception
				' Errors that are not from OLE DB, such as an ArgumentException for a malformed
				' connection string, become error 9 with the original message added on a new line.
				Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H9, True, "データベースへのログインに失敗しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
			End Try

			Try
				' The update step runs on every successful connect, after Open. If it fails, the
				' new connection is disposed so a half-prepared connection is never returned. An
				' et7Exception is passed on as is, and other errors are wrapped as 354.
				dbModifies.dbModifyLaunch.Execute(pConn)
			Catch ex As et7Exception
				pConn.Dispose()
				Throw ex
			Catch ex As Exception
				pConn.Dispose()
				Throw New et7Exception(et7Exception.ERROR_DIV.Critical, 354, False, "データベースの更新に失敗しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
			End Try

			Return pConn
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw ex
		Finally
			' Finally runs on success and on failure, so oFile goes to DestroyObject on both
			' paths.
			oFile = DestroyObject(oFile)
		End Try

	End Function

	''' <summary>
	''' 切断
	''' </summary>
	''' <remarks></remarks>
	Public Sub DisconnectMDB(ByVal pConn As OleDb.OleDbConnection)
		' For a connection that is already closed, Exit Sub still runs the Finally block, which
		' disposes it there. A Nothing connection is left alone. Setting pConn to Nothing only
		' clears the local copy, and the caller's variable still refers to the disposed object.
		Try
			If pConn Is Nothing Then Exit Sub
			If pConn.State = ConnectionState.Closed Then Exit Sub
			pConn.Close()
			pConn.Dispose()
			pConn = Nothing
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw ex
		Finally
			' After the normal path pConn is already Nothing, so this block only acts after the
			' early exit for a closed connection or when Close threw.
			If pConn IsNot Nothing Then
				If pConn.State <> ConnectionState.Closed Then
					pConn.Close()
				End If
				pConn.Dispose()
				pConn = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' OleDbCommandにパラメタを設定する
	''' </summary>
	''' <param name="pCmd">対象OleDbCommand</param>
	''' <param name="pName">設定パラメタ名称</param>
	''' <param name="pValue">設定値</param>
	''' <returns>パラメタ設定後のOleDbCommand</returns>
	''' <remarks></remarks>
	Public Function setDbParameter(ByVal pCmd As OleDb.OleDbCommand, ByVal pName As String, ByVal pValue As Object) As OleDb.OleDbCommand
		' Returns the same command so that calls can be chained. OleDb binds parameters by
		' position, not by name, so the order of these calls must match the order of the ?
		' placeholders in the SQL. A failure becomes error 0x12 and keeps only the message text,
		' with no inner exception.
		Try
			pCmd.Parameters.Add(New OleDb.OleDbParameter(pName, pValue))
			Return pCmd
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H12, False, "addDbParameterにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' OleDbDataReaderから文字列を取得する
	''' </summary>
	''' <param name="pDr">対象OleDbDataReader</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As String) As String
		' Every reader overload looks up the column by name. On DBNull it returns DefaultValue
		' when isIgnoreNull is True and raises an et7Exception otherwise. The overload is chosen
		' by the type of DefaultValue: passing "" selects this one, 0 the Integer one and 0L the
		' Long one.
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HA, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' GetString needs a text column. A numeric column throws InvalidCastException,
				' which the generic Catch below turns into error 0xB with the message added.
				Return pDr.GetString(pDr.GetOrdinal(pName))
			End If
		Catch ex As et7Exception
			' et7Exception is caught first so that the null-field error reaches the caller
			' unchanged instead of being rewrapped as error 0xB.
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HB, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function
	''' <summary>
	''' OleDbDataReaderからintを取得する
	''' </summary>
	''' <param name="pDr">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Integer) As Integer
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HC, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' GetInt32 performs no conversion, so a column stored with another numeric type
				' lands in the generic Catch as error 0xD.
				Return pDr.GetInt32(pDr.GetOrdinal(pName))
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HD, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' OleDbDataReaderからlongを取得する
	''' </summary>
	''' <param name="pDr">対象OleDbDataReader</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Long) As Long
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HE, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' Unlike the Integer overload, this one reads through GetValue and CLng, so any
				' numeric or numeric-text value converts. For example, 42 stored as Integer gives
				' 42L, and a Double 2.5 rounds to even, giving 2.
				Return CLng(pDr.GetValue(pDr.GetOrdinal(pName)))
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HF, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' OleDbDataReaderからboolを取得する
	''' </summary>
	''' <param name="pDr">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Boolean) As Boolean
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H10, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' GetBoolean needs a Boolean column; other types fail into the generic Catch as
				' error 0x11.
				Return pDr.GetBoolean(pDr.GetOrdinal(pName))
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H11, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' OleDbDataReaderからdateを取得する
	''' </summary>
	''' <param name="pDr">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Date) As Date
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H10, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' GetDateTime needs a date column; text that holds a date is not parsed here,
				' unlike the DataRow overload.
				Return pDr.GetDateTime(pDr.GetOrdinal(pName))
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H11, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try

	End Function

	''' <summary>
	''' OleDbDataReaderからfloatを取得する
	''' </summary>
	''' <param name="pDr">対象OleDbDataReader</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull"></param>
	''' <param name="DefaultValue"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function getDataFromDataReader(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Single) As Single
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HC, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' GetFloat needs a single-precision column; a Double column is not narrowed and
				' ends as error 0xD.
				Return pDr.GetFloat(pDr.GetOrdinal(pName))
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HD, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' OleDbDataReaderから型引数の型で値を取得する
	''' </summary>
	Public Function getDataFromDataReader(Of T)(ByVal pDr As OleDb.OleDbDataReader, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As T) As T
		' The value is converted with Convert.ChangeType and then cast to T. For example, with T =
		' Integer a stored Double 3.0 gives 3. Types that ChangeType cannot produce fail into the
		' generic Catch as error 0xB.
		Try
			If IsDBNull(pDr.Item(pName)) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HA, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' An enum default (e.g. SCHOOL_CODE) reads its underlying number.
				Return CType(Convert.ChangeType(pDr.GetValue(pDr.GetOrdinal(pName)), If(GetType(T).IsEnum, [Enum].GetUnderlyingType(GetType(T)), GetType(T))), T)
			End If
		Catch ex As et7Exception
			Throw ex
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &HB, False, "getDataFromDataReaderにてグローバルエラーが発生しました。" & vbNewLine & ex.Message, MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
		End Try
	End Function

	''' <summary>
	''' Releases the transaction, then the reader, then the command; each argument is optional, so
	''' callers pass only what they hold. Disposing an uncommitted OleDbTransaction rolls it back,
	''' so commit before calling. The reader is closed but not disposed, and the connection is not
	''' touched. Any exception raised during cleanup is discarded.
	''' </summary>
	Public Sub DestroyDB(Optional ByVal pDr As OleDb.OleDbDataReader = Nothing, Optional ByVal pCmd As OleDb.OleDbCommand = Nothing, Optional ByVal pTr As OleDb.OleDbTransaction = Nothing)
		Try
			If pTr IsNot Nothing Then
				pTr.Dispose()
				pTr = Nothing
			End If

			If pDr IsNot Nothing Then
				If Not pDr.IsClosed Then
					pDr.Close()
				End If
				pDr = Nothing
			End If

			If pCmd IsNot Nothing Then
				pCmd.Dispose()
				pCmd = Nothing
			End If
		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' 文字列取得
	''' </summary>
	''' <param name="pRow">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull">Null無視するか否か</param>
	''' <param name="DefaultValue">Null時の挿入文字列</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Public Function getDataFromDataRow(ByVal pRow As DataRow, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As String) As String
		' The DataRow overloads use DataRow.IsNull and Visual Basic conversion functions, so
		' values are converted instead of type-checked. For example, an Integer column holding 5
		' read through this String overload gives "5".
		Try
			If pRow.IsNull(pName) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1E, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				Return pRow.Item(pName).ToString
			End If
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1F, False, "getDataFromDataRowにてグローバルエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
		End Try
	End Function

	''' <summary>
	''' 整数取得
	''' </summary>
	''' <param name="pRow">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull">Null無視するか否か</param>
	''' <param name="DefaultValue">Null時の挿入整数</param>
	''' <returns>整数</returns>
	''' <remarks></remarks>
	Public Function getDataFromDataRow(ByVal pRow As DataRow, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Integer) As Integer
		Try
			If pRow.IsNull(pName) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1E, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' CInt converts numeric and numeric-text values: a Double 2.5 gives 2 (rounding to
				' even) and the text "7" gives 7; text that is not a number ends as error 0x1F.
				Return CInt(pRow.Item(pName))
			End If
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1F, False, "getDataFromDataRowにてグローバルエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
		End Try
	End Function

	''' <summary>
	''' 長整数取得
	''' </summary>
	''' <param name="pRow">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull">Null無視するか否か</param>
	''' <param name="DefaultValue">Null時の挿入長整数</param>
	''' <returns>長整数</returns>
	''' <remarks></remarks>
	Public Function getDataFromDataRow(ByVal pRow As DataRow, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Long) As Long
		Try
			If pRow.IsNull(pName) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1E, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' CLng follows the same rules as CInt but keeps 64-bit range, so values above
				' Integer.MaxValue come through.
				Return CLng(pRow.Item(pName))
			End If
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1F, False, "getDataFromDataRowにてグローバルエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
		End Try
	End Function

	''' <summary>
	''' Boolean取得
	''' </summary>
	''' <param name="pRow">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull">Null無視するか否か</param>
	''' <param name="DefaultValue">Null時の挿入Boolean</param>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Function getDataFromDataRow(ByVal pRow As DataRow, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Boolean) As Boolean
		Try
			If pRow.IsNull(pName) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1E, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				' CBool turns any nonzero number into True and 0 into False, and accepts the text
				' "True" or "False".
				Return CBool(pRow.Item(pName))
			End If
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1F, False, "getDataFromDataRowにてグローバルエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
		End Try
	End Function

	''' <summary>
	''' 日付取得
	''' </summary>
	''' <param name="pRow">対象DataRow</param>
	''' <param name="pName">カラム名称</param>
	''' <param name="isIgnoreNull">Null無視するか否か</param>
	''' <param name="DefaultValue">Null時の挿入日付</param>
	''' <returns>日付</returns>
	''' <remarks></remarks>
	Public Function getDataFromDataRow(ByVal pRow As DataRow, ByVal pName As String, ByVal isIgnoreNull As Boolean, ByVal DefaultValue As Date) As Date
		Try
			If pRow.IsNull(pName) Then
				If isIgnoreNull = True Then
					Return DefaultValue
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1E, False, "フィールド[" & pName & "]に許容できないNull項目がありました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			Else
				Dim ret As Date = Nothing
				' The value goes through ToString and Date.TryParse under the current culture, so
				' text columns that hold dates are accepted too; text that will not parse raises
				' error 0x21.
				If Date.TryParse(pRow.Item(pName).ToString, ret) = True Then
					Return ret
				Else
					Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H21, False, "getDataFromDataRowにて日付に変換できないデータを検知しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, Nothing)
				End If
			End If
		Catch ex As Exception
			Throw New et7Exception(et7Exception.ERROR_DIV.Critical, &H1F, False, "getDataFromDataRowにてグローバルエラーが発生しました。", MessageBoxIcon.Error, MessageBoxButtons.OK, ex)
		End Try
	End Function

End Module
