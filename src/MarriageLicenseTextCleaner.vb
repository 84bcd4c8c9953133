''' <summary>
''' Turns a list of named raw field values into a CleanedUpMarriageLicense by matching each field
''' name and copying, parsing or ignoring its value. Dates are kept only when they parse and fall
''' after 1800. The residence line is split into street, city, state and zip in local variables,
''' which are copied onto the result once the loop ends. Unmatched names and the cases with empty
''' bodies leave the result untouched.
''' </summary>
Public Class MarriageLicenseTextCleaner

    Public Shared Function Clean(ByVal dirtyFields As List(Of DirtyFieldData)) As CleanedUpMarriageLicense
        Dim oCleanedUpMarriageLicense As New CleanedUpMarriageLicense
        Dim sTempResidenceStreet As String = String.Empty
        Dim sTempResidenceCity As String = String.Empty
        Dim sTempResidenceZip As String = String.Empty
        Dim sTempResidenceState As String = String.Empty

        For Each dirtyField As DirtyFieldData In dirtyFields
            ' When a name occurs more than once, a later field that sets a value overwrites the
            ' earlier one.
            Select Case dirtyField.FieldName.ToString()
                Case "DocNumber"
                    Dim sDocNumber As String = dirtyField.SingleValue
                    oCleanedUpMarriageLicense.LicenseNumber = sDocNumber

                Case "LicenseNumber"

                Case "ApplicationDate"
                    ' A Nothing value leaves ApplicationDate as it was, while a non-date or a date
                    ' in 1800 or earlier sets it to Nothing, so "3/4/1799" parses but fails the
                    ' year check.
                    If (Not dirtyField.SingleValue Is Nothing) Then
                        Dim sApplicationDate As String = dirtyField.SingleValue
                        If (IsDate(sApplicationDate)) AndAlso (Year(CDate(sApplicationDate)) > 1800) Then
                            oCleanedUpMarriageLicense.ApplicationDate = CDate(sApplicationDate)
                        Else
                            oCleanedUpMarriageLicense.ApplicationDate = Nothing
                        End If
                    End If

                Case "MarriageDate"
                    If (Not dirtyField.SingleValue Is Nothing) Then
                        Dim sMarriageDate As String = dirtyField.SingleValue
                        If (IsDate(sMarriageDate)) AndAlso (Year(CDate(sMarriageDate)) > 1800) Then
                            oCleanedUpMarriageLicense.MarriageDate = CDate(sMarriageDate)
                        Else
                            oCleanedUpMarriageLicense.MarriageDate = Nothing
                        End If
                    End If

                Case "IssuedBy"
                    ' IssueDate is filled from the IssuedBy field, and the IssueDate case further
                    ' down sets nothing.
                    If (Not dirtyField.SingleValue Is Nothing) Then
                        Dim sIssueDate As String = dirtyField.SingleValue
                        If (IsDate(sIssueDate)) AndAlso (Year(CDate(sIssueDate)) > 1800) Then
                            oCleanedUpMarriageLicense.IssueDate = CDate(sIssueDate)
                        Else
                            oCleanedUpMarriageLicense.IssueDate = Nothing
                        End If
                    End If

                Case "IssuedByCounty"

                Case "CeremonyType"
                    Dim sCeremonyType As String = dirtyField.SingleValue
                    oCleanedUpMarriageLicense.CeremonyType = sCeremonyType

                Case "ApplicantsRelated"
                    Dim sApplicantsRelated As String = dirtyField.SingleValue
                    ' Only a value equal to "true" sets True, and anything else, Nothing included,
                    ' gives False.
                    If (sApplicantsRelated = "true") Then
                        oCleanedUpMarriageLicense.AreApplicantsRelated = True
                    Else
                        oCleanedUpMarriageLicense.AreApplicantsRelated = False
                    End If

                Case "HowRelated"
                    Dim sHowRelated As String = dirtyField.SingleValue
                    oCleanedUpMarriageLicense.HowRelated = sHowRelated

                Case "MaritalStatus"

                Case "CeremonyCity"

                Case "CeremonyCounty"

                Case "CeremonyState"

                Case "ReturnedDate"

                Case "ReturnedBy"

                Case "ReturnedByTitle"

                Case "ResidenceAddress"
                    ' The line is split from the right. "123 Main St Springfield, TX 75001" gives
                    ' zip "75001", state "TX", city "Springfield" and street "123 Main St". The
                    ' city is only the last word.
                    sTempResidenceStreet = dirtyField.SingleValue
                    ' Concatenating with an empty string turns Nothing into "", so the string
                    ' calls below don't throw.
                    Dim sResidence = sTempResidenceStreet & String.Empty

                    ' parse zip...
                    If (IsNumeric(Right(sResidence, 4))) Then
                        ' has a zip code at end
                        sTempResidenceZip = sResidence.Substring(sResidence.LastIndexOf(" ") + 1)
                        ' remove zip from end of string so we now have City State
                        sResidence = Trim(sResidence.Substring(0, (sResidence.Length - sTempResidenceZip.Length)))
                        ' trim Zip
                        sTempResidenceZip = Trim(sTempResidenceZip)

                        ' The zip test looks only at the last four characters, so "75001-1234"
                        ' passes and the whole token after the last space becomes the zip. With no
                        ' space at all, the entire line is taken as the zip and nothing remains.
                        ' The state is split off only when a space is left, as in "Springfield,
                        ' TX".
                        If (sResidence.Contains(" ")) Then
                            ' parse State
                            sTempResidenceState = sResidence.Substring(sResidence.LastIndexOf(" ") + 1)
                            ' remove State from end of string so we now have City
                            sResidence = Trim(sResidence.Substring(0, sResidence.LastIndexOf(" ")))
                        End If
                    End If

                    ' This step runs even when no zip was found, and it turns "123 Main St
                    ' Springfield," into "123 Main St Springfield".
                    If (sResidence.EndsWith(",")) Then
                        ' remove comma at end
                        sResidence = sResidence.Substring(0, sResidence.Length - 1)
                    End If

                    ' The city is taken with its leading space so that subtracting its length also
                    ' removes that space. With no space left, as with "Springfield" from
                    ' "Springfield, TX 75001", no city is set and the street stays the whole
                    ' original line.
                    If (sResidence.Contains(" ")) Then ' then is a City to parse
                        ' parse City
                        sTempResidenceCity = sResidence.Substring(sResidence.LastIndexOf(" "), (sResidence.Length - sResidence.LastIndexOf(" ")))
                        ' remove City from end of string so we have the rest of the address
                        sResidence = Trim(sResidence.Substring(0, sResidence.Length - sTempResidenceCity.Length))
                        ' trim City
                        sTempResidenceCity = Trim(sTempResidenceCity)

                        'remaining contents of sResidence should be address
                        sTempResidenceStreet = sResidence

                    End If

                Case "IssueDate"

                Case "MarriageLocation"

                Case "RecordedDate"
                    If (Not dirtyField.SingleValue Is Nothing) Then
                        Dim sRecordedDate As String = dirtyField.SingleValue
                        If (IsDate(sRecordedDate)) AndAlso (Year(CDate(sRecordedDate)) > 1800) Then
                            oCleanedUpMarriageLicense.RecordedDate = CDate(sRecordedDate)
                        Else
                            oCleanedUpMarriageLicense.RecordedDate = Nothing
                        End If
                    End If

                Case "RecordedBy"

                Case "RecordedByTitle"

            End Select

        Next

        ' These assignments run once after the loop, so with several ResidenceAddress fields the
        ' last sets the street, while a city, state or zip from an earlier one stays if the later
        ' line yields none.
        oCleanedUpMarriageLicense.ResidenceStreet = sTempResidenceStreet
        oCleanedUpMarriageLicense.ResidenceCity = sTempResidenceCity
        oCleanedUpMarriageLicense.ResidenceState = sTempResidenceState
        oCleanedUpMarriageLicense.ResidenceZip = sTempResidenceZip

        Return oCleanedUpMarriageLicense
    End Function

End Class
