''' <summary>
''' Walks the given fields and matches each known name, but every case is empty, so the returned
''' CleanedUpMarriagePartyParent takes nothing from the input.
''' </summary>
Public Class MarriagePartyParentTextCleaner

    Public Shared Function Clean(ByVal dirtyFields As List(Of DirtyFieldData)) As CleanedUpMarriagePartyParent
        Dim oCleanedUpMarriagePartyParent As New CleanedUpMarriagePartyParent

        For Each dirtyField As DirtyFieldData In dirtyFields
            Select Case dirtyField.FieldName.ToString()
                Case "DocNumber"

                Case "Type"

                Case "PartyID"

                Case "FirstName"

                Case "MiddleName"

                Case "LastName"

                Case "FullName"

                Case "MaidenName"

                Case "City"

                Case "State"

                Case "POB"

                Case "Location"

                Case "Address"

                Case "Zip"

            End Select

        Next

        ' A Nothing list throws at the loop, and any other list gives the same untouched new
        ' instance.
        Return oCleanedUpMarriagePartyParent
    End Function
End Class
