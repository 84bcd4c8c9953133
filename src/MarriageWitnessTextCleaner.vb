''' <summary>
''' Walks every entry in the list and matches its field name, as text, against known witness field
''' names. Every branch, including the fallback, is empty, so the returned CleanedUpMarriageWitness
''' keeps its default values for any input.
''' </summary>
Public Class MarriageWitnessTextCleaner
    Public Shared Function Clean(dirtyFields As List(Of DirtyFieldData)) As CleanedUpMarriageWitness

        Dim cleanWitness As New CleanedUpMarriageWitness

        For Each field As DirtyFieldData In dirtyFields

            Select Case field.FieldName.ToString()
                Case "DocNumber"

                Case "LicenseID"

                Case "Name"

                Case "City"

                Case "Type"

                Case "County"

                Case "State"

                Case "FirstName"

                Case "LastName"

                Case "Title"

                Case "Street"

                Case "Zip"

                Case "CredentialsRecorded"

                Case Else


            End Select


        Next


        Return cleanWitness

    End Function
End Class
