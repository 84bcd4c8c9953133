' Converts marriage license records from an OleDb source into SQL Server destination tables, one
' source row at a time. Each row becomes one license, then a bride party and a groom party, then
' up to two parent rows for each party. Raw column values are packed into DirtyFieldData lists and
' passed through MarriageLicenseTextCleaner or MarriagePartyTextCleaner. The cleaned values are
' mapped onto ConversionStorage domain objects and stored. The order of steps matters because each
' child row takes the IDENT_CURRENT identity read right after its parent is stored, and every
' write failure goes to the conversion log so the loop can move on.
Partial Module modMain
    ''' <summary>
    ''' Reads through conSrc and writes through conDest, and never opens either connection.
    ''' ExecuteReader on conSrc and the ExecuteScalar and ExecuteNonQuery calls on conDest therefore
    ''' need both connections open before the call. Rows come from tblMarriageLicense joined to
    ''' tblTransactionItem, and each is written to MarriageLicenses, MarriageParties and
    ''' MarriagePartyParents.
    ''' </summary>
    Public Sub ConvertMarriageLicenses(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As SqlClient.SqlConnection)
        ' cmd holds the single source SELECT and serves both the data adapter and the row-by-row
        ' reader below, so both see the same query text.
        Dim cmd As New OleDb.OleDbCommand
        Dim cmdCount As New OleDb.OleDbCommand
        ' cmdInsert is shared by every destination query in the loop: identity lookups and parent
        ' inserts. Each use overwrites its CommandText, and the parameterised inserts clear its
        ' Parameters first.
        Dim cmdInsert As New SqlClient.SqlCommand
        Dim da As New OleDb.OleDbDataAdapter
        Dim dr As OleDb.OleDbDataReader
        ' dt is filled only to count the matching rows. The conversion itself reads from the data
        ' reader, not from this table.
        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim intTotalRecs As Integer
        cmd.Connection = conSrc
        cmdCount.Connection = conSrc
        cmdInsert.Connection = conDest
        'Get a count of total records
        strSQL = "SELECT tblMarriageLicense.*, InstrumentNumber, MarriageDate, TransactionItemId, RecordDate, DirectName AS GroomName, IndirectName AS BrideName, Text03 AS aProofType, Text04 AS bProofType FROM tblMarriageLicense LEFT JOIN tblTransactionItem ON tblMarriageLicense.MarriageLicenseID = tblTransactionItem.TransactionItemId WHERE ALastName IS NOT NULL AND BLastName IS NOT NULL AND tblMarriageLicense.MarriageLicenseId IN(SELECT TransactionItemId FROM tblTransactionItem WHERE RecordDate < '1/1/2014')"
        ' The query keeps only licenses with both last names present and a matching transaction
        ' item recorded before a fixed cutoff date. It also aliases the transaction item's name
        ' and text columns, including the two proof type columns read further down as AProofType
        ' and bProofType.
        cmd.CommandText = strSQL
        da.SelectCommand = cmd
        ' Fill runs the query once and buffers every matching row into dt. If conSrc is closed,
        ' Fill opens it and then returns it to its earlier state.
        da.Fill(dt)
        ' intTotalRecs holds the buffered row count, taken before any conversion starts.
        intTotalRecs = dt.Rows.Count
        ' The same query runs a second time, as a forward-only reader. Each loop pass below
        ' consumes exactly one row. The loop's own SQL commands go through conDest, so conSrc
        ' serves only this reader while it is open.
        dr = cmd.ExecuteReader()
        ' Each pass converts one license and both of its parties. Any variable declared inside the
        ' loop starts fresh for the next row.
        Do While dr.Read
            ' The list is new on every row, so fields from the previous license are never handed
            ' to the cleaner again.
            Dim licenseFieldData As New List(Of DirtyFieldData)
            Dim docNum As String = String.Empty
            ' When the transaction item id is null, docNum stays an empty string, and that empty
            ' value is still passed to GetKeyId on the next line.
            If Not IsDBNull(dr("TransactionItemId")) Then
                docNum = Trim(dr("TransactionItemId")).ToString
            End If
            ' intDocId is looked up through conDest using the trimmed transaction id. It is kept
            ' for RecordedDocID on the license further down.
            Dim intDocId As Integer = GlobalMethods.GetKeyId(conDest, docNum)

            ' Every field block follows this pattern. A key variable names the source column. An
            ' empty key skips the reader lookup entirely, so the field goes to the cleaner as an
            ' empty string. A database null also leaves the value empty. Trim relies on implicit
            ' conversion of the column value to String, so a date or number column arrives in its
            ' current-culture string form.
            Dim licenseKey As String = "InstrumentNumber"
            Dim licenseNumber As String = String.Empty
            If Not String.IsNullOrEmpty(licenseKey) Then
                If Not IsDBNull(dr(licenseKey)) Then
                    licenseNumber = Trim(dr(licenseKey))
                End If
            End If
            ' fieldData is assigned a new instance before each Add. Reusing one instance would
            ' leave the list holding the same object several times, with every entry showing the
            ' last field's values.
            Dim fieldData As New DirtyFieldData
            ' DataType tells the cleaner how to interpret SingleValue. The license number is
            ' tagged String, so it is not parsed as a number or date.
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.DocNumber
            fieldData.SingleValue = licenseNumber
            licenseFieldData.Add(fieldData)

            ' The application date is taken from the EffectiveDate column of tblMarriageLicense,
            ' not from a column named after the application.
            Dim applicationDateKey As String = "EffectiveDate"
            Dim applicationDate As String = String.Empty
            If Not String.IsNullOrEmpty(applicationDateKey) Then
                If Not IsDBNull(dr(applicationDateKey)) Then
                    applicationDate = Trim(dr(applicationDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            ' The date blocks tag their values as Date and leave the conversion of the string form
            ' to the cleaner.
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.ApplicationDate
            fieldData.SingleValue = applicationDate
            licenseFieldData.Add(fieldData)

            ' MarriageDate is read from the joined column listed explicitly in the SELECT.
            Dim MarriageDateKey As String = "MarriageDate"
            Dim MarriageDate As String = String.Empty
            If Not String.IsNullOrEmpty(MarriageDateKey) Then
                If Not IsDBNull(dr(MarriageDateKey)) Then
                    MarriageDate = Trim(dr(MarriageDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.MarriageDate
            fieldData.SingleValue = MarriageDate
            licenseFieldData.Add(fieldData)

            ' The source IssueDate goes to the cleaner like the other dates, but the stored
            ' license takes its issue date from a constant further down.
            Dim IssueDateKey As String = "IssueDate"
            Dim IssueDate As String = String.Empty
            If Not String.IsNullOrEmpty(IssueDateKey) Then
                If Not IsDBNull(dr(IssueDateKey)) Then
                    IssueDate = Trim(dr(IssueDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.IssueDate
            fieldData.SingleValue = IssueDate
            licenseFieldData.Add(fieldData)

            ' Column lookup by name is used here with a lower-case spelling of the RecordDate
            ' column selected from tblTransactionItem. The value becomes the license's
            ' RecordedDate.
            Dim recordDateKey As String = "recordDate"
            Dim recordDate As String = String.Empty
            If Not String.IsNullOrEmpty(recordDateKey) Then
                If Not IsDBNull(dr(recordDateKey)) Then
                    recordDate = Trim(dr(recordDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.RecordedDate
            fieldData.SingleValue = recordDate
            licenseFieldData.Add(fieldData)

            ' The key is empty, so the reader is not consulted and CeremonyType reaches the
            ' cleaner as an empty string. The same holds for HowRelated, CeremonyCounty and
            ' CeremonyCity below.
            Dim CeremonyTypeKey As String = ""
            Dim CeremonyType As String = String.Empty
            If Not String.IsNullOrEmpty(CeremonyTypeKey) Then
                If Not IsDBNull(dr(CeremonyTypeKey)) Then
                    CeremonyType = Trim(dr(CeremonyTypeKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.CeremonyType
            fieldData.SingleValue = CeremonyType
            licenseFieldData.Add(fieldData)

            Dim HowRelatedKey As String = ""
            Dim HowRelated As String = String.Empty
            If Not String.IsNullOrEmpty(HowRelatedKey) Then
                If Not IsDBNull(dr(HowRelatedKey)) Then
                    HowRelated = Trim(dr(HowRelatedKey))
                End If
            End If
            ' With an empty key, HowRelated is already empty here, so this step leaves it as
            ' String.Empty either way.
            If String.IsNullOrEmpty(HowRelated) Then
                HowRelated = String.Empty
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.HowRelated
            fieldData.SingleValue = HowRelated
            licenseFieldData.Add(fieldData)

            Dim CeremonyCountyKey As String = ""
            Dim CeremonyCounty As String = String.Empty
            If Not String.IsNullOrEmpty(CeremonyCountyKey) Then
                If Not IsDBNull(dr(CeremonyCountyKey)) Then
                    CeremonyCounty = Trim(dr(CeremonyCountyKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.CeremonyCounty
            fieldData.SingleValue = CeremonyCounty
            licenseFieldData.Add(fieldData)

            Dim CeremonyCityKey As String = ""
            Dim CeremonyCity As String = String.Empty
            If Not String.IsNullOrEmpty(CeremonyCityKey) Then
                If Not IsDBNull(dr(CeremonyCityKey)) Then
                    CeremonyCity = Trim(dr(CeremonyCityKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.CeremonyCity
            fieldData.SingleValue = CeremonyCity
            licenseFieldData.Add(fieldData)


            ' The license residence comes from the A-prefixed applicant columns. The groom section
            ' reads the same four columns again for the groom's own address.
            Dim LicenseResidenceKey As String = "AResidence"
            Dim LicenseResidence As String = String.Empty
            If Not String.IsNullOrEmpty(LicenseResidenceKey) Then
                If Not IsDBNull(dr(LicenseResidenceKey)) Then
                    LicenseResidence = Trim(dr(LicenseResidenceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceStreet
            fieldData.SingleValue = LicenseResidence
            licenseFieldData.Add(fieldData)

            ' Residence city follows the same pattern, from the AResidenceCity column.
            Dim LicenseResidenceCityKey As String = "AResidenceCity"
            Dim LicenseResidenceCity As String = String.Empty
            If Not String.IsNullOrEmpty(LicenseResidenceCityKey) Then
                If Not IsDBNull(dr(LicenseResidenceCityKey)) Then
                    LicenseResidenceCity = Trim(dr(LicenseResidenceCityKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceCity
            fieldData.SingleValue = LicenseResidenceCity
            licenseFieldData.Add(fieldData)

            ' The residence state text is cleaned here and converted to a state id only when the
            ' license object is filled.
            Dim LicenseResidenceStateKey As String = "AResidenceState"
            Dim LicenseResidenceState As String = String.Empty
            If Not String.IsNullOrEmpty(LicenseResidenceStateKey) Then
                If Not IsDBNull(dr(LicenseResidenceStateKey)) Then
                    LicenseResidenceState = Trim(dr(LicenseResidenceStateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceState
            fieldData.SingleValue = LicenseResidenceState
            licenseFieldData.Add(fieldData)

            Dim LicenseResidenceZipKey As String = "AResidenceZip"
            Dim LicenseResidenceZip As String = String.Empty
            If Not String.IsNullOrEmpty(LicenseResidenceZipKey) Then
                If Not IsDBNull(dr(LicenseResidenceZipKey)) Then
                    LicenseResidenceZip = Trim(dr(LicenseResidenceZipKey))
                End If
            End If
            ' ResidenceZip is the last license field. After it the list holds thirteen entries for
            ' the cleaner.
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceZip
            fieldData.SingleValue = LicenseResidenceZip

            licenseFieldData.Add(fieldData)


            ' The progress message shows the raw trimmed license number, before cleaning.
            GlobalMethods.UpdateStatus("Converting marriage license " & licenseNumber, False)
            ' All license values written below come from this cleaned object, not from the raw
            ' strings gathered above.
            Dim license As CleanedUpMarriageLicense = MarriageLicenseTextCleaner.Clean(licenseFieldData)


            ' StoreLicenses accepts a list, so each row's single license is wrapped in a one-item
            ' list.
            Dim licenselist As New List(Of ConversionStorage.Domain.MarriageLicense)

            Dim newLicense As ConversionStorage.Domain.MarriageLicense = New ConversionStorage.Domain.MarriageLicense
            ' DocID repeats the GetKeyId lookup with the same docNum used for intDocId, which goes
            ' into RecordedDocID a few lines down.
            newLicense.DocID = GlobalMethods.GetKeyId(conDest, docNum)
            ' Fields with no source column get fixed defaults: zero ids and empty strings. This
            ' applies to the receipt, issuer, ceremony county, city and state, and titles.
            newLicense.ReceiptID = 0
            newLicense.LicenseNumber = license.LicenseNumber
            newLicense.IssuedBy = 0
            ' IssueDate is set from a constant date, so the cleaned source issue date is not used
            ' for the stored license.
            newLicense.IssueDate = DateValue("1/1/1900")
            newLicense.ApplicationDate = license.ApplicationDate
            newLicense.IssuedByCounty = String.Empty
            newLicense.CeremonyCounty = String.Empty
            ' CeremonyType and HowRelated come from the cleaner, which received empty strings for
            ' both because their keys are empty.
            newLicense.CeremonyType = license.CeremonyType
            newLicense.RecordedDocID = intDocId
            newLicense.AreApplicantsRelated = license.AreApplicantsRelated
            newLicense.HowRelated = license.HowRelated
            newLicense.IssuedByTitle = String.Empty
            newLicense.MarriageLocation = String.Empty
            newLicense.CeremonyCity = String.Empty
            newLicense.CeremonyState = 0
            newLicense.RecordeByTitle = String.Empty
            newLicense.MarriageDate = license.MarriageDate
            newLicense.ResidenceStreet = license.ResidenceStreet
            newLicense.ResidenceCity = license.ResidenceCity
            ' The cleaned residence state text is translated to a destination state id through
            ' GetStateID on conDest.
            newLicense.ResidenceState = GlobalMethods.GetStateID(conDest, license.ResidenceState)
            newLicense.ResidenceZip = license.ResidenceZip
            ' RecordedDate comes from the transaction item's RecordDate after cleaning.
            newLicense.RecordedDate = license.RecordedDate

            licenselist.Add(newLicense)
            ' Write failures are caught and logged so one bad license does not stop the run. Its
            ' parties and parents are skipped, as there is no license id to link them to.
            Try
                ' This store must finish before the identity read below, because that read is what
                ' links the parties to this license.
                ConversionStorage.DataController.MarriageLicense.StoreLicenses(licenselist)
            Catch ex As Exception
                ' The log entry records DocID 0 and identifies the failed row by its cleaned
                ' license number. Only ex.Message is kept, and InnerException is logged empty.
                Dim comment As String = "Exception occurred writing marriage license record"
                Dim inner As String = String.Empty
                Dim section = "Marriage Licenses"
                Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                    .DocID = 0,
                    .ConversionSection = section,
                    .DocNumber = license.LicenseNumber,
                    .Exception = ex.Message,
                    .Comment = comment,
                    .InnerException = inner,
                    .Type = "Exception",
                    .NewValue = String.Empty,
                    .OriginalValue = String.Empty}
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                Continue Do
            End Try

            ' IDENT_CURRENT returns the last identity value generated for the MarriageLicenses
            ' table. It is read straight after the store so it points at the license just written.
            ' Both party rows use it as their LicenseID.
            strSQL = "SELECT IDENT_CURRENT('MarriageLicenses')"
            cmdInsert.CommandText = strSQL
            ' Appending an empty string turns a null scalar into text. Val then yields 0 for empty
            ' or non-numeric text and the leading number otherwise. The Double result is converted
            ' to Integer on assignment.
            Dim newLicenseId As Integer = Val(cmdInsert.ExecuteScalar & "")

            ' The bride's fields go into their own list and use the B-prefixed source columns.
            Dim BridefieldData As New List(Of DirtyFieldData)
            ' County is the first bride field and is tagged ResidenceCounty. The cleaner returns
            ' it as County.
            Dim BrideResidenceCountyKey As String = "BResidenceCounty"
            Dim BrideResidenceCounty As String = String.Empty
            If Not String.IsNullOrEmpty(BrideResidenceCountyKey) Then
                If Not IsDBNull(dr(BrideResidenceCountyKey)) Then
                    BrideResidenceCounty = Trim(dr(BrideResidenceCountyKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceCounty
            fieldData.SingleValue = BrideResidenceCounty
            BridefieldData.Add(fieldData)

            ' The bride's street, city, state and zip come from her own BResidence columns and are
            ' tagged with the plain Street, City, State and Zip fields, not the license residence
            ' fields.
            Dim BrideResidenceKey As String = "BResidence"
            Dim BrideResidence As String = String.Empty
            If Not String.IsNullOrEmpty(BrideResidenceKey) Then
                If Not IsDBNull(dr(BrideResidenceKey)) Then
                    BrideResidence = Trim(dr(BrideResidenceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Street
            fieldData.SingleValue = BrideResidence
            BridefieldData.Add(fieldData)

            Dim BrideCityKey As String = "BResidenceCity"
            Dim BrideCity As String = String.Empty
            If Not String.IsNullOrEmpty(BrideCityKey) Then
                If Not IsDBNull(dr(BrideCityKey)) Then
                    BrideCity = Trim(dr(BrideCityKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.City
            fieldData.SingleValue = BrideCity
            BridefieldData.Add(fieldData)

            Dim BrideStateKey As String = "BResidenceState"
            Dim BrideState As String = String.Empty
            If Not String.IsNullOrEmpty(BrideStateKey) Then
                If Not IsDBNull(dr(BrideStateKey)) Then
                    BrideState = Trim(dr(BrideStateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.State
            fieldData.SingleValue = BrideState
            BridefieldData.Add(fieldData)

            Dim BrideZipKey As String = "BResidenceZip"
            Dim BrideZip As String = String.Empty
            If Not String.IsNullOrEmpty(BrideZipKey) Then
                If Not IsDBNull(dr(BrideZipKey)) Then
                    BrideZip = Trim(dr(BrideZipKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Zip
            fieldData.SingleValue = BrideZip
            BridefieldData.Add(fieldData)

            ' The birth city is only held in bPOB here. It is combined with the birth state
            ' further down and has no field of its own.
            Dim bPOBKey As String = "BBirthCty"
            Dim bPOB As String = String.Empty
            If Not String.IsNullOrEmpty(bPOBKey) Then
                If Not IsDBNull(dr(bPOBKey)) Then
                    bPOB = Trim(dr(bPOBKey))
                End If
            End If

            Dim bPOBStateKey As String = "BBirthState"
            Dim bPOBState As String = String.Empty
            If Not String.IsNullOrEmpty(bPOBStateKey) Then
                If Not IsDBNull(dr(bPOBStateKey)) Then
                    bPOBState = Trim(dr(bPOBStateKey))
                End If
            End If
            ' A leading space is added only when a birth state exists. The concatenation below
            ' then reads as "city state" without a trailing space when the state is missing.
            If Not String.IsNullOrEmpty(bPOBState) Then
                bPOBState = " " & bPOBState
            End If

            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.POB
            ' The POB field receives the state with its leading space. For birth city "Avon" and
            ' state "KY", POB gets " KY", which is later looked up through GetStateID after
            ' cleaning.
            fieldData.SingleValue = bPOBState
            BridefieldData.Add(fieldData)

            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.BirthPlace
            ' BirthPlace joins city and the spaced state. "Avon" and " KY" give "Avon KY", and a
            ' missing state leaves just "Avon".
            fieldData.SingleValue = bPOB & bPOBState
            BridefieldData.Add(fieldData)

            ' The bride's birth date is tagged Date and is cleaned into DOB.
            Dim BrideDOBKey As String = "BBirthDate"
            Dim BrideDOB As String = String.Empty
            If Not String.IsNullOrEmpty(BrideDOBKey) Then
                If Not IsDBNull(dr(BrideDOBKey)) Then
                    BrideDOB = Trim(dr(BrideDOBKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.DOB
            fieldData.SingleValue = BrideDOB
            BridefieldData.Add(fieldData)

            ' The race text goes to the cleaner, but the stored RaceID comes from bRaceId, which
            ' stays 0.
            Dim bRaceKey As String = "BRace"
            Dim bRace As String = String.Empty
            If Not String.IsNullOrEmpty(bRaceKey) Then
                If Not IsDBNull(dr(bRaceKey)) Then
                    bRace = Trim(dr(bRaceKey))
                End If
            End If

            ' The key is fixed, so there is no empty-key guard. A null column leaves the
            ' description empty and the id at 0.
            Dim bProofTypekey As String = "bProofType"
            Dim bProofType As String = String.Empty
            Dim bProofTypeId As Integer = 0
            If Not IsDBNull(dr(bProofTypekey)) Then
                bProofType = Trim(dr(bProofTypekey))
                ' Contains is case-sensitive and the tests run in this order, so the first match
                ' wins. "Drivers License" gives 1, "Birth Certificate" gives 3, "Passport" gives
                ' 2, anything with "Gov" gives 4, and any other non-null text gives 5. Text
                ' holding both "Drivers" and "Birth" gets 1.
                If bProofType.Contains("Drivers") Then
                    bProofTypeId = 1
                ElseIf bProofType.Contains("Birth") Then
                    bProofTypeId = 3
                ElseIf bProofType.Contains("Passport") Then
                    bProofTypeId = 2
                ElseIf bProofType.Contains("Gov") Then
                    bProofTypeId = 4
                Else
                    bProofTypeId = 5
                End If
            End If

            ' Race is added after the proof type mapping. The field order in the list does not
            ' affect which value the cleaner gets for each field name.
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Race
            fieldData.SingleValue = bRace
            BridefieldData.Add(fieldData)

            ' This count starts at 0 and stays 0 for a null column.
            Dim BPrevMarriageCountKey As String = "BPrevMarriageCount"
            Dim BPrevMarriageCount As Integer = 0
            If Not String.IsNullOrEmpty(BPrevMarriageCountKey) Then
                If Not IsDBNull(dr(BPrevMarriageCountKey)) Then
                    ' Val on the string form accepts only a leading number. "2" gives 2, and text
                    ' that does not start with a digit gives 0.
                    BPrevMarriageCount = Val(dr(BPrevMarriageCountKey) & "")
                End If
            End If
            ' One is added so the value sent as MarriageCount includes this marriage. A previous
            ' count of 2 becomes 3, and a null count becomes 1.
            BPrevMarriageCount += 1
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Numeric
            fieldData.FieldName = DocumentTextCleaner.Field.MarriageCount
            fieldData.SingleValue = BPrevMarriageCount
            BridefieldData.Add(fieldData)

            ' The end date of the previous marriage is tagged Date and is cleaned into DateEnded.
            Dim bMarriageEndDateKey As String = "BPrevMarriageEndDate"
            Dim bMarriageEndDate As String = String.Empty
            If Not String.IsNullOrEmpty(bMarriageEndDateKey) Then
                If Not IsDBNull(dr(bMarriageEndDateKey)) Then
                    bMarriageEndDate = Trim(dr(bMarriageEndDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.DateEnded
            fieldData.SingleValue = bMarriageEndDate
            BridefieldData.Add(fieldData)

            ' The end reason text goes to the cleaner, but the stored EndReasonID comes from
            ' bDeathReasonId, which stays 0.
            Dim bMarriageEndReasonKey As String = "BPrevMarriageEndReason"
            Dim bMarriageEndReason As String = String.Empty
            If Not String.IsNullOrEmpty(bMarriageEndReasonKey) Then
                If Not IsDBNull(dr(bMarriageEndReasonKey)) Then
                    bMarriageEndReason = Trim(dr(bMarriageEndReasonKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.EndReason
            fieldData.SingleValue = bMarriageEndReason
            BridefieldData.Add(fieldData)

            ' The empty key means the bride's previous marriage location reaches the cleaner as an
            ' empty string.
            Dim PrevMarriageLocationKey As String = ""
            Dim PrevMarriageLocation As String = String.Empty
            If Not String.IsNullOrEmpty(PrevMarriageLocationKey) Then
                If Not IsDBNull(dr(PrevMarriageLocationKey)) Then
                    PrevMarriageLocation = Trim(dr(PrevMarriageLocationKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousMarriageLocation
            fieldData.SingleValue = PrevMarriageLocation
            BridefieldData.Add(fieldData)

            ' First, middle and last names come from the B-prefixed name columns. The query
            ' guarantees BLastName is not null.
            Dim bFirstNameKey As String = "BFirstName"
            Dim bFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(bFirstNameKey) Then
                If Not IsDBNull(dr(bFirstNameKey)) Then
                    bFirstName = Trim(dr(bFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.FirstName
            fieldData.SingleValue = bFirstName
            BridefieldData.Add(fieldData)

            Dim bMiddleNameKey As String = "BMiddleName"
            Dim bMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(bMiddleNameKey) Then
                If Not IsDBNull(dr(bMiddleNameKey)) Then
                    bMiddleName = Trim(dr(bMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.MiddleName
            fieldData.SingleValue = bMiddleName
            BridefieldData.Add(fieldData)

            Dim bLastNameKey As String = "BLastName"
            Dim bLastName As String = String.Empty
            If Not String.IsNullOrEmpty(bLastNameKey) Then
                If Not IsDBNull(dr(bLastNameKey)) Then
                    bLastName = Trim(dr(bLastNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.LastName
            fieldData.SingleValue = bLastName
            BridefieldData.Add(fieldData)

            Dim bSuffixKey As String = "BSuffix"
            Dim bSuffix As String = String.Empty
            If Not String.IsNullOrEmpty(bSuffixKey) Then
                If Not IsDBNull(dr(bSuffixKey)) Then
                    bSuffix = Trim(dr(bSuffixKey))
                End If
            End If

            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Suffix
            fieldData.SingleValue = bSuffix
            BridefieldData.Add(fieldData)

            ' The maiden name column is tagged PreviousLastName. The cleaned value later becomes
            ' the bride's MaidenName.
            Dim bMaidenNameKey As String = "BMaidenName"
            Dim bMaidenName As String = String.Empty
            If Not String.IsNullOrEmpty(bMaidenNameKey) Then
                If Not IsDBNull(dr(bMaidenNameKey)) Then
                    bMaidenName = Trim(dr(bMaidenNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousLastName
            fieldData.SingleValue = bMaidenName
            BridefieldData.Add(fieldData)

            ' Previous first and middle names, the alternate names and the felony fields below all
            ' have empty keys, so each reaches the cleaner as an empty string.
            Dim BPreviousFirstNameKey As String = ""
            Dim BPreviousFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(BPreviousFirstNameKey) Then
                If Not IsDBNull(dr(BPreviousFirstNameKey)) Then
                    BPreviousFirstName = Trim(dr(BPreviousFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousFirstName
            fieldData.SingleValue = BPreviousFirstName
            BridefieldData.Add(fieldData)

            Dim bPrevMiddleNameKey As String = ""
            Dim bPrevMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(bPrevMiddleNameKey) Then
                If Not IsDBNull(dr(bPrevMiddleNameKey)) Then
                    bPrevMiddleName = Trim(dr(bPrevMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousMiddleName
            fieldData.SingleValue = bPrevMiddleName
            BridefieldData.Add(fieldData)

            Dim bAltLastNameKey As String = ""
            Dim bAltLastName As String = String.Empty
            If Not String.IsNullOrEmpty(bAltLastNameKey) Then
                If Not IsDBNull(dr(bAltLastNameKey)) Then
                    bAltLastName = Trim(dr(bAltLastNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltLastName
            fieldData.SingleValue = bAltLastName
            BridefieldData.Add(fieldData)

            Dim bAltFirstNameKey As String = ""
            Dim bAltFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(bAltFirstNameKey) Then
                If Not IsDBNull(dr(bAltFirstNameKey)) Then
                    bAltFirstName = Trim(dr(bAltFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltFirstName
            fieldData.SingleValue = bAltFirstName
            BridefieldData.Add(fieldData)

            Dim bAltMiddleNameKey As String = ""
            Dim bAltMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(bAltMiddleNameKey) Then
                If Not IsDBNull(dr(bAltMiddleNameKey)) Then
                    bAltMiddleName = Trim(dr(bAltMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltMiddleName
            fieldData.SingleValue = bAltMiddleName
            BridefieldData.Add(fieldData)

            Dim bHasFelonyKey As String = ""
            Dim bHasFelony As String = String.Empty
            If Not String.IsNullOrEmpty(bHasFelonyKey) Then
                If Not IsDBNull(dr(bHasFelonyKey)) Then
                    bHasFelony = Trim(dr(bHasFelonyKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.HasFelonyConviction
            fieldData.SingleValue = bHasFelony
            BridefieldData.Add(fieldData)

            Dim bFelonyPlaceKey As String = ""
            Dim bFelonyPlace As String = String.Empty
            If Not String.IsNullOrEmpty(bFelonyPlaceKey) Then
                If Not IsDBNull(dr(bFelonyPlaceKey)) Then
                    bFelonyPlace = Trim(dr(bFelonyPlaceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.FelonyLocation
            fieldData.SingleValue = bFelonyPlace
            BridefieldData.Add(fieldData)

            ' The numeric Type field marks this party for the cleaner: 2 here for the bride, 1 in
            ' the groom section. The cleaned PartyType becomes the stored Type.
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Numeric
            fieldData.FieldName = DocumentTextCleaner.Field.Type
            fieldData.SingleValue = 2
            BridefieldData.Add(fieldData)

            Dim BrideList As New List(Of ConversionStorage.Domain.MarriageParty)
            ' Every bride value written below comes from this cleaned object, except the proof
            ' type id and description and the fixed zero and empty defaults.
            Dim Bride As CleanedUpMarriageParty = MarriagePartyTextCleaner.Clean(BridefieldData)

            ' Both ids stay 0 and are stored as EndReasonID and RaceID. The race and end reason
            ' text is not mapped to ids here.
            Dim bDeathReasonId As Integer = 0
            Dim bRaceId As Integer = 0

            Dim newBride As New ConversionStorage.Domain.MarriageParty
            ' LicenseID links the bride to the license identity read just after the license was
            ' stored.
            newBride.LicenseID = newLicenseId
            newBride.Type = Bride.PartyType
            newBride.LastName = Bride.LastName
            newBride.FirstName = Bride.FirstName
            newBride.MiddleName = Bride.MiddleName
            newBride.MarrigeCount = Bride.MarriageCount
            newBride.CourtType = Bride.CourtType
            ' ProofTypeID and ProofDescription come straight from the mapping above, not from the
            ' cleaner.
            newBride.ProofTypeID = bProofTypeId
            newBride.ResidenceCounty = Bride.County
            newBride.BirthPlace = Bride.BirthPlace
            newBride.DOB = Bride.DOB
            ' The cleaned POB, the spaced state text, is converted to a state id. The residence
            ' state is converted the same way a few lines down.
            newBride.POB = GlobalMethods.GetStateID(conDest, Bride.POB)
            newBride.RaceID = bRaceId
            newBride.DateEnded = Bride.DateEnded
            newBride.EndReasonID = bDeathReasonId
            ' The bride's MaidenName is the cleaned PreviousLastName taken from BMaidenName.
            newBride.MaidenName = Bride.PrevLastName
            ' Marital status, SSN, parent details and alternate city, county and birth name have
            ' no source and get empty strings or zeros. Parents are written to their own table
            ' further down.
            newBride.MaritalStatus = String.Empty
            newBride.ProofDescription = bProofType
            newBride.MaritalStatusID = 0
            newBride.SSN = String.Empty
            newBride.PreviousMarriageLocation = Bride.PreviousMarriageLocation
            newBride.FatherBirthLocation = String.Empty
            newBride.FatherName = String.Empty
            newBride.FatherPOB = 0
            newBride.MotherBirthLocation = String.Empty
            newBride.MotherName = String.Empty
            newBride.MotherPOB = 0
            newBride.Street = Bride.Street
            newBride.City = Bride.City
            newBride.State = GlobalMethods.GetStateID(conDest, Bride.State)
            newBride.Zip = Bride.Zip
            newBride.AltCity = String.Empty
            newBride.AltCounty = String.Empty
            newBride.BirthName = String.Empty
            newBride.AltFirstName = Bride.AltFirstName
            newBride.AltMiddleName = Bride.AltMiddleName
            newBride.AltLastName = Bride.AltLastName
            newBride.FelonyLocation = Bride.FelonyLocation
            newBride.HasFelonyConviction = Bride.HasFelonyConviction
            BrideList.Add(newBride)
            ' A failed bride store is caught and logged, and its parent rows are skipped.
            Dim brideStored As Boolean = True
            Try
                ' The party store must come before the MarriageParties identity read, because that
                ' identity is the PartyID of the bride's parent rows.
                ConversionStorage.DataController.MarriageParty.StoreMarriageParties(BrideList)
            Catch ex As Exception
                Dim comment As String = "Exception occurred writing bride record"
                Dim inner As String = String.Empty
                Dim section = "Marriage Licenses"
                Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                    .DocID = 0,
                    .ConversionSection = section,
                    .DocNumber = license.LicenseNumber,
                    .Exception = ex.Message,
                    .Comment = comment,
                    .InnerException = inner,
                    .Type = "Exception",
                    .NewValue = String.Empty,
                    .OriginalValue = String.Empty}
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                ' Clearing the flag stops both parent inserts for this bride, while the groom is
                ' still converted.
                brideStored = False
            End Try
            ' The identity is read even after a failed store, and then reflects whichever row was
            ' last inserted into MarriageParties. It is used only behind the brideStored checks.
            strSQL = "SELECT IDENT_CURRENT ('MarriageParties')"
            cmdInsert.CommandText = strSQL
            Dim BridePartyId As Integer = Val(cmdInsert.ExecuteScalar & "")


            ' Each parent block gathers a name, a birth-state id and a residence-state id.
            ' BDadNameId receives the birth-state id and is written as @POB.
            Dim BDadName As String = ""
            Dim BDadBirthState As String = ""
            Dim BDadResidence As String = ""
            Dim BDadNameId As Integer = 0
            Dim BDadResidenceId As Integer = 0
            ' The father's name decides whether a parent row is written at all. The residence and
            ' birth state are read either way.
            If Not IsDBNull(dr("BDadName")) Then
                BDadName = Trim(dr("BDadName"))
            End If
            ' The state is taken as the last space-separated word. Text with no space leaves the
            ' id at 0 without a lookup.
            If Not IsDBNull(dr("BDadBirthState")) Then
                BDadBirthState = Trim(dr("BDadBirthState"))
                If BDadBirthState.Contains(" ") Then
                    ' Substring starts at the last space and runs to the end, and Trim removes
                    ' that space. For "Avon KY" the last space is at 4 and the length is 7, so
                    ' Substring(4, 3) gives " KY" and then "KY".
                    Dim birthstate As String = Trim(BDadBirthState.Substring(BDadBirthState.LastIndexOf(" "), BDadBirthState.Length - BDadBirthState.LastIndexOf(" ")))
                    BDadNameId = GlobalMethods.GetStateID(conDest, birthstate)
                End If
            End If
            ' The residence keeps its full trimmed text for City and Location, and only its last
            ' word is looked up as the State id.
            If Not IsDBNull(dr("BDadResidence")) Then
                BDadResidence = Trim(dr("BDadResidence"))
                If BDadResidence.Contains(" ") Then
                    Dim resState As String = Trim(BDadResidence.Substring(BDadResidence.LastIndexOf(" "), BDadResidence.Length - BDadResidence.LastIndexOf(" ")))
                    BDadResidenceId = GlobalMethods.GetStateID(conDest, resState)
                End If
            End If
            ' A father row is written only when the bride was stored and a father name exists. An
            ' empty name skips the row even when residence data is present.
            If brideStored AndAlso Not String.IsNullOrEmpty(BDadName) Then
                strSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @LastName, @City, @Location, @State, @POB, @Type)"
                cmdInsert.CommandText = strSQL
                ' cmdInsert is reused from the parameterless identity query and from earlier
                ' inserts. Without Clear, AddWithValue would add a second @PartyID and the other
                ' names again, and the insert would fail.
                cmdInsert.Parameters.Clear()
                cmdInsert.Parameters.AddWithValue("@PartyID", BridePartyId)
                ' The whole trimmed name goes into both FullName and LastName, and the whole
                ' residence text into both City and Location. No name or address is split here.
                cmdInsert.Parameters.AddWithValue("@FullName", BDadName)
                cmdInsert.Parameters.AddWithValue("@LastName", BDadName)
                cmdInsert.Parameters.AddWithValue("@City", BDadResidence)
                cmdInsert.Parameters.AddWithValue("@Location", BDadResidence)
                cmdInsert.Parameters.AddWithValue("@State", BDadResidenceId)
                cmdInsert.Parameters.AddWithValue("@POB", BDadNameId)
                ' Parent Type 1 marks a father row. The mother rows below use 2.
                cmdInsert.Parameters.AddWithValue("@Type", 1)
                Try
                    ' A failed parent insert is logged and the loop carries on. Later parents and
                    ' the groom are still converted.
                    cmdInsert.ExecuteNonQuery()
                Catch ex As Exception
                    Dim comment As String = "Exception occurred writing bride father record"
                    Dim inner As String = String.Empty
                    Dim section = "Marriage Licenses"
                    Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                        .DocID = 0,
                        .ConversionSection = section,
                        .DocNumber = license.LicenseNumber,
                        .Exception = ex.Message,
                        .Comment = comment,
                        .InnerException = inner,
                        .Type = "Exception",
                        .NewValue = String.Empty,
                        .OriginalValue = String.Empty}
                    ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                End Try
            End If
            ' The bride's mother follows the same steps as her father. BMomNameId holds her
            ' birth-state id for @POB.
            Dim BMomName As String = ""
            Dim BMomBirthState As String = ""
            Dim BMomResidence As String = ""
            Dim BMomNameId As Integer = 0
            Dim BMomResidenceId As Integer = 0
            If Not IsDBNull(dr("BMomName")) Then
                BMomName = Trim(dr("BMomName"))
            End If
            ' Birth-state parsing works as for the father: the last word of the text, looked up
            ' only when the text contains a space.
            If Not IsDBNull(dr("BMomBirthState")) Then
                BMomBirthState = Trim(dr("BMomBirthState"))
                If BMomBirthState.Contains(" ") Then
                    Dim birthstate As String = Trim(BMomBirthState.Substring(BMomBirthState.LastIndexOf(" "), BMomBirthState.Length - BMomBirthState.LastIndexOf(" ")))
                    BMomNameId = GlobalMethods.GetStateID(conDest, birthstate)
                End If
            End If
            If Not IsDBNull(dr("BMomResidence")) Then
                BMomResidence = Trim(dr("BMomResidence"))
                If BMomResidence.Contains(" ") Then
                    Dim resState As String = Trim(BMomResidence.Substring(BMomResidence.LastIndexOf(" "), BMomResidence.Length - BMomResidence.LastIndexOf(" ")))
                    BMomResidenceId = GlobalMethods.GetStateID(conDest, resState)
                End If
            End If
            ' The mother row needs a stored bride and a non-empty mother name.
            If brideStored AndAlso Not String.IsNullOrEmpty(BMomName) Then
                strSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @LastName, @City, @Location, @State, @POB, @Type)"
                cmdInsert.CommandText = strSQL
                cmdInsert.Parameters.Clear()
                cmdInsert.Parameters.AddWithValue("@PartyID", BridePartyId)
                cmdInsert.Parameters.AddWithValue("@FullName", BMomName)
                cmdInsert.Parameters.AddWithValue("@LastName", BMomName)
                cmdInsert.Parameters.AddWithValue("@City", BMomResidence)
                cmdInsert.Parameters.AddWithValue("@Location", BMomResidence)
                cmdInsert.Parameters.AddWithValue("@State", BMomResidenceId)
                cmdInsert.Parameters.AddWithValue("@POB", BMomNameId)
                ' Type 2 marks a mother row under the same bride PartyID.
                cmdInsert.Parameters.AddWithValue("@Type", 2)
                Try
                    cmdInsert.ExecuteNonQuery()
                Catch ex As Exception
                    Dim comment As String = "Exception occurred writing bride mother record"
                    Dim inner As String = String.Empty
                    Dim section = "Marriage Licenses"
                    Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                        .DocID = 0,
                        .ConversionSection = section,
                        .DocNumber = license.LicenseNumber,
                        .Exception = ex.Message,
                        .Comment = comment,
                        .InnerException = inner,
                        .Type = "Exception",
                        .NewValue = String.Empty,
                        .OriginalValue = String.Empty}
                    ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                End Try
            End If

            ' The groom's fields use the A-prefixed source columns. His party list is built the
            ' same way as the bride's.
            Dim GroomfieldData As New List(Of DirtyFieldData)
            Dim AResidenceCountyKey As String = "AResidenceCounty"
            Dim AResidenceCounty As String = String.Empty
            If Not String.IsNullOrEmpty(AResidenceCountyKey) Then
                If Not IsDBNull(dr(AResidenceCountyKey)) Then
                    AResidenceCounty = Trim(dr(AResidenceCountyKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.ResidenceCounty
            fieldData.SingleValue = AResidenceCounty
            GroomfieldData.Add(fieldData)

            ' AResidence and the city, state and zip columns were already read for the license
            ' residence. The groom's street address therefore comes from the same source values.
            Dim AResidenceKey As String = "AResidence"
            Dim AResidence As String = String.Empty
            If Not String.IsNullOrEmpty(AResidenceKey) Then
                If Not IsDBNull(dr(AResidenceKey)) Then
                    AResidence = Trim(dr(AResidenceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Street
            fieldData.SingleValue = AResidence
            GroomfieldData.Add(fieldData)

            Dim AResidenceCityKey As String = "AResidenceCity"
            Dim AResidenceCity As String = String.Empty
            If Not String.IsNullOrEmpty(AResidenceCityKey) Then
                If Not IsDBNull(dr(AResidenceCityKey)) Then
                    AResidenceCity = Trim(dr(AResidenceCityKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.City
            fieldData.SingleValue = AResidenceCity
            GroomfieldData.Add(fieldData)

            Dim AResidenceStateKey As String = "AResidenceState"
            Dim AResidenceState As String = String.Empty
            If Not String.IsNullOrEmpty(AResidenceStateKey) Then
                If Not IsDBNull(dr(AResidenceStateKey)) Then
                    AResidenceState = Trim(dr(AResidenceStateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.State
            fieldData.SingleValue = AResidenceState
            GroomfieldData.Add(fieldData)

            Dim AResidenceZipKey As String = "AResidenceZip"
            Dim AResidenceZip As String = String.Empty
            If Not String.IsNullOrEmpty(AResidenceZipKey) Then
                If Not IsDBNull(dr(AResidenceZipKey)) Then
                    AResidenceZip = Trim(dr(AResidenceZipKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Zip
            fieldData.SingleValue = AResidenceZip
            GroomfieldData.Add(fieldData)

            ' The groom's birth city and birth state are combined exactly as the bride's: POB gets
            ' the spaced state and BirthPlace gets "city state".
            Dim aPOBKey As String = "ABirthCty"
            Dim aPOB As String = String.Empty
            If Not String.IsNullOrEmpty(aPOBKey) Then
                If Not IsDBNull(dr(aPOBKey)) Then
                    aPOB = Trim(dr(aPOBKey))
                End If
            End If

            Dim aPOBStateKey As String = "ABirthState"
            Dim aPOBState As String = String.Empty
            If Not String.IsNullOrEmpty(aPOBStateKey) Then
                If Not IsDBNull(dr(aPOBStateKey)) Then
                    aPOBState = Trim(dr(aPOBStateKey))
                End If
            End If
            ' The leading space is added only when the state is present, so a city alone is not
            ' followed by a space.
            If Not String.IsNullOrEmpty(aPOBState) Then
                aPOBState = " " & aPOBState
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.POB
            fieldData.SingleValue = aPOBState
            GroomfieldData.Add(fieldData)


            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.BirthPlace
            fieldData.SingleValue = aPOB & aPOBState
            GroomfieldData.Add(fieldData)

            ' The groom's birth date is tagged Date and is cleaned into DOB.
            Dim aDOBKey As String = "ABirthDate"
            Dim aDOB As String = String.Empty
            If Not String.IsNullOrEmpty(aDOBKey) Then
                If Not IsDBNull(dr(aDOBKey)) Then
                    aDOB = Trim(dr(aDOBKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.DOB
            fieldData.SingleValue = aDOB
            GroomfieldData.Add(fieldData)

            ' As with the bride, the race text goes to the cleaner while the stored RaceID comes
            ' from aRaceId, which stays 0.
            Dim aRaceKey As String = "ARace"
            Dim aRace As String = String.Empty
            If Not String.IsNullOrEmpty(aRaceKey) Then
                If Not IsDBNull(dr(aRaceKey)) Then
                    aRace = Trim(dr(aRaceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Race
            fieldData.SingleValue = aRace
            GroomfieldData.Add(fieldData)

            ' The key's capital A differs from the query's alias aProofType, and the value is
            ' looked up by that name. The mapping then gives the same ids as the bride's: Drivers
            ' 1, Birth 3, Passport 2, Gov 4, other 5, and null 0.
            Dim aProofTypeKey As String = "AProofType"
            Dim aProofType As String = String.Empty
            Dim aProofTypeId As Integer = 0
            If Not IsDBNull(dr(aProofTypeKey)) Then
                aProofType = Trim(dr(aProofTypeKey))
                If aProofType.Contains("Drivers") Then
                    aProofTypeId = 1
                ElseIf aProofType.Contains("Birth") Then
                    aProofTypeId = 3
                ElseIf aProofType.Contains("Passport") Then
                    aProofTypeId = 2
                ElseIf aProofType.Contains("Gov") Then
                    aProofTypeId = 4
                Else
                    aProofTypeId = 5
                End If
            End If

            ' The groom's previous marriage count is read and incremented as the bride's: a count
            ' of 0 or null becomes 1.
            Dim APrevMarriageCountKey As String = "APrevMarriageCount"
            Dim APrevMarriageCount As Integer = 0
            If Not String.IsNullOrEmpty(APrevMarriageCountKey) Then
                If Not IsDBNull(dr(APrevMarriageCountKey)) Then
                    APrevMarriageCount = Val(dr(APrevMarriageCountKey) & "")
                End If
            End If
            APrevMarriageCount += 1
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Numeric
            fieldData.FieldName = DocumentTextCleaner.Field.MarriageCount
            fieldData.SingleValue = APrevMarriageCount
            GroomfieldData.Add(fieldData)


            ' The groom's previous marriage end date and end reason are cleaned, but the stored
            ' EndReasonID comes from aDeathReasonId, which stays 0.
            Dim APrevMarriageEndDateKey As String = "APrevMarriageEndDate"
            Dim APrevMarriageEndDate As String = String.Empty
            If Not String.IsNullOrEmpty(APrevMarriageEndDateKey) Then
                If Not IsDBNull(dr(APrevMarriageEndDateKey)) Then
                    APrevMarriageEndDate = Trim(dr(APrevMarriageEndDateKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Date
            fieldData.FieldName = DocumentTextCleaner.Field.DateEnded
            fieldData.SingleValue = APrevMarriageEndDate
            GroomfieldData.Add(fieldData)

            Dim APrevMarriageEndReasonKey As String = "APrevMarriageEndReason"
            Dim APrevMarriageEndReason As String = String.Empty
            If Not String.IsNullOrEmpty(APrevMarriageEndReasonKey) Then
                If Not IsDBNull(dr(APrevMarriageEndReasonKey)) Then
                    APrevMarriageEndReason = Trim(dr(APrevMarriageEndReasonKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.EndReason
            fieldData.SingleValue = APrevMarriageEndReason
            GroomfieldData.Add(fieldData)


            ' The empty key leaves the groom's previous marriage location empty.
            Dim APrevMarriageLocationKey As String = ""
            Dim APrevMarriageLocation As String = String.Empty
            If Not String.IsNullOrEmpty(APrevMarriageLocationKey) Then
                If Not IsDBNull(dr(APrevMarriageLocationKey)) Then
                    APrevMarriageLocation = Trim(dr(APrevMarriageLocationKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousMarriageLocation
            fieldData.SingleValue = APrevMarriageLocation
            GroomfieldData.Add(fieldData)

            ' The groom's names come from the A-prefixed columns. The query guarantees ALastName
            ' is not null.
            Dim AFirstNameKey As String = "AFirstName"
            Dim AFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(AFirstNameKey) Then
                If Not IsDBNull(dr(AFirstNameKey)) Then
                    AFirstName = Trim(dr(AFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.FirstName
            fieldData.SingleValue = AFirstName
            GroomfieldData.Add(fieldData)

            Dim AMiddleNameKey As String = "AMiddleName"
            Dim AMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(AMiddleNameKey) Then
                If Not IsDBNull(dr(AMiddleNameKey)) Then
                    AMiddleName = Trim(dr(AMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.MiddleName
            fieldData.SingleValue = AMiddleName
            GroomfieldData.Add(fieldData)

            Dim ALastNameKey As String = "ALastName"
            Dim ALastName As String = String.Empty
            If Not String.IsNullOrEmpty(ALastNameKey) Then
                If Not IsDBNull(dr(ALastNameKey)) Then
                    ALastName = Trim(dr(ALastNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.LastName
            fieldData.SingleValue = ALastName
            GroomfieldData.Add(fieldData)

            Dim ASuffixKey As String = "ASuffix"
            Dim ASuffix As String = String.Empty
            If Not String.IsNullOrEmpty(ASuffixKey) Then
                If Not IsDBNull(dr(ASuffixKey)) Then
                    ASuffix = Trim(dr(ASuffixKey))
                End If
            End If

            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.Suffix
            fieldData.SingleValue = ASuffix
            GroomfieldData.Add(fieldData)

            ' The groom has no maiden-name column, so his previous last name and all the fields
            ' below with empty keys reach the cleaner as empty strings.
            Dim APreviousLastNameKey As String = ""
            Dim APreviousLastName As String = String.Empty
            If Not String.IsNullOrEmpty(APreviousLastNameKey) Then
                If Not IsDBNull(dr(APreviousLastNameKey)) Then
                    APreviousLastName = Trim(dr(APreviousLastNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousLastName
            fieldData.SingleValue = APreviousLastName
            GroomfieldData.Add(fieldData)

            Dim APreviousFirstNameKey As String = ""
            Dim APreviousFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(APreviousFirstNameKey) Then
                If Not IsDBNull(dr(APreviousFirstNameKey)) Then
                    APreviousFirstName = Trim(dr(APreviousFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousFirstName
            fieldData.SingleValue = APreviousFirstName
            GroomfieldData.Add(fieldData)


            Dim APreviousMiddleNameKey As String = ""
            Dim APreviousMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(APreviousMiddleNameKey) Then
                If Not IsDBNull(dr(APreviousMiddleNameKey)) Then
                    APreviousMiddleName = Trim(dr(APreviousMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.PreviousMiddleName
            fieldData.SingleValue = APreviousMiddleName
            GroomfieldData.Add(fieldData)

            Dim AAltLastNameKey As String = ""
            Dim AAltLastName As String = String.Empty
            If Not String.IsNullOrEmpty(AAltLastNameKey) Then
                If Not IsDBNull(dr(AAltLastNameKey)) Then
                    AAltLastName = Trim(dr(AAltLastNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltLastName
            fieldData.SingleValue = AAltLastName
            GroomfieldData.Add(fieldData)

            Dim AAltFirstNameKey As String = ""
            Dim AAltFirstName As String = String.Empty
            If Not String.IsNullOrEmpty(AAltFirstNameKey) Then
                If Not IsDBNull(dr(AAltFirstNameKey)) Then
                    AAltFirstName = Trim(dr(AAltFirstNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltFirstName
            fieldData.SingleValue = AAltFirstName
            GroomfieldData.Add(fieldData)

            Dim aAltMiddleNameKey As String = ""
            Dim aAltMiddleName As String = String.Empty
            If Not String.IsNullOrEmpty(aAltMiddleNameKey) Then
                If Not IsDBNull(dr(aAltMiddleNameKey)) Then
                    aAltMiddleName = Trim(dr(aAltMiddleNameKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.AltMiddleName
            fieldData.SingleValue = aAltMiddleName
            GroomfieldData.Add(fieldData)

            Dim aHasFelonyKey As String = ""
            Dim aHasFelony As String = String.Empty
            If Not String.IsNullOrEmpty(aHasFelonyKey) Then
                If Not IsDBNull(dr(aHasFelonyKey)) Then
                    aHasFelony = Trim(dr(aHasFelonyKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.HasFelonyConviction
            fieldData.SingleValue = aHasFelony
            GroomfieldData.Add(fieldData)

            Dim aFelonyPlaceKey As String = ""
            Dim aFelonyPlace As String = String.Empty
            If Not String.IsNullOrEmpty(aFelonyPlaceKey) Then
                If Not IsDBNull(dr(aFelonyPlaceKey)) Then
                    aFelonyPlace = Trim(dr(aFelonyPlaceKey))
                End If
            End If
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.String
            fieldData.FieldName = DocumentTextCleaner.Field.FelonyLocation
            fieldData.SingleValue = aFelonyPlace
            GroomfieldData.Add(fieldData)

            ' Type 1 marks the groom for the cleaner, against 2 for the bride.
            fieldData = New DirtyFieldData
            fieldData.DataType = ConvertedDataType.Numeric
            fieldData.FieldName = DocumentTextCleaner.Field.Type
            fieldData.SingleValue = 1
            GroomfieldData.Add(fieldData)

            Dim GroomList As New List(Of ConversionStorage.Domain.MarriageParty)

            ' Every groom value written below comes from this cleaned object, except proof type,
            ' fixed ids and empty defaults.
            Dim Groom As CleanedUpMarriageParty = MarriagePartyTextCleaner.Clean(GroomfieldData)
            Dim aDeathReasonId As Integer = 0
            Dim aRaceId As Integer = 0

            Dim newGroom As New ConversionStorage.Domain.MarriageParty
            ' The groom links to the same license identity as the bride.
            newGroom.LicenseID = newLicenseId
            newGroom.Type = Groom.PartyType
            newGroom.LastName = Groom.LastName
            newGroom.FirstName = Groom.FirstName
            newGroom.MiddleName = Groom.MiddleName
            newGroom.MarrigeCount = Groom.MarriageCount
            newGroom.CourtType = Groom.CourtType
            newGroom.ResidenceCounty = Groom.County
            newGroom.BirthPlace = Groom.BirthPlace
            newGroom.DOB = Groom.DOB
            newGroom.POB = GlobalMethods.GetStateID(conDest, Groom.POB)
            newGroom.RaceID = aRaceId
            newGroom.DateEnded = Groom.DateEnded
            newGroom.EndReasonID = aDeathReasonId
            ' MaidenName is always empty for the groom, even though the cleaner received a
            ' PreviousLastName field.
            newGroom.MaidenName = String.Empty
            newGroom.MaritalStatus = String.Empty
            ' The proof description and id come from the groom's own mapping above.
            newGroom.ProofDescription = aProofType
            newGroom.ProofTypeID = aProofTypeId
            newGroom.MaritalStatusID = 0
            newGroom.SSN = String.Empty
            newGroom.PreviousMarriageLocation = Groom.PreviousMarriageLocation
            newGroom.FatherBirthLocation = String.Empty
            newGroom.FatherName = String.Empty
            newGroom.FatherPOB = 0
            newGroom.MotherBirthLocation = String.Empty
            newGroom.MotherName = String.Empty
            newGroom.MotherPOB = 0
            newGroom.Street = Groom.Street
            newGroom.City = Groom.City
            ' The groom's residence state text is converted to an id through GetStateID, as with
            ' the bride and the license.
            newGroom.State = GlobalMethods.GetStateID(conDest, Groom.State)
            newGroom.Zip = Groom.Zip
            newGroom.AltCity = String.Empty
            newGroom.AltCounty = String.Empty
            newGroom.BirthName = String.Empty
            newGroom.AltFirstName = Groom.AltFirstName
            newGroom.AltMiddleName = Groom.AltMiddleName
            newGroom.AltLastName = Groom.AltLastName
            newGroom.FelonyLocation = Groom.FelonyLocation
            newGroom.HasFelonyConviction = Groom.HasFelonyConviction
            GroomList.Add(newGroom)
            ' A failed groom store is caught and logged, and its parent rows are skipped.
            Dim groomStored As Boolean = True
            Try
                ' This store must succeed before the next identity read for GroomPartyId to name
                ' the groom's row.
                ConversionStorage.DataController.MarriageParty.StoreMarriageParties(GroomList)
            Catch ex As Exception
                Dim comment As String = "Exception occurred writing groom record"
                Dim inner As String = String.Empty
                Dim section = "Marriage Licenses"
                Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                    .DocID = 0,
                    .ConversionSection = section,
                    .DocNumber = license.LicenseNumber,
                    .Exception = ex.Message,
                    .Comment = comment,
                    .InnerException = inner,
                    .Type = "Exception",
                    .NewValue = String.Empty,
                    .OriginalValue = String.Empty}
                ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                ' Clearing the flag skips both groom parent inserts. The loop still moves on to
                ' the next license.
                groomStored = False
            End Try
            ' The identity is read again after the groom store. After a successful store this
            ' value differs from BridePartyId, so each party's parents link to the right party.
            strSQL = "SELECT IDENT_CURRENT ('MarriageParties')"
            cmdInsert.CommandText = strSQL
            Dim GroomPartyId As Integer = Val(cmdInsert.ExecuteScalar & "")


            ' The groom's father is handled like the bride's. aDadNameId holds the father's
            ' birth-state id and is written as @POB.
            Dim aDadName As String = ""
            Dim aDadBirthState As String = ""
            Dim aDadResidence As String = ""
            Dim aDadNameId As Integer = 0
            Dim aDadResidenceId As Integer = 0
            If Not IsDBNull(dr("ADadName")) Then
                aDadName = Trim(dr("ADadName"))
            End If
            If Not IsDBNull(dr("ADadBirthState")) Then
                aDadBirthState = Trim(dr("ADadBirthState"))
                If aDadBirthState.Contains(" ") Then
                    ' Only the last word of the birth-state text is looked up. A value with no
                    ' space leaves the id at 0.
                    Dim birthstate As String = Trim(aDadBirthState.Substring(aDadBirthState.LastIndexOf(" "), aDadBirthState.Length - aDadBirthState.LastIndexOf(" ")))
                    aDadNameId = GlobalMethods.GetStateID(conDest, birthstate)
                End If
            End If
            If Not IsDBNull(dr("ADadResidence")) Then
                aDadResidence = Trim(dr("ADadResidence"))
                If aDadResidence.Contains(" ") Then
                    ' The last word of the residence text becomes the State id, while the full
                    ' text goes into City and Location.
                    Dim resState As String = Trim(aDadResidence.Substring(aDadResidence.LastIndexOf(" "), aDadResidence.Length - aDadResidence.LastIndexOf(" ")))
                    aDadResidenceId = GlobalMethods.GetStateID(conDest, resState)
                End If
            End If
            ' A groom father row needs a stored groom and a non-empty father name.
            If groomStored AndAlso Not String.IsNullOrEmpty(aDadName) Then
                strSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @LastName, @City, @Location, @State, @POB, @Type)"
                cmdInsert.CommandText = strSQL
                ' Clearing is needed again because the previous insert, or the identity query,
                ' left the command in a different state.
                cmdInsert.Parameters.Clear()
                cmdInsert.Parameters.AddWithValue("@PartyID", GroomPartyId)
                cmdInsert.Parameters.AddWithValue("@FullName", aDadName)
                cmdInsert.Parameters.AddWithValue("@LastName", aDadName)
                cmdInsert.Parameters.AddWithValue("@City", aDadResidence)
                cmdInsert.Parameters.AddWithValue("@Location", aDadResidence)
                cmdInsert.Parameters.AddWithValue("@State", aDadResidenceId)
                cmdInsert.Parameters.AddWithValue("@POB", aDadNameId)
                ' Type 1 marks the father row, linked through GroomPartyId.
                cmdInsert.Parameters.AddWithValue("@Type", 1)
                Try
                    ' A failure here is logged under the cleaned license number and does not stop
                    ' the groom's mother row.
                    cmdInsert.ExecuteNonQuery()
                Catch ex As Exception
                    Dim comment As String = "Exception occurred writing groom father record"
                    Dim inner As String = String.Empty
                    Dim section = "Marriage Licenses"
                    Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                        .DocID = 0,
                        .ConversionSection = section,
                        .DocNumber = license.LicenseNumber,
                        .Exception = ex.Message,
                        .Comment = comment,
                        .InnerException = inner,
                        .Type = "Exception",
                        .NewValue = String.Empty,
                        .OriginalValue = String.Empty}
                    ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                End Try
            End If
            ' The groom's mother follows the same pattern. aMomNameId holds her birth-state id.
            Dim aMomName As String = ""
            Dim aMomBirthState As String = ""
            Dim aMomResidence As String = ""
            Dim aMomNameId As Integer = 0
            Dim aMomResidenceId As Integer = 0
            If Not IsDBNull(dr("AMomName")) Then
                aMomName = Trim(dr("AMomName"))
            End If
            If Not IsDBNull(dr("AMomBirthState")) Then
                aMomBirthState = Trim(dr("AMomBirthState"))
                If aMomBirthState.Contains(" ") Then
                    Dim birthstate As String = Trim(aMomBirthState.Substring(aMomBirthState.LastIndexOf(" "), aMomBirthState.Length - aMomBirthState.LastIndexOf(" ")))
                    aMomNameId = GlobalMethods.GetStateID(conDest, birthstate)
                End If
            End If
            If Not IsDBNull(dr("AMomResidence")) Then
                aMomResidence = Trim(dr("AMomResidence"))
                If aMomResidence.Contains(" ") Then
                    Dim resState As String = Trim(aMomResidence.Substring(aMomResidence.LastIndexOf(" "), aMomResidence.Length - aMomResidence.LastIndexOf(" ")))
                    aMomResidenceId = GlobalMethods.GetStateID(conDest, resState)
                End If
            End If
            ' The mother row needs a stored groom and a non-empty mother name.
            If groomStored AndAlso Not String.IsNullOrEmpty(aMomName) Then
                strSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @LastName, @City, @Location, @State, @POB, @Type)"
                cmdInsert.CommandText = strSQL
                cmdInsert.Parameters.Clear()
                cmdInsert.Parameters.AddWithValue("@PartyID", GroomPartyId)
                cmdInsert.Parameters.AddWithValue("@FullName", aMomName)
                cmdInsert.Parameters.AddWithValue("@LastName", aMomName)
                cmdInsert.Parameters.AddWithValue("@City", aMomResidence)
                cmdInsert.Parameters.AddWithValue("@Location", aMomResidence)
                cmdInsert.Parameters.AddWithValue("@State", aMomResidenceId)
                cmdInsert.Parameters.AddWithValue("@POB", aMomNameId)
                ' Type 2 marks the mother row under the groom's PartyID.
                cmdInsert.Parameters.AddWithValue("@Type", 2)
                Try
                    cmdInsert.ExecuteNonQuery()
                Catch ex As Exception
                    Dim comment As String = "Exception occurred writing groom mother record"
                    Dim inner As String = String.Empty
                    Dim section = "Marriage Licenses"
                    Dim logEntry As New ConversionStorage.Domain.ConversionLog With {
                        .DocID = 0,
                        .ConversionSection = section,
                        .DocNumber = license.LicenseNumber,
                        .Exception = ex.Message,
                        .Comment = comment,
                        .InnerException = inner,
                        .Type = "Exception",
                        .NewValue = String.Empty,
                        .OriginalValue = String.Empty}
                    ' This is the last write for the row. The loop then reads the next source row,
                    ' or ends when the reader is exhausted.
                    ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(logEntry)
                End Try
            End If
        Loop
        ' The reader and the commands are closed. The two connections are passed in and are not
        ' closed here.
        dr.Close()
        ' cmd is disposed after the reader that used it has been closed.
        cmd.Dispose()
        cmdCount.Dispose()
        cmdInsert.Dispose()
    End Sub
End Module
