Imports ConversionStorage

''' <summary>
''' Builds one CleanedUpDocument from raw fields identified by Field. Dates are checked and
''' defaulted. Return-address values are cut to column width, and each cut is stored as a
''' ConversionLog record.
''' </summary>
Public Class DocumentTextCleaner


    ''' <summary>
    ''' Members are numbered from 0 in declaration order. DirtyFieldData stores these numbers, so
    ''' inserting or reordering members changes which field a stored name maps to.
    ''' </summary>
    Enum Field As Integer

        ''' <summary>
        ''' InstrumentCode has the value 0, so DocNumber is 11 and UCCDesc is 29. The Select Case in
        ''' Clean matches a stored FieldName against these numbers, so a stored 11 is handled as a
        ''' document number.
        ''' </summary>
        InstrumentCode
        InstrumentName
        Consideration
        UserID
        CustID
        CreateDateTime
        LastModDateTime
        ReturnDate
        ValidatedDate
        DeptID
        DocDate
        DocNumber
        EVendorID
        FileNumber
        LastModID
        Notes
        Pages
        Paid
        RecordDateTime
        ReceiptID
        ReceivedFrom
        ReleasedBy
        ReturnTo
        ReturnAdd1
        ReturnAdd2
        ReturnCity
        ReturnState
        ReturnZip
        TitleNumber
        UCCDesc
        ''' <summary>
        ''' No Case in Clean handles ApplicationDate or any member after it (values 30 to 91). An
        ''' entry carrying one of these numbers matches nothing and is skipped without a log line.
        ''' </summary>
        ApplicationDate
        MarriageDate
        IssueDate
        RecordedDate
        CeremonyType
        ApplicantsRelated
        HowRelated
        CeremonyCounty
        CeremonyCity
        ResidenceAddress
        ResidenceStreet
        ResidenceCity
        ResidenceState
        ResidenceZip
        ResidenceCounty
        Type
        FirstName
        MiddleName
        LastName
        MaidenName
        Suffix
        BirthName
        SSN
        Street
        City
        State
        Zip
        POB
        DOB
        DateEnded
        EndReason
        Education
        ProofType
        BirthPlace
        CourtType
        PreviousMarriageLocation
        PreviousEndReason
        Race
        MaritalStatus
        DivorceLocation
        MarriageCount
        InCityLimits
        AltStreet
        AltCity
        AltState
        AltZip
        AltCounty
        AltAddress
        AltInCityLimits
        AltFirstName
        AltMiddleName
        AltLastName
        PreviousFirstName
        PreviousMiddleName
        PreviousLastName
        HasFelonyConviction
        FelonyLocation
        FatherName
        FatherPOB
        MotherName
        MotherPOB
        ApproximateEndDate
    End Enum


    ''' <summary>
    ''' Walks dirtyFields once, in list order, and writes each recognised entry onto one new
    ''' CleanedUpDocument. An entry that appears twice is handled twice: the later value overwrites
    ''' the earlier one, and an over-long return value is logged twice. An empty list returns a
    ''' document that this method never touched. A Nothing list makes the For Each throw before any
    ''' work is done.
    ''' </summary>
    Public Shared Function Clean(ByVal dirtyFields As List(Of DirtyFieldData)) As CleanedUpDocument

        ' CleanDoc is the only object carried across loop passes. Any property whose field is
        ' absent from the list keeps whatever CleanedUpDocument starts with.
        Dim CleanDoc As New CleanedUpDocument

        ' docNum prefixes every log message. It is set only when the DocNumber field is reached,
        ' so fields earlier in the list log with an empty prefix.
        Dim docNum As String
        ' Each Clean* local is written and read only inside its own Case, so it carries nothing
        ' from one entry to the next. All shared state lives in CleanDoc and docNum.
        Dim CleanInstrumentCode As String
        Dim CleanInstrument As String
        Dim CleanConsideration As String
        Dim CleanUserID As String
        Dim CleanCustomer As String
        Dim CleanCreateDate As String
        Dim CleanLastModDate As String
        Dim CleanReturnDate As String
        Dim CleanValidationDate As String
        Dim CleanDepartment As String
        Dim CleanDocDate As String
        Dim CleanEVendorID As String
        Dim CleanFile As String
        Dim CleanLastModID As String
        Dim CleanNotes As String
        Dim CleanPages As String
        Dim CleanPaid As String
        Dim CleanRecordDateTime As String
        Dim CleanReceiptID As String
        Dim CleanReceivedFrom As String
        Dim CleanReleasedBy As String
        Dim CleanReturnTo As String
        Dim CleanReturnAdd1 As String
        Dim CleanReturnAdd2 As String
        Dim CleanReturnCity As String
        Dim CleanReturnState As String
        Dim CleanReturnZip As String
        Dim CleanTitleNum As String
        Dim CleanUCCDesc As String

        For Each dirtyField As DirtyFieldData In dirtyFields
            ' Matching is on the numeric Field value alone, so the list may hold entries in any
            ' order and may leave fields out.
            Select Case dirtyField.FieldName

                Case Field.InstrumentCode
                    CleanInstrumentCode = dirtyField.SingleValue
                    ' Appending String.Empty turns a Nothing value into "", so InstrumentCode is
                    ' never Nothing.
                    CleanDoc.InstrumentCode = CleanInstrumentCode & String.Empty

                Case Field.InstrumentName
                    CleanInstrument = dirtyField.SingleValue
                    ' InstrumentName and the other plain text fields are copied exactly as given,
                    ' with no trim, length check or Nothing guard, unlike InstrumentCode above it.
                    CleanDoc.InstrumentName = CleanInstrument

                Case Field.Consideration
                    CleanConsideration = dirtyField.SingleValue
                    CleanDoc.Consideration = CleanConsideration

                Case Field.UserID
                    CleanUserID = dirtyField.SingleValue
                    CleanDoc.UserID = CleanUserID

                Case Field.CustID
                    CleanCustomer = dirtyField.SingleValue
                    CleanDoc.CustID = CleanCustomer

                Case Field.CreateDateTime
                    ' IsDate returns False for Nothing, so a missing create date takes the logged
                    ' 1/1/1900 branch rather than throwing.
                    CleanCreateDate = dirtyField.SingleValue
                    ' A value passes only if IsDate accepts it under the current culture and its
                    ' year is after 1800. For example, "3/4/1750" fails the year test and gets
                    ' 1/1/1900. AndAlso stops Year from running on text that is not a date.
                    If IsDate(CleanCreateDate) AndAlso Year(CleanCreateDate) > 1800 Then
                        ' Year is handed the string itself, which VB converts to a Date under the
                        ' same current-culture rules that IsDate just accepted. That is why the
                        ' AndAlso guard must come first.
                        CleanDoc.CreateDateTime = dirtyField.SingleValue
                    Else
                        frmMain.WriteLogEntry(docNum + "> Invalid create date " + CleanCreateDate + ". Defaulting to 1/1/1900.")
                        ' DateValue parses under the current culture, but "1/1/1900" reads the
                        ' same whether the culture puts day or month first, so the default never
                        ' varies.
                        CleanDoc.CreateDateTime = DateValue("1/1/1900")
                    End If

                Case Field.LastModDateTime
                    CleanLastModDate = dirtyField.SingleValue
                    ' The rule is the same as for the create date. For example, "13/45/2020" fails
                    ' IsDate, and "2/2/1799" passes IsDate but fails the year test; both go to the
                    ' current-time fallback.
                    If IsDate(CleanLastModDate) AndAlso Year(CleanLastModDate) > 1800 Then
                        CleanDoc.LastModDateTime = dirtyField.SingleValue
                    Else
                        frmMain.WriteLogEntry(docNum + "> Invalid last mod date " + CleanLastModDate + ". Defaulting to today.")
                        ' Unlike the other dates, a bad last-modified date falls back to the
                        ' current date and time, not 1/1/1900.
                        CleanDoc.LastModDateTime = Now.Date + Now.TimeOfDay
                    End If

                Case Field.ReturnDate
                    ' Blank text is caught before IsDate, so an empty return date never reaches
                    ' the log or the 1900 default.
                    CleanReturnDate = dirtyField.SingleValue
                    ' A blank or whitespace return date becomes Nothing without a log entry. Only
                    ' non-blank text that fails the check gets the 1900 default.
                    If String.IsNullOrWhiteSpace(CleanReturnDate) Then
                        CleanDoc.ReturnDate = Nothing
                    Else
                        ' Non-blank text is checked the same way as the create date; "1/1/1801" is
                        ' the earliest first-of-year value that passes.
                        If IsDate(CleanReturnDate) AndAlso Year(CleanReturnDate) > 1800 Then
                            CleanDoc.ReturnDate = dirtyField.SingleValue
                        Else
                            frmMain.WriteLogEntry(docNum + "> Invalid return date " + CleanReturnDate + ". Defaulting to 1/1/1900.")
                            CleanDoc.ReturnDate = DateValue("1/1/1900")
                        End If
                    End If

                ' This is the only checked date with no fallback value, so Clean can return with
                ' ValidatedDate set to Nothing.
                Case Field.ValidatedDate
                    CleanValidationDate = dirtyField.SingleValue
                    If IsDate(CleanValidationDate) AndAlso Year(CleanValidationDate) > 1800 Then
                        CleanDoc.ValidatedDate = dirtyField.SingleValue
                    Else
                        frmMain.WriteLogEntry(docNum + "> Invalid validated date " + CleanValidationDate + ". Defaulting to nothing.")
                        ' An invalid validated date, including a blank one, is logged and left as
                        ' Nothing rather than defaulted.
                        CleanDoc.ValidatedDate = Nothing
                    End If

                Case Field.DeptID
                    CleanDepartment = dirtyField.SingleValue
                    CleanDoc.DeptID = CleanDepartment

                Case Field.DocDate
                    ' A Nothing value leaves DocDate untouched and writes no log; text that fails
                    ' the check is logged and cleared.
                    If Not dirtyField.SingleValue Is Nothing Then
                        CleanDocDate = dirtyField.SingleValue
                        ' Nothing is screened out above, but an empty string is not Nothing. It
                        ' reaches IsDate, fails, and is logged and cleared like any other bad
                        ' text.
                        If IsDate(CleanDocDate) AndAlso Year(CleanDocDate) > 1800 Then
                            CleanDoc.DocDate = dirtyField.SingleValue
                        Else
                            ' Unlike the other date messages, this one names no fallback, because
                            ' the field is simply cleared.
                            frmMain.WriteLogEntry(docNum + "> Invalid document date " + CleanDocDate)
                            CleanDoc.DocDate = Nothing
                        End If
                    End If

                Case Field.DocNumber
                    ' docNum also feeds the log messages of every field later in the list.
                    docNum = dirtyField.SingleValue
                    CleanDoc.DocNumber = docNum

                Case Field.EVendorID
                    CleanEVendorID = dirtyField.SingleValue
                    CleanDoc.EVendorID = CleanEVendorID

                Case Field.FileNumber
                    CleanFile = dirtyField.SingleValue
                    CleanDoc.FileNumber = CleanFile

                Case Field.LastModID
                    CleanLastModID = dirtyField.SingleValue
                    CleanDoc.LastModID = CleanLastModID

                Case Field.Notes
                    CleanNotes = dirtyField.SingleValue
                    CleanDoc.Notes = CleanNotes

                Case Field.Pages
                    CleanPages = dirtyField.SingleValue
                    ' Pages and Paid are stored as the raw text, with no numeric or yes/no check
                    ' here.
                    CleanDoc.Pages = CleanPages

                Case Field.Paid
                    CleanPaid = dirtyField.SingleValue
                    CleanDoc.Paid = CleanPaid

                Case Field.RecordDateTime
                    CleanRecordDateTime = dirtyField.SingleValue
                    ' The record date follows the same rule and the same 1/1/1900 fallback as the
                    ' create date.
                    If IsDate(CleanRecordDateTime) AndAlso Year(CleanRecordDateTime) > 1800 Then
                        CleanDoc.RecordDateTime = dirtyField.SingleValue
                    Else
                        frmMain.WriteLogEntry(docNum + "> Invalid record date " + CleanRecordDateTime + ". Defaulting to 1/1/1900.")
                        CleanDoc.RecordDateTime = DateValue("1/1/1900")
                    End If

                Case Field.ReceiptID
                    CleanReceiptID = dirtyField.SingleValue
                    CleanDoc.ReceiptID = CleanReceiptID

                Case Field.ReceivedFrom
                    CleanReceivedFrom = dirtyField.SingleValue
                    CleanDoc.ReceivedFrom = CleanReceivedFrom

                Case Field.ReleasedBy
                    CleanReleasedBy = dirtyField.SingleValue
                    CleanDoc.ReleasedBy = CleanReleasedBy

                Case Field.ReturnTo
                    CleanReturnTo = dirtyField.SingleValue
                    ' Over 50 characters, the value is cut and the change is stored as a
                    ' ConversionLog row instead of a frmMain log line.
                    If Len(CleanReturnTo) > 50 Then
                        ' Len returns 0 for Nothing, so a missing name skips the cut. For example,
                        ' a 60-character name keeps characters 0 to 49, and the 10 dropped
                        ' characters survive only in the log row's OriginalValue.
                        Dim cleanedName = CleanReturnTo.Substring(0, 50)

                        ' DocID is always 0 in these rows. A row is tied to its document only by
                        ' DocNumber, which is whatever docNum holds when this entry is processed.
                        Dim conversionLog = New ConversionStorage.Domain.ConversionLog() With
                                {
                                    .DocID = 0,
                                    .ConversionSection = "Documents",
                                    .DocNumber = docNum,
                                    .Exception = String.Empty,
                                    .Comment = "Truncating return name",
                                    .InnerException = String.Empty,
                                    .Type = "Truncation",
                                    .NewValue = cleanedName,
                                    .OriginalValue = CleanReturnTo
                                            }

                        ' The row is stored at once, inside the loop, before Clean returns. An
                        ' exception from StoreConversionLog leaves Clean with no document
                        ' returned, and any rows already stored for earlier fields remain.
                        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(conversionLog)
                        ' The cut value replaces the local so that the Trim below works on the
                        ' 50-character text and not on the original.
                        CleanReturnTo = cleanedName
                    End If
                    ' Trim runs after the cut. A value whose kept part ends in spaces is stored
                    ' shorter than 50 characters.
                    CleanDoc.ReturnTo = Trim(CleanReturnTo)

                Case Field.ReturnAdd1
                    CleanReturnAdd1 = dirtyField.SingleValue
                    ' ReturnAdd1 follows the same 50-character cut, log row and trim as ReturnTo.
                    ' Only the Comment text tells the rows apart.
                    If Len(CleanReturnAdd1) > 50 Then
                        Dim cleanedName = CleanReturnAdd1.Substring(0, 50)

                        Dim conversionLog = New ConversionStorage.Domain.ConversionLog() With
                                {
                                    .DocID = 0,
                                    .ConversionSection = "Documents",
                                    .DocNumber = docNum,
                                    .Exception = String.Empty,
                                    .Comment = "Truncating return address 1",
                                    .InnerException = String.Empty,
                                    .Type = "Truncation",
                                    .NewValue = cleanedName,
                                    .OriginalValue = CleanReturnAdd1
                                            }

                        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(conversionLog)
                        CleanReturnAdd1 = cleanedName
                    End If
                    ' The trim happens after the cut, so a 55-character address whose 50th
                    ' character is a space is stored with 49 characters or fewer.
                    CleanDoc.ReturnAdd1 = Trim(CleanReturnAdd1)

                Case Field.ReturnAdd2
                    CleanReturnAdd2 = dirtyField.SingleValue
                    ' ReturnAdd2 uses the same limit of 50 and the same pattern. Its row is told
                    ' apart by the "return address 2" comment.
                    If Len(CleanReturnAdd2) > 50 Then
                        Dim cleanedName = CleanReturnAdd2.Substring(0, 50)

                        Dim conversionLog = New ConversionStorage.Domain.ConversionLog() With
                                {
                                    .DocID = 0,
                                    .ConversionSection = "Documents",
                                    .DocNumber = docNum,
                                    .Exception = String.Empty,
                                    .Comment = "Truncating return address 2",
                                    .InnerException = String.Empty,
                                    .Type = "Truncation",
                                    .NewValue = cleanedName,
                                    .OriginalValue = CleanReturnAdd2
                                            }

                        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(conversionLog)
                        CleanReturnAdd2 = cleanedName
                    End If
                    ' As with the other return fields, a missing ReturnAdd2 is stored as an empty
                    ' string, not Nothing.
                    CleanDoc.ReturnAdd2 = Trim(CleanReturnAdd2)

                Case Field.ReturnCity
                    CleanReturnCity = dirtyField.SingleValue
                    ' The city also uses the 50-character limit. A city of exactly 50 characters
                    ' is kept whole and logs nothing, because the test is strictly greater than.
                    If Len(CleanReturnCity) > 50 Then
                        Dim cleanedName = CleanReturnCity.Substring(0, 50)

                        Dim conversionLog = New ConversionStorage.Domain.ConversionLog() With
                                {
                                    .DocID = 0,
                                    .ConversionSection = "Documents",
                                    .DocNumber = docNum,
                                    .Exception = String.Empty,
                                    .Comment = "Truncating return city",
                                    .InnerException = String.Empty,
                                    .Type = "Truncation",
                                    .NewValue = cleanedName,
                                    .OriginalValue = CleanReturnCity
                                            }

                        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(conversionLog)
                        CleanReturnCity = cleanedName
                    End If
                    CleanDoc.ReturnCity = Trim(CleanReturnCity)

                ' ReturnState is trimmed but never length-checked, unlike the customer State.
                Case Field.ReturnState
                    CleanReturnState = dirtyField.SingleValue
                    ' Without a length check, the whole trimmed value goes to CleanDoc however
                    ' long it is.
                    CleanDoc.ReturnState = Trim(CleanReturnState)

                Case Field.ReturnZip
                    CleanReturnZip = dirtyField.SingleValue
                    ' Zip allows 10 characters, the same limit as the customer Zip.
                    If Len(CleanReturnZip) > 10 Then
                        ' For example, "12345-67890" has 11 characters and is cut to "12345-6789".
                        ' The stored row keeps both forms.
                        Dim cleanedName = CleanReturnZip.Substring(0, 10)

                        Dim conversionLog = New ConversionStorage.Domain.ConversionLog() With
                                {
                                    .DocID = 0,
                                    .ConversionSection = "Documents",
                                    .DocNumber = docNum,
                                    .Exception = String.Empty,
                                    .Comment = "Truncating return zip",
                                    .InnerException = String.Empty,
                                    .Type = "Truncation",
                                    .NewValue = cleanedName,
                                    .OriginalValue = CleanReturnZip
                                            }

                        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(conversionLog)
                        CleanReturnZip = cleanedName
                    End If
                    ' Trimming after the cut can shorten a zip further: "12345     X" is cut to
                    ' "12345     " and stored as "12345".
                    CleanDoc.ReturnZip = Trim(CleanReturnZip)

                Case Field.TitleNumber
                    CleanTitleNum = dirtyField.SingleValue
                    ' TitleNumber and UCCDesc are copied untouched, so surrounding spaces and
                    ' over-long text pass through to CleanDoc.
                    CleanDoc.TitleNumber = CleanTitleNum

                Case Field.UCCDesc
                    CleanUCCDesc = dirtyField.SingleValue
                    CleanDoc.UCCDesc = CleanUCCDesc
            End Select

        Next

        ' By the time CleanDoc is returned, every truncation row for it has already been stored,
        ' while this method itself saves nothing about the document.
        Return CleanDoc
    End Function

End Class
