''' <summary>
''' Matches each entry's field name, as text, against known receipt field names, but no branch sets
''' anything. The returned CleanedUpReceipt therefore keeps its default values for any input,
''' including an empty list.
''' </summary>
Public Class ReceiptTextCleaner
	Public Shared Function Clean(dirtyFields As List(Of DirtyFieldData)) As CleanedUpReceipt
		Dim cleanReceipt As New CleanedUpReceipt
		Dim strData As String = String.Empty
		For Each field As DirtyFieldData In dirtyFields
			Select Case field.FieldName.ToString()
				Case "ReceiptNumber"

				Case "DocNumber"

				Case "ReceiptDate"

				Case "ReceiptTime"

				Case "FileNo"

				Case "Instrument"

				Case "Creator"

				Case "CustomerName"

				Case "ReturnName"

                   Case "Grantor"

				Case "Grantee"

			End Select


		Next


		Return cleanReceipt

	End Function
End Class
