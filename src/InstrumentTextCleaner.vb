' Builds a CleanedUpInstrument from a list of field records by taking the instrument name and code
' from their SingleValue and cutting each to a maximum length. Other fields are ignored, and a
' later duplicate overwrites an earlier one.
Imports ConversionStorage

Public Class InstrumentTextCleaner

    Public Shared Function Clean(ByVal dirtyFields As List(Of DirtyFieldData)) As CleanedUpInstrument
        Dim CleanedInstrument As New CleanedUpInstrument
        Dim CleanInstrument As String
        Dim CleanInstrumentCode As String

        For Each dirtyField As DirtyFieldData In dirtyFields
            Select Case dirtyField.FieldName
                Case DocumentTextCleaner.Field.InstrumentName
                    CleanInstrument = dirtyField.SingleValue
                    ' Names over 50 characters are cut without logging, unlike codes, which log
                    ' before truncating.
                    If CleanInstrument.Length > 50 Then
                        CleanInstrument = CleanInstrument.Substring(0, 50)
                    End If
                    CleanedInstrument.InstName = CleanInstrument

                Case DocumentTextCleaner.Field.InstrumentCode
                    CleanInstrumentCode = dirtyField.SingleValue
                    ' Codes keep their first 15 characters, and the full code appears in the log
                    ' entry.
                    If CleanInstrumentCode.Length > 15 Then
                        frmMain.WriteLogEntry("Truncating instrument code " + CleanInstrumentCode)
                        CleanInstrumentCode = CleanInstrumentCode.Substring(0, 15)
                    End If
                    CleanedInstrument.InstCode = CleanInstrumentCode
            End Select
        Next

        Return CleanedInstrument
    End Function

End Class
