' Builds a fixed-width message string by walking an ordered list of field definitions and
' appending each field's value from one transaction row. The layout comes from the shared
' gDtHVFormat table when the key starts with "HF". Otherwise it comes from
' TBLTRANSACTIONMESSAGEFORMAT, where the key's first two characters name a column that both
' selects and orders the fields. Both overloads share the same field rules, log any failure
' through subWriteLog and rethrow it.
Imports System.Text
Imports DBTools.DAL
Imports Common.CommonUsing
Partial Public Class objCom

#Region " CODE GENERATION "

    ''' <summary>
    ''' This overload always loads the transaction row through fcnGetDataTrx and returns an empty
    ''' string when no row is found.
    ''' </summary>
    Public Shared Function fcnMakeMessage(ByVal sMSG_KEY As String, ByVal objDAL As DBTools.DAL) As String

		Try
			Dim dtFields As DataTable

			Dim rowTRX As DataRow
			Dim sbMessage As StringBuilder

			Dim strFIELD_CODE As String, strFIELD_TYPE As String, intFIELD_SIZE As Integer
			Dim strMONEYFIELD As String, strORG_CONTENT As String, strNC_CONTENT As String, strQuery As String
			Dim sMsgKeyPrefix As String
			Dim rowField As DataRow
			rowTRX = fcnGetDataTrx(sMSG_KEY, objDAL)
			If rowTRX Is Nothing Then Return ""

			' A key shorter than two characters makes Substring throw, which is logged and
			' rethrown below. The prefix is pasted into the query text as a column name.
			sMsgKeyPrefix = sMSG_KEY.Substring(0, 2)
			dtFields = New DataTable
			If sMsgKeyPrefix = "HF" Then
				dtFields = gDtHVFormat
			Else
				strQuery = "SELECT 	FIELD_CODE, FIELD_TYPE, FIELD_SIZE,MONEYFIELD"
				strQuery &= " FROM TBLTRANSACTIONMESSAGEFORMAT "
				' Fields whose prefix-column value is 0 or NULL are left out, as are the Filter
				' and Total rows. Ordering by that column's values fixes each field's position in
				' the message.
				strQuery &= " WHERE (" & sMsgKeyPrefix & " <> 0) AND (NOT (" & sMsgKeyPrefix & " IS NULL)) AND "
				strQuery &= " (FIELD_CODE <> 'Filter') AND (FIELD_CODE <> 'Total') "
				strQuery &= " ORDER BY " & sMsgKeyPrefix & " " : dtFields = objDAL.ExecQuery(strQuery, "tbl")
			End If


			' With no layout rows there is nothing to format, so the result is an empty string.
			If dtFields.Rows.Count <= 0 Then Return ""

			strFIELD_CODE = "" : strFIELD_TYPE = "" : strMONEYFIELD = "" : strNC_CONTENT = "" : intFIELD_SIZE = 0 : strORG_CONTENT = ""
			sbMessage = New StringBuilder
			For Each rowField In dtFields.Rows
				If IsDBNull(rowField("FIELD_CODE")) Then strFIELD_CODE = "" Else strFIELD_CODE = rowField("FIELD_CODE").ToString()
				If IsDBNull(rowField("FIELD_TYPE")) Then strFIELD_TYPE = "" Else strFIELD_TYPE = rowField("FIELD_TYPE").ToString()
				If IsDBNull(rowField("MONEYFIELD")) Then strMONEYFIELD = "" Else strMONEYFIELD = rowField("MONEYFIELD").ToString()
				' A NULL size becomes 0, so the padding calls below add nothing for that field.
				If IsDBNull(rowField("FIELD_SIZE")) Then intFIELD_SIZE = 0 Else intFIELD_SIZE = Convert.ToInt32(rowField("FIELD_SIZE").ToString())

				If strFIELD_CODE = "SYSTEM_CODE" Then
					' PadRight only widens the value and never cuts it, so a value longer than the
					' field size pushes every later field along.
					sbMessage.Append(gSYSTEM_CODE.PadRight(intFIELD_SIZE))
				ElseIf strFIELD_CODE = "TAD_ID" Then
					sbMessage.Append(gTAD_ID.PadRight(intFIELD_SIZE))
				ElseIf strFIELD_CODE = "RESPOND_TIME" Or strFIELD_CODE = "PROCESS_TIME" Or strFIELD_CODE = "O_RPC_ID" Or strFIELD_CODE = "R_RPC_ID" Then
					' These fields are sent as spaces filling the full width.
					sbMessage.Append("".PadRight(intFIELD_SIZE))
				ElseIf strFIELD_CODE = "TRX_DATE" Or strFIELD_CODE = "TRX_TIME" Then
					' Date and time are copied as text without a null check; a DBNull converts to
					' an empty string and comes out as spaces.
					sbMessage.Append(rowTRX(strFIELD_CODE).ToString().PadRight(intFIELD_SIZE))
				Else
					' If the row has no column matching the field code, the indexer throws, and
					' the error is logged and rethrown.
					If IsDBNull(rowTRX(strFIELD_CODE)) Then
						strORG_CONTENT = ""
					Else
						If strMONEYFIELD.Trim.ToUpper = "T" Then
							' Money is sent in hundredths with the fraction dropped. For example,
							' 12.345 becomes 1234.5 and then "1234", and an empty value becomes
							' "0".
							If rowTRX(strFIELD_CODE).ToString = "" Then strORG_CONTENT = "0" Else strORG_CONTENT = Convert.ToString(Decimal.Truncate(Convert.ToDecimal(rowTRX(strFIELD_CODE)) * 100))
						Else
							strORG_CONTENT = rowTRX(strFIELD_CODE).ToString()
						End If
					End If
					If strFIELD_TYPE.ToString() <> "N" Then 'Support Char(and CLOB) type
						' The padding counts UTF-8 bytes rather than characters, so multibyte text
						' uses its byte width. For size 10, "AB" gets 8 spaces. If the byte count
						' exceeds the size, PadRight receives a negative width and throws.
						sbMessage.Append(strORG_CONTENT.Trim & "".PadRight(intFIELD_SIZE - System.Text.Encoding.UTF8.GetByteCount(strORG_CONTENT.Trim)))
					Else 'Support Number
						' Numbers are zero-filled on the left, so "1234" in a field of size 8
						' becomes "00001234". Longer values are not cut.
						sbMessage.Append(strORG_CONTENT.Trim.PadLeft(intFIELD_SIZE, "0"c))
					End If
				End If
			Next

			Return sbMessage.ToString()
		Catch ex As Exception
            subWriteLog("fcnMakeMessage Exception", ex.Message)
            ' The new exception carries only the message, so the original exception type and stack
            ' trace are not passed on.
            Throw New Exception(ex.Message)
		Finally
			' A garbage collection is forced on every call, whether it succeeds or fails.
			System.GC.Collect()
		End Try
	End Function
	''' <summary>
	''' This overload accepts a row the caller has already loaded and fetches one only when Nothing
	''' is passed. The rest of its body repeats the first overload, so any change to the field rules
	''' must be made in both.
	''' </summary>
	Public Shared Function fcnMakeMessage(ByVal sMSG_KEY As String, ByVal objDAL As DBTools.DAL, ByVal rowTRX As DataRow) As String

        Try
            Dim dtFields As DataTable

            Dim sbMessage As StringBuilder

            Dim strFIELD_CODE As String, strFIELD_TYPE As String, intFIELD_SIZE As Integer
            Dim strMONEYFIELD As String, strORG_CONTENT As String, strNC_CONTENT As String, strQuery As String
            Dim sMsgKeyPrefix As String
            Dim rowField As DataRow
            If rowTRX Is Nothing Then rowTRX = fcnGetDataTrx(sMSG_KEY, objDAL)
            If rowTRX Is Nothing Then Return ""

            sMsgKeyPrefix = sMSG_KEY.Substring(0, 2)
            dtFields = New DataTable
            If sMsgKeyPrefix = "HF" Then
                dtFields = gDtHVFormat
            Else
                strQuery = "SELECT 	FIELD_CODE, FIELD_TYPE, FIELD_SIZE,MONEYFIELD"
                strQuery &= " FROM TBLTRANSACTIONMESSAGEFORMAT "
                strQuery &= " WHERE (" & sMsgKeyPrefix & " <> 0) AND (NOT (" & sMsgKeyPrefix & " IS NULL)) AND "
                strQuery &= " (FIELD_CODE <> 'Filter') AND (FIELD_CODE <> 'Total') "
                strQuery &= " ORDER BY " & sMsgKeyPrefix & " " : dtFields = objDAL.ExecQuery(strQuery, "tbl")
            End If


            If dtFields.Rows.Count <= 0 Then Return ""

            strFIELD_CODE = "" : strFIELD_TYPE = "" : strMONEYFIELD = "" : strNC_CONTENT = "" : intFIELD_SIZE = 0 : strORG_CONTENT = ""
            sbMessage = New StringBuilder
            For Each rowField In dtFields.Rows
                If IsDBNull(rowField("FIELD_CODE")) Then strFIELD_CODE = "" Else strFIELD_CODE = rowField("FIELD_CODE").ToString()
                If IsDBNull(rowField("FIELD_TYPE")) Then strFIELD_TYPE = "" Else strFIELD_TYPE = rowField("FIELD_TYPE").ToString()
                If IsDBNull(rowField("MONEYFIELD")) Then strMONEYFIELD = "" Else strMONEYFIELD = rowField("MONEYFIELD").ToString()
                If IsDBNull(rowField("FIELD_SIZE")) Then intFIELD_SIZE = 0 Else intFIELD_SIZE = Convert.ToInt32(rowField("FIELD_SIZE").ToString())

                If strFIELD_CODE = "SYSTEM_CODE" Then
                    sbMessage.Append(gSYSTEM_CODE.PadRight(intFIELD_SIZE))
                ElseIf strFIELD_CODE = "TAD_ID" Then
                    sbMessage.Append(gTAD_ID.PadRight(intFIELD_SIZE))
                ElseIf strFIELD_CODE = "RESPOND_TIME" Or strFIELD_CODE = "PROCESS_TIME" Or strFIELD_CODE = "O_RPC_ID" Or strFIELD_CODE = "R_RPC_ID" Then
                    sbMessage.Append("".PadRight(intFIELD_SIZE))
                ElseIf strFIELD_CODE = "TRX_DATE" Or strFIELD_CODE = "TRX_TIME" Then
                    sbMessage.Append(rowTRX(strFIELD_CODE).ToString().PadRight(intFIELD_SIZE))
                Else
                    If IsDBNull(rowTRX(strFIELD_CODE)) Then
                        strORG_CONTENT = ""
                    Else
                        If strMONEYFIELD.Trim.ToUpper = "T" Then
                            If rowTRX(strFIELD_CODE).ToString = "" Then strORG_CONTENT = "0" Else strORG_CONTENT = Convert.ToString(Decimal.Truncate(Convert.ToDecimal(rowTRX(strFIELD_CODE)) * 100))
                        Else
                            strORG_CONTENT = rowTRX(strFIELD_CODE).ToString()
                        End If
                    End If
                    If strFIELD_TYPE.ToString() <> "N" Then 'Support Char(and CLOB) type
                        ' The byte-based padding here follows the same rule as in the first
                        ' overload, including the throw when the text is wider than the field.
                        sbMessage.Append(strORG_CONTENT.Trim & "".PadRight(intFIELD_SIZE - System.Text.Encoding.UTF8.GetByteCount(strORG_CONTENT.Trim)))
                    Else 'Support Number
                        sbMessage.Append(strORG_CONTENT.Trim.PadLeft(intFIELD_SIZE, "0"c))
                    End If
                End If
            Next

            Return sbMessage.ToString()
        Catch ex As Exception
            subWriteLog("fcnMakeMessage Exception", ex.Message)
            Throw New Exception(ex.Message)
        Finally
            System.GC.Collect()
        End Try
    End Function

#End Region

End Class
