' Turns a list of raw field entries for one marriage party into a CleanedUpMarriageParty. Each
' entry's FieldName is matched against DocumentTextCleaner.Field, and its SingleValue is copied or
' converted onto the matching property. Entries are handled in list order, so when two entries
' write the same property the later one wins. A property with no matching entry keeps its default.
' Most text fields are copied as is, while SSN, the two dates, the two integer fields and the
' felony flag are converted first.
Option Strict On

Public Class MarriagePartyTextCleaner
	Public Shared Function Clean(dirtyFields As List(Of DirtyFieldData)) As CleanedUpMarriageParty
		' The party is built once and filled in place by the loop, so an empty list still returns
		' a party with every property at its default.
		Dim cleanParty As New CleanedUpMarriageParty

		For Each field In dirtyFields
			Dim intData As Integer
			Dim strData As String
			Select Case field.FieldName
				' A case with no body, such as DocNumber here, matches the field and sets nothing
				' on the party.
				Case DocumentTextCleaner.Field.DocNumber
				Case DocumentTextCleaner.Field.Type
					' CInt throws on text it cannot read as a number, which ends the whole Clean
					' call; a value such as 2.5 is rounded to the even integer 2.
					intData = CInt(field.SingleValue)
					cleanParty.PartyType = intData
				Case DocumentTextCleaner.Field.FirstName
					strData = field.SingleValue
					cleanParty.FirstName = strData
				Case DocumentTextCleaner.Field.MiddleName
					strData = field.SingleValue
					cleanParty.MiddleName = strData
				Case DocumentTextCleaner.Field.LastName
					strData = field.SingleValue
					cleanParty.LastName = strData
				Case DocumentTextCleaner.Field.MaidenName
					strData = field.SingleValue
					' MaidenName and PreviousLastName both write PrevLastName, so whichever entry
					' comes later in the list decides the stored value.
					cleanParty.PrevLastName = strData
                   Case DocumentTextCleaner.Field.Suffix

                   Case DocumentTextCleaner.Field.BirthName
                       strData = field.SingleValue
                       cleanParty.BirthName = strData
                   Case DocumentTextCleaner.Field.SSN
					strData = field.SingleValue
					' Only a 9-character value is reformatted, using the first 3 characters, the 2
					' at index 3 and the last 4, so 123456789 becomes 123-45-6789; null, empty or
					' any other length is stored as received.
					If Not String.IsNullOrEmpty(strData) Then
						If strData.Length = 9 Then
							strData = Left(strData, 3) & "-" & strData.Substring(3, 2) & "-" & Right(strData, 4)
						Else

						End If
					End If
					cleanParty.SSN = strData
				Case DocumentTextCleaner.Field.Street
					strData = field.SingleValue
					cleanParty.Street = strData
				Case DocumentTextCleaner.Field.City
					strData = field.SingleValue
					cleanParty.City = strData
				Case DocumentTextCleaner.Field.State
					strData = field.SingleValue
					cleanParty.State = strData
				Case DocumentTextCleaner.Field.Zip
					strData = field.SingleValue
					cleanParty.Zip = strData
				Case DocumentTextCleaner.Field.POB
					strData = field.SingleValue
					cleanParty.POB = strData
				Case DocumentTextCleaner.Field.DOB
                       ' A Nothing value leaves DOB untouched. Any other value must parse as a
                       ' date with a year after 1800, so 1/2/1795 or unparseable text sets DOB to
                       ' Nothing. IsDate and CDate read dates in the current culture's format.
                       If field.SingleValue IsNot Nothing Then
                           strData = field.SingleValue
                           If IsDate(strData) AndAlso Year(CDate(strData)) > 1800 Then
                               cleanParty.DOB = CDate(strData)
                           Else
                               cleanParty.DOB = Nothing
                           End If
                       End If
                   Case DocumentTextCleaner.Field.DateEnded
                       ' This follows the same rule as DOB: a Nothing value skips the assignment,
                       ' and a year of 1800 or earlier, or text that is not a date, gives Nothing.
                       If field.SingleValue IsNot Nothing Then
                           strData = field.SingleValue
                           If IsDate(strData) AndAlso Year(CDate(strData)) > 1800 Then
                               cleanParty.DateEnded = CDate(strData)
                           Else
                               cleanParty.DateEnded = Nothing
                           End If
                       End If
                   Case DocumentTextCleaner.Field.Education

                   Case DocumentTextCleaner.Field.ProofType

				Case DocumentTextCleaner.Field.BirthPlace
					strData = field.SingleValue
					cleanParty.BirthPlace = strData
				Case DocumentTextCleaner.Field.CourtType
					strData = field.SingleValue
					cleanParty.CourtType = strData
				Case DocumentTextCleaner.Field.PreviousMarriageLocation
					strData = field.SingleValue
					cleanParty.PreviousMarriageLocation = strData
				Case DocumentTextCleaner.Field.PreviousEndReason
					strData = field.SingleValue
					cleanParty.PreviousEndReason = strData
				Case DocumentTextCleaner.Field.BirthName

				Case DocumentTextCleaner.Field.ResidenceCounty
					strData = field.SingleValue
					cleanParty.County = strData
				Case DocumentTextCleaner.Field.Race

				Case DocumentTextCleaner.Field.MaritalStatus

				Case DocumentTextCleaner.Field.DivorceLocation

				Case DocumentTextCleaner.Field.MarriageCount
					' The same CInt conversion as Type applies here, including the throw on
					' non-numeric text.
					intData = CInt(field.SingleValue)
					cleanParty.MarriageCount = intData
				Case DocumentTextCleaner.Field.InCityLimits

				Case DocumentTextCleaner.Field.AltStreet

				Case DocumentTextCleaner.Field.AltCity

				Case DocumentTextCleaner.Field.AltState

				Case DocumentTextCleaner.Field.AltZip

				Case DocumentTextCleaner.Field.AltCounty

				Case DocumentTextCleaner.Field.AltAddress

				Case DocumentTextCleaner.Field.AltInCityLimits

				Case DocumentTextCleaner.Field.AltFirstName
					strData = field.SingleValue
					cleanParty.AltFirstName = strData
				Case DocumentTextCleaner.Field.AltMiddleName
					strData = field.SingleValue
					cleanParty.AltMiddleName = strData
				Case DocumentTextCleaner.Field.AltLastName
					strData = field.SingleValue
					cleanParty.AltLastName = strData
				Case DocumentTextCleaner.Field.PreviousFirstName

				Case DocumentTextCleaner.Field.PreviousMiddleName

				Case DocumentTextCleaner.Field.PreviousLastName
					strData = field.SingleValue
					cleanParty.PrevLastName = strData
				Case DocumentTextCleaner.Field.HasFelonyConviction
					strData = field.SingleValue
					' Only Y sets True; N, empty, Nothing or any other text gives False, so a
					' missing answer and an explicit no are stored alike.
					If strData = "Y" Then
						cleanParty.HasFelonyConviction = True
					Else
						cleanParty.HasFelonyConviction = False
					End If
				Case DocumentTextCleaner.Field.FelonyLocation
					strData = field.SingleValue
					cleanParty.FelonyLocation = strData
				Case DocumentTextCleaner.Field.FatherName

				Case DocumentTextCleaner.Field.FatherPOB

				Case DocumentTextCleaner.Field.MotherName

				Case DocumentTextCleaner.Field.MotherPOB

                   Case DocumentTextCleaner.Field.ApproximateEndDate

                   ' Field names not listed are skipped rather than rejected.
                   Case Else


               End Select


           Next

		Return cleanParty
	End Function
End Class
