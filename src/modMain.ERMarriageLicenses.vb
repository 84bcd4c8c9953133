Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController

Partial Module modMain
    ''' <summary>
    ''' For each application row this converts and stores, in order, the license, the bride, the
    ''' bride's father and mother, the groom, and the groom's father and mother. Each party is
    ''' linked to the license id and each parent to its party id. Both connections must already be
    ''' open, because ExecuteReader and ExecuteScalar do not open them. The caller owns the
    ''' connections and they are not closed here.
    ''' </summary>
    Sub ConvertERMarriageLicenses(ByVal conSrc As OdbcConnection, ByVal conDest As SqlConnection)

        ' One ODBC command feeds both the DataAdapter fill and the reader opened after it, so its
        ' CommandText is set once before either runs. Changing the text between the fill and
        ' ExecuteReader would make the loop read a different result set from the one that was
        ' counted.
        Dim odbCmd As New OdbcCommand
        ' This one SQL command carries every destination query inside the loop: the IDENT_CURRENT
        ' reads, the MarriageEndReasons lookups and up to four parent inserts per row. Each use
        ' assigns CommandText first, so any query added to the loop must set its own text and
        ' remove any parameters it adds, or the next use runs with what it left behind.
        Dim sqlCmd As New SqlCommand
        Dim dad As New OdbcDataAdapter
        Dim odbRdr As OdbcDataReader
        Dim cmdText As String
        Dim marriageLicenseCount As Integer
        Dim dataFile As String = frmMain.txtDataFile.Text

        Dim dt As New DataTable

        ' The commands are bound to the caller's connections here and never reassigned. The store
        ' calls take no connection argument, while the IDENT_CURRENT reads after them query
        ' conDest, so both must reach the same database for the ids read back to belong to the
        ' rows just stored.
        odbCmd.Connection = conSrc
        sqlCmd.Connection = conDest

        ' The text driver treats the exported file as a table, so the file name in brackets acts
        ' as the table name.
        cmdText = "SELECT * FROM [RioMarriageApplications.txt]"
        odbCmd.CommandText = cmdText
        dad.SelectCommand = odbCmd

        ' Fill pulls every row of the file into dt, and the table is used only for its row count.
        ' The ExecuteReader call after it then reads the same rows a second time. Fill leaves an
        ' already open connection open, which the reader needs, since nothing here opens conSrc.
        dad.Fill(dt)
        ' With an empty file the count is 0 and Read returns False on its first call, so no
        ' license, party or parent row is written.
        marriageLicenseCount = dt.Rows.Count

        'Get all marriage application records

        odbRdr = odbCmd.ExecuteReader()

        'Loop through the marriage application records
        Do While (odbRdr.Read() = True)

            ' A new list is made for every record, so no values carry over from the previous
            ' application. The list is replaced again before the bride and groom fields.
            Dim dirtys As New List(Of DirtyFieldData)

            'Traditional id
            Dim internalId As String = String.Empty
            ' Trim removes leading and trailing spaces, so " 1234 " becomes "1234" before it
            ' reaches GetKeyId. A null InternalId does not skip the row. The empty string still
            ' goes to GetKeyId, both for docId and again for the license's DocID.
            If Not IsDBNull(odbRdr("InternalId")) Then internalId = Trim(odbRdr("InternalId"))


            ' The key id is looked up before the license is built, and it links the license to its
            ' recorded document through RecordedDocID.
            Dim docId As Integer = GetKeyId(conDest, internalId)

            'Marriage license number
            Dim licenseNumberFieldName As String = "CountyFileNo#"
            ' The license number also labels the row in the status line. Through the cleaner's
            ' copy, it also labels every error logged for the row, so it starts as an empty string
            ' rather than Nothing.
            Dim licenseNumber As String = String.Empty
            ' An empty field name means the source has no such column. The guard skips the reader
            ' lookup, which throws for an unknown column name, and the item is still added with an
            ' empty value, so the cleaner always gets the full set of fields.
            If Not String.IsNullOrEmpty(licenseNumberFieldName) Then
                ' The null test has to come before Trim, because Visual Basic cannot convert
                ' DBNull to a String and the Trim call would throw instead of giving an empty
                ' value.
                If Not IsDBNull(odbRdr(licenseNumberFieldName)) Then
                    licenseNumber = Trim(odbRdr(licenseNumberFieldName))
                End If
            End If
            ' Each DirtyFieldData pairs a Field key with the raw text and the type the cleaner
            ' should read it as. The license number is tagged String rather than Numeric, so it is
            ' handed over as text exactly as trimmed.
            Dim licenseData As New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.DocNumber
            licenseData.SingleValue = licenseNumber
            dirtys.Add(licenseData)

            'Application date
            Dim appDateFieldName As String = "AppDate"
            Dim appDateString As String = String.Empty
            If Not String.IsNullOrEmpty(appDateFieldName) Then
                If Not IsDBNull(odbRdr(appDateFieldName)) Then
                    appDateString = Trim(odbRdr(appDateFieldName))
                End If
            End If
            ' Each later item is built from a New DirtyFieldData before its fields are set, so
            ' every entry in dirtys is a separate object with its own key, type and value.
            licenseData = New DirtyFieldData
            ' The application date is sent as raw text tagged Date, and an empty string is how a
            ' missing date reaches the cleaner. The cleaner's ApplicationDate goes into the stored
            ' license as it is returned.
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.ApplicationDate
            licenseData.SingleValue = appDateString
            dirtys.Add(licenseData)

            'Marriage date
            Dim marriageDateFieldName As String = ""
            ' The marriage, issue and recorded date field names are empty strings, so these blocks
            ' never touch the reader and always send an empty value. Putting a column name in the
            ' field-name variable is enough to start reading a source column for any of them.
            Dim marriageDateString As String = String.Empty
            If Not String.IsNullOrEmpty(marriageDateFieldName) Then
                If Not IsDBNull(odbRdr(marriageDateFieldName)) Then
                    marriageDateString = Trim(odbRdr(marriageDateFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.MarriageDate
            licenseData.SingleValue = marriageDateString
            dirtys.Add(licenseData)

            'Issue date
            Dim issueDateFieldName As String = ""
            Dim issueDateString As String = String.Empty
            If Not String.IsNullOrEmpty(issueDateFieldName) Then
                If Not IsDBNull(odbRdr(issueDateFieldName)) Then
                    issueDateString = Trim(odbRdr(issueDateFieldName))
                End If
            End If
            ' Even with a column mapped, the issue date sent here does not reach the stored
            ' license, which takes its IssueDate from a fixed value when the license object is
            ' built below.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.IssueDate
            licenseData.SingleValue = issueDateString
            dirtys.Add(licenseData)

            'Recorded Date date
            Dim recordedDateFieldName As String = ""
            Dim recordedDateString As String = String.Empty
            If Not String.IsNullOrEmpty(recordedDateFieldName) Then
                If Not IsDBNull(odbRdr(recordedDateFieldName)) Then
                    recordedDateString = Trim(odbRdr(recordedDateFieldName))
                End If
            End If
            ' The recorded date comes back from the cleaner as the nullable RecordedDate, which
            ' the license stores as returned, so an unmapped column leaves it to whatever the
            ' cleaner gives for empty text.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.RecordedDate
            licenseData.SingleValue = recordedDateString
            dirtys.Add(licenseData)

            'Ceremony type
            Dim ceremonyTypeFieldName As String = ""
            Dim ceremonyTypeString As String = String.Empty
            ' The ceremony flags are tested in the order civil, religious, self, and the first one
            ' equal to "true" is used. If none match, the cleaner gets an empty ceremony type.
            If Not IsDBNull(odbRdr("CeremonyCivil")) AndAlso odbRdr("CeremonyCivil") = "true" Then
                ceremonyTypeString = "Civil"
            ElseIf Not IsDBNull(odbRdr("CeremonyReligious")) AndAlso odbRdr("CeremonyReligious") = "true" Then
                ceremonyTypeString = "Religious"
            ElseIf Not IsDBNull(odbRdr("CeremonySelf")) AndAlso odbRdr("CeremonySelf") = "true" Then
                ceremonyTypeString = "Self"
            Else
                'No value set
            End If

            ' Ceremony type is sent as plain text, one of Civil, Religious, Self or empty. The
            ' empty ceremonyTypeFieldName plays no part, since the three flag columns are read by
            ' name without the empty-name guard, so each of them must exist in the file.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.CeremonyType
            licenseData.SingleValue = ceremonyTypeString
            dirtys.Add(licenseData)

            'Are groom/bride related
            Dim bridesRelatedFieldName As String = "BloodRelated"
            ' This block reads BloodRelated without the empty-name guard the other blocks have, so
            ' the column must exist in the file. An unknown column name makes the reader throw,
            ' and nothing here catches it, so the whole conversion ends.
            Dim bridesRelatedString As String = String.Empty
            If Not IsDBNull(odbRdr(bridesRelatedFieldName)) Then
                ' Only the exact text "true" is carried through. Any other value, or null, leaves
                ' the field empty.
                If odbRdr(bridesRelatedFieldName) = "true" Then bridesRelatedString = "true"
            End If
            ' The flag goes to the cleaner as the text "true" or an empty string under the String
            ' type. The license's Boolean AreApplicantsRelated is taken from the cleaner's result.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ApplicantsRelated
            licenseData.SingleValue = bridesRelatedString
            dirtys.Add(licenseData)

            'How are bride/groom related
            Dim relatedHowFieldName As String = "BloodRelatedHow"
            Dim relatedHowString As String = String.Empty
            If Not String.IsNullOrEmpty(relatedHowFieldName) Then
                If Not IsDBNull(odbRdr(relatedHowFieldName)) Then
                    relatedHowString = Trim(odbRdr(relatedHowFieldName))
                End If
            End If
            ' The relation text is sent even when BloodRelated is not "true", so a filled
            ' BloodRelatedHow still reaches HowRelated on the license while AreApplicantsRelated
            ' stays unset.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.HowRelated
            licenseData.SingleValue = relatedHowString
            dirtys.Add(licenseData)

            'Place of marriage county
            Dim marriageCountyFieldName As String = ""
            ' Ceremony county and city are unmapped here. CleanedUpMarriageLicense has no property
            ' for either, and the license object sets CeremonyCounty and CeremonyCity to empty
            ' strings itself, so these two items stop at the cleaner even after a column is
            ' mapped.
            Dim marriageCountyString As String = String.Empty
            If Not String.IsNullOrEmpty(marriageCountyFieldName) Then
                If Not IsDBNull(odbRdr(marriageCountyFieldName)) Then
                    marriageCountyString = Trim(odbRdr(marriageCountyFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.CeremonyCounty
            licenseData.SingleValue = marriageCountyString
            dirtys.Add(licenseData)

            'Place of marriage city
            Dim marriageCityFieldName As String = ""
            Dim marriageCityString As String = String.Empty
            If Not String.IsNullOrEmpty(marriageCityFieldName) Then
                If Not IsDBNull(odbRdr(marriageCityFieldName)) Then
                    marriageCityString = Trim(odbRdr(marriageCityFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.CeremonyCity
            licenseData.SingleValue = marriageCityString
            dirtys.Add(licenseData)

            'License residence street address
            Dim residenceStreetFieldName As String = "ReturnAddress"
            ' The license residence has a source column only for its street, ReturnAddress. The
            ' city, state and zip blocks below send empty values until their field-name variables
            ' are filled in.
            Dim residenceStreetString As String = String.Empty
            If Not String.IsNullOrEmpty(residenceStreetFieldName) Then
                If Not IsDBNull(odbRdr(residenceStreetFieldName)) Then
                    residenceStreetString = Trim(odbRdr(residenceStreetFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceAddress
            licenseData.SingleValue = residenceStreetString
            dirtys.Add(licenseData)

            'License residence city
            Dim residenceCityFieldName As String = ""
            Dim residenceCityString As String = String.Empty
            If Not String.IsNullOrEmpty(residenceCityFieldName) Then
                If Not IsDBNull(odbRdr(residenceCityFieldName)) Then
                    residenceCityString = Trim(odbRdr(residenceCityFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceCity
            licenseData.SingleValue = residenceCityString
            dirtys.Add(licenseData)

            'License residence state
            Dim residenceStateFieldName As String = ""
            Dim residenceStateString As String = String.Empty
            If Not String.IsNullOrEmpty(residenceStateFieldName) Then
                If Not IsDBNull(odbRdr(residenceStateFieldName)) Then
                    residenceStateString = Trim(odbRdr(residenceStateFieldName))
                End If
            End If
            ' The state text comes back as cleanedLicense.ResidenceState and is turned into an id
            ' by GetStateID when the license is built. There is no Nothing check around that call,
            ' unlike the party State and POB lookups.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceState
            licenseData.SingleValue = residenceStateString
            dirtys.Add(licenseData)

            'License residence zip
            Dim residenceZipFieldName As String = ""
            Dim residenceZipString As String = String.Empty
            If Not String.IsNullOrEmpty(residenceZipFieldName) Then
                If Not IsDBNull(odbRdr(residenceZipFieldName)) Then
                    residenceZipString = Trim(odbRdr(residenceZipFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceZip
            licenseData.SingleValue = residenceZipString
            dirtys.Add(licenseData)

            'Do the cleanup
            UpdateStatus("Converting marriage license " & licenseNumber, False)
            ' The cleaner turns the untyped values into the typed fields the license object is
            ' built from. Each item's DataType tells it how to read SingleValue.
            Dim cleanedLicense As CleanedUpMarriageLicense = MarriageLicenseTextCleaner.Clean(dirtys)
            ' The store call takes a list, so the single license is wrapped in a one-item list.
            ' Storing one license per call keeps the IDENT_CURRENT read that follows aligned with
            ' this row's license rather than with a batch.
            Dim dbMarriageLicenseList As New List(Of ConversionStorage.Domain.MarriageLicense)
            ' The license mixes cleaner output with fixed values. IssueDate is
            ' DateValue("1/1/1900"), which reads the same whether the culture puts the month or
            ' the day first. IssuedBy and CeremonyState are 0, and the issuer, location and
            ' ceremony text fields are empty. DocID calls GetKeyId a second time with the same
            ' internal id, while RecordedDocID uses the docId read before the fields were
            ' gathered.
            Dim dbMarriageLicense As ConversionStorage.Domain.MarriageLicense = New ConversionStorage.Domain.MarriageLicense With _
                {.DocID = GetKeyId(conDest, internalId), .ReceiptID = 0, .LicenseNumber = cleanedLicense.LicenseNumber, _
                .IssuedBy = 0, .IssueDate = DateValue("1/1/1900"), .ApplicationDate = cleanedLicense.ApplicationDate, .IssuedByCounty = String.Empty, _
                 .CeremonyCounty = String.Empty, _
                 .CeremonyType = cleanedLicense.CeremonyType, _
                 .RecordedDocID = docId, _
                 .AreApplicantsRelated = cleanedLicense.AreApplicantsRelated, _
                 .HowRelated = cleanedLicense.HowRelated, _
                 .IssuedByTitle = String.Empty, _
                 .MarriageLocation = String.Empty, _
                 .CeremonyCity = String.Empty, _
                 .CeremonyState = 0, _
                 .RecordeByTitle = String.Empty, _
                 .MarriageDate = cleanedLicense.MarriageDate, _
                 .ResidenceStreet = cleanedLicense.ResidenceStreet, _
                 .ResidenceCity = cleanedLicense.ResidenceCity, _
                 .ResidenceState = GetStateID(conDest, cleanedLicense.ResidenceState), _
                 .ResidenceZip = cleanedLicense.ResidenceZip, _
                 .RecordedDate = cleanedLicense.RecordedDate}

            'Save the document
            dbMarriageLicenseList.Add(dbMarriageLicense)

            Try
                ' Only this row's license is passed in. Any exception is caught here, so a failing
                ' license is logged under its number and the reader moves on instead of ending the
                ' conversion.
                ConversionStorage.DataController.MarriageLicense.StoreLicenses(dbMarriageLicenseList)
            Catch ex As Exception
                ' Without the license there is no id to link its parties to, so the row is skipped.
                ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, "Exception occurred writing marriage license record", ex, "Exception")
                ' Continue Do jumps straight to the Loop test, so Read advances to the next
                ' application and none of the bride, groom or parent steps run for this one.
                Continue Do
            End Try


            ' This must run after the store call and before anything else inserts into
            ' MarriageLicenses. IDENT_CURRENT gives the newest identity in the table, not one tied
            ' to this insert, and both party rows below are linked to the value it returns.
            cmdText = "SELECT IDENT_CURRENT('MarriageLicenses')"
            ' The parameters are not cleared before this query. It runs clean because each parent
            ' insert clears its own parameters after it runs, so sqlCmd reaches this point with
            ' none on every row.
            sqlCmd.CommandText = cmdText
            ' Appending "" turns a Nothing result into "", and Val("") gives 0. Val keeps only the
            ' leading digits, so "57" gives 57.
            Dim licenseId As Integer = Val(sqlCmd.ExecuteScalar & "")

            'Get bride data
            dirtys = New List(Of DirtyFieldData)

            'RESIDENCE COUNTY
            Dim residenceCountyFieldName As String = ""
            ' Each party list starts with the residence county. It is unmapped for both parties,
            ' so the cleaner gets an empty county, and the stored party's ResidenceCounty is
            ' whatever the cleaner returns as County.
            Dim residenceCountyString As String = String.Empty
            If Not String.IsNullOrEmpty(residenceCountyFieldName) Then
                If Not IsDBNull(odbRdr(residenceCountyFieldName)) Then
                    residenceCountyString = Trim(odbRdr(residenceCountyFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceCounty
            licenseData.SingleValue = residenceCountyString
            dirtys.Add(licenseData)


            'BRIDE STREET ADDRESS
            Dim brideAddressFieldName As String = "BrideStreetAddress"
            ' The bride and groom lists use the same Field keys in the same order. The lists
            ' differ only in their values, and the Type item added at the end of each list marks
            ' which party it holds.
            Dim brideAddressString As String = String.Empty
            If Not String.IsNullOrEmpty(brideAddressFieldName) Then
                If Not IsDBNull(odbRdr(brideAddressFieldName)) Then
                    brideAddressString = Trim(odbRdr(brideAddressFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Street
            licenseData.SingleValue = brideAddressString
            dirtys.Add(licenseData)

            'BRIDE CITY
            Dim brideCityFieldName As String = "BrideCity"
            Dim brideCityString As String = String.Empty
            If Not String.IsNullOrEmpty(brideCityFieldName) Then
                If Not IsDBNull(odbRdr(brideCityFieldName)) Then
                    brideCityString = Trim(odbRdr(brideCityFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.City
            licenseData.SingleValue = brideCityString
            dirtys.Add(licenseData)

            'BRIDE STATE
            Dim brideStateFieldName As String = "BrideState"
            Dim brideStateString As String = String.Empty
            If Not String.IsNullOrEmpty(brideStateFieldName) Then
                If Not IsDBNull(odbRdr(brideStateFieldName)) Then
                    brideStateString = Trim(odbRdr(brideStateFieldName))
                End If
            End If
            ' The bride state goes out as text. The stored party's State is then looked up from
            ' the cleaner's State through GetStateID.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.State
            licenseData.SingleValue = brideStateString
            dirtys.Add(licenseData)

            'BRIDE ZIP
            Dim brideZipFieldName As String = "BrideCountryZip"
            ' The zip comes from BrideCountryZip and is tagged String rather than Numeric, so it
            ' reaches the cleaner as text.
            Dim brideZipString As String = String.Empty
            If Not String.IsNullOrEmpty(brideZipFieldName) Then
                If Not IsDBNull(odbRdr(brideZipFieldName)) Then
                    brideZipString = Trim(odbRdr(brideZipFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Zip
            licenseData.SingleValue = brideZipString
            dirtys.Add(licenseData)

            'BRIDE POB
            Dim bridePobFieldName As String = "BrideBirthCity"
            ' The birth city is not sent as an item of its own. It appears only inside the
            ' BirthPlace item, joined with the state part.
            Dim bridePobString As String = String.Empty
            If Not String.IsNullOrEmpty(bridePobFieldName) Then
                If Not IsDBNull(odbRdr(bridePobFieldName)) Then
                    bridePobString = Trim(odbRdr(bridePobFieldName))
                End If
            End If

            Dim brideStatePOBFieldName As String = ""
            Dim brideStatePOBString As String = String.Empty
            If Not String.IsNullOrEmpty(brideStatePOBFieldName) Then
                If Not IsDBNull(odbRdr(brideStatePOBFieldName)) Then
                    brideStatePOBString = Trim(odbRdr(brideStatePOBFieldName))
                End If
            End If
            ' A non-empty state is given a leading space so the birthplace reads as "city state",
            ' for example "Albany" and "NY" giving "Albany NY". With the state field unmapped,
            ' BirthPlace is just the city.
            If Not String.IsNullOrEmpty(brideStatePOBString) Then
                brideStatePOBString = " " & brideStatePOBString
            End If

            ' The POB item carries only the state part, with its leading space, and the cleaner's
            ' POB later feeds GetStateID for the stored POB. The BirthPlace item carries city and
            ' state joined. With no state column, POB goes out as an empty string.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.POB
            licenseData.SingleValue = brideStatePOBString
            dirtys.Add(licenseData)

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.BirthPlace
            licenseData.SingleValue = bridePobString & brideStatePOBString
            dirtys.Add(licenseData)

            'BRIDE DOB
            Dim brideDOBFieldName As String = "BrideDateOfBirth"
            Dim brideDOBString As String = String.Empty
            If Not String.IsNullOrEmpty(brideDOBFieldName) Then
                If Not IsDBNull(odbRdr(brideDOBFieldName)) Then
                    brideDOBString = Trim(odbRdr(brideDOBFieldName))
                End If
            End If
            ' The date of birth is passed as raw text tagged Date, and the stored DOB is the
            ' cleaner's nullable result.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.DOB
            licenseData.SingleValue = brideDOBString
            dirtys.Add(licenseData)

            'BRIDE SSN
            Dim brideSsnFieldName As String = ""
            Dim brideSsnString As String = String.Empty
            If Not String.IsNullOrEmpty(brideSsnFieldName) Then
                If Not IsDBNull(odbRdr(brideSsnFieldName)) Then
                    brideSsnString = Trim(odbRdr(brideSsnFieldName))
                End If
            End If
            ' Only this second SSN column is passed to the cleaner.
            Dim brideSsnFieldName2 As String = "BrideSocialSecurityNumber"
            Dim brideSsnString2 As String = String.Empty
            If Not String.IsNullOrEmpty(brideSsnFieldName2) Then
                If Not IsDBNull(odbRdr(brideSsnFieldName2)) Then
                    brideSsnString2 = Trim(odbRdr(brideSsnFieldName2))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.SSN
            licenseData.SingleValue = brideSsnString2
            dirtys.Add(licenseData)

            'BRIDE PROOF OF DOB MEANS
            Dim brideProofTypeFieldName As String = ""
            Dim brideProofTypeString As String = String.Empty
            ' The proof type is never added to dirtys. brideProofTypeId and brideProofTypeString
            ' go straight into ProofTypeID and ProofDescription of the stored party, and the empty
            ' brideProofTypeFieldName plays no part. The four flag columns and BrideOtherSpecify
            ' are read by name and must exist in the file.
            Dim brideProofTypeId As Integer = 0
            ' The first flag equal to "true" wins, checked in the order birth certificate, drivers
            ' license, passport, other. ProofTypeID becomes 3, 1, 2 or 5, and stays 0 when no flag
            ' is set. For Other, the description comes from BrideOtherSpecify and stays empty if
            ' that is null.
            If Not IsDBNull(odbRdr("BrideBirtCert")) AndAlso odbRdr("BrideBirtCert") = "true" Then
                brideProofTypeString = "Birth Certificate"
                brideProofTypeId = 3
            ElseIf Not IsDBNull(odbRdr("BrideDriversLicense")) AndAlso odbRdr("BrideDriversLicense") = "true" Then
                brideProofTypeString = "Drivers License"
                brideProofTypeId = 1
            ElseIf Not IsDBNull(odbRdr("BridePassport")) AndAlso odbRdr("BridePassport") = "true" Then
                brideProofTypeString = "Passport"
                brideProofTypeId = 2
            ElseIf Not IsDBNull(odbRdr("BrideOther")) AndAlso odbRdr("BrideOther") = "true" Then
                brideProofTypeId = 5
                If Not IsDBNull(odbRdr("BrideOtherSpecify")) Then
                    brideProofTypeString = Trim(odbRdr("BrideOtherSpecify"))
                End If
            End If

            'BRIDE MARRIAGE COUNT
            Dim brideMarriageCountFieldName As String = ""
            Dim brideMarriageCount As Integer = 0
            If Not String.IsNullOrEmpty(brideMarriageCountFieldName) Then
                If Not IsDBNull(odbRdr(brideMarriageCountFieldName)) Then
                    ' Val reads the leading number of the text and stops at the first character it
                    ' cannot use, so "2 prior" gives 2 and "none" gives 0. Appending "" makes the
                    ' argument a String before Val sees it.
                    brideMarriageCount = Val(odbRdr(brideMarriageCountFieldName) & "")
                End If
            End If
            ' The stored count is the source value plus one, so 2 becomes 3. With no count column
            ' mapped, every bride gets 1.
            brideMarriageCount += 1
            ' The count is sent as Numeric text made by CStr, so a count of 3 goes out as "3".
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Numeric
            licenseData.FieldName = Field.MarriageCount
            licenseData.SingleValue = CStr(brideMarriageCount)
            dirtys.Add(licenseData)

            'BRIDE DATE ENDED
            'BRIDE ENDED BY
            'BRIDE PREVIOUS MARRIAGE LOCATION
            'BRIDE END DOC TYPE
            Dim brideDateEndedString As String = String.Empty
            ' These four values are filled from either the widowed or the divorced columns, never
            ' both, and stay empty when neither date is present. The end reason id stays 0 in that
            ' case.
            Dim brideEndedByString As String = String.Empty
            Dim bridePreviousMarriageLocationString As String = String.Empty
            Dim brideEndDocType As String = String.Empty
            Dim brideEndedByReason As Integer = 0

            ' Widowed is checked before divorced, so a row with both dates is recorded as ended by
            ' death and the divorce place and court are ignored. DateValue drops any time part,
            ' and it throws on text it cannot read as a date, which stops the whole conversion.
            ' CStr writes the date back in the current culture's short format.
            If Not IsDBNull(odbRdr("BrideWidowedDate")) Then
                brideDateEndedString = CStr(DateValue(odbRdr("BrideWidowedDate")))
                brideEndedByString = "Death"
                If Not IsDBNull(odbRdr("BrideWidowedPlaceOfDeath")) Then
                    bridePreviousMarriageLocationString = Trim(odbRdr("BrideWidowedPlaceOfDeath"))
                End If
            ElseIf Not IsDBNull(odbRdr("BrideDivorcedDate")) Then
                brideDateEndedString = CStr(DateValue(odbRdr("BrideDivorcedDate")))
                brideEndedByString = "Divorce"
                If Not IsDBNull(odbRdr("BrideDivorcedPlace")) Then
                    bridePreviousMarriageLocationString = Trim(odbRdr("BrideDivorcedPlace"))
                End If

                ' The court is read only on the divorce branch, so a widowed bride always keeps an
                ' empty CourtType. The value reaches the stored party directly rather than through
                ' the cleaner.
                If Not IsDBNull(odbRdr("BrideDivorcedCourt")) Then
                    brideEndDocType = Trim(odbRdr("BrideDivorcedCourt"))
                End If
            End If

            ' The reason id is looked up only when an end reason was set. LIKE '%Death%' matches
            ' any reason containing the word, and ExecuteScalar returns the first matching row.
            ' With no match the result is Nothing, which becomes 0 through Val.
            If Not String.IsNullOrEmpty(brideEndedByString) Then
                ' Only "Death" or "Divorce" can reach this query, since they are the only end
                ' reasons set above. The text is built by concatenation rather than with a
                ' parameter, and it relies on sqlCmd holding no parameters at this point.
                cmdText = "SELECT ReasonID FROM MarriageEndReasons WHERE Reason LIKE '%" & SqlSafe(brideEndedByString) & "%'"
                sqlCmd.CommandText = cmdText
                brideEndedByReason = Val(sqlCmd.ExecuteScalar & "")
            End If

            ' The ended date and the reason text both go to the cleaner, while the numeric reason
            ' id skips it and goes straight into EndReasonID on the stored party.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.DateEnded
            licenseData.SingleValue = brideDateEndedString
            dirtys.Add(licenseData)

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.EndReason
            licenseData.SingleValue = brideEndedByString
            dirtys.Add(licenseData)

            'BRIDE PREVIOUS SPOUSE LOCATION OF MARRIAGE
            Dim previousSpouseLocationFieldName As String = ""
            Dim previousSpouseLocationString As String = String.Empty
            If Not String.IsNullOrEmpty(previousSpouseLocationFieldName) Then
                If Not IsDBNull(odbRdr(previousSpouseLocationFieldName)) Then
                    previousSpouseLocationString = Trim(odbRdr(previousSpouseLocationFieldName))
                End If
            End If
            ' The empty-named block above reads nothing. This item is filled instead from
            ' bridePreviousMarriageLocationString, the place of death or divorce set earlier.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousMarriageLocation
            licenseData.SingleValue = bridePreviousMarriageLocationString
            dirtys.Add(licenseData)

            'BRIDE FIRST NAME
            Dim brideFirstNameFieldName As String = "BrideFirstName "
            ' The field name above ends in a space and is looked up exactly as written, like the
            ' bride father's first and middle names. Keep the space unless the source column
            ' changes.
            Dim brideFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideFirstNameFieldName) Then
                If Not IsDBNull(odbRdr(brideFirstNameFieldName)) Then
                    brideFirstNameString = Trim(odbRdr(brideFirstNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.FirstName
            licenseData.SingleValue = brideFirstNameString
            dirtys.Add(licenseData)

            'BRIDE MIDDLE NAME
            Dim brideMiddleNameFieldName As String = "BrideMiddleName"
            Dim brideMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideMiddleNameFieldName) Then
                If Not IsDBNull(odbRdr(brideMiddleNameFieldName)) Then
                    brideMiddleNameString = Trim(odbRdr(brideMiddleNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.MiddleName
            licenseData.SingleValue = brideMiddleNameString
            dirtys.Add(licenseData)

            'BRIDE LAST NAME
            Dim brideLastNameFieldName As String = "BrideLastName"
            Dim brideLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideLastNameFieldName) Then
                If Not IsDBNull(odbRdr(brideLastNameFieldName)) Then
                    brideLastNameString = Trim(odbRdr(brideLastNameFieldName))
                End If
            End If
            ' First, middle and last names are sent as separate String items, and the stored party
            ' takes all three from the cleaner's result.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.LastName
            licenseData.SingleValue = brideLastNameString
            dirtys.Add(licenseData)

            'BRIDE SUFFIX
            Dim brideSuffixFieldName As String = ""
            Dim brideSuffixString As String = String.Empty
            If Not String.IsNullOrEmpty(brideSuffixFieldName) Then
                If Not IsDBNull(odbRdr(brideSuffixFieldName)) Then
                    brideSuffixString = Trim(odbRdr(brideSuffixFieldName))
                End If
            End If
            ' The bride suffix is unmapped, and CleanedUpMarriageParty has no suffix property, so
            ' this item goes no further than the cleaner.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Suffix
            licenseData.SingleValue = brideSuffixString
            dirtys.Add(licenseData)

            'BRIDE LAST NAME AT BIRTH
            Dim brideLastNameBirthFieldName As String = "BrideLastNameAtBirth"
            Dim brideLastNameBirthString As String = String.Empty
            If Not String.IsNullOrEmpty(brideLastNameBirthFieldName) Then
                If Not IsDBNull(odbRdr(brideLastNameBirthFieldName)) Then
                    brideLastNameBirthString = Trim(odbRdr(brideLastNameBirthFieldName))
                End If
            End If
            ' The last name at birth is sent as BirthName and stored as BirthName. The stored
            ' MaidenName comes from the previous last name in the next block instead.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.BirthName
            licenseData.SingleValue = brideLastNameBirthString
            dirtys.Add(licenseData)

            'BRIDE PREVIOUS LAST NAME
            Dim bridePreviousLastNameFieldName As String = "BridePreviousMarriedName "
            ' This field name also ends in a space and must match the source column exactly. Its
            ' value becomes PrevLastName in the cleaner's result and MaidenName on the stored
            ' party.
            Dim bridePreviousLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(bridePreviousLastNameFieldName) Then
                If Not IsDBNull(odbRdr(bridePreviousLastNameFieldName)) Then
                    bridePreviousLastNameString = Trim(odbRdr(bridePreviousLastNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousLastName
            licenseData.SingleValue = bridePreviousLastNameString
            dirtys.Add(licenseData)

            'BRIDE PREVIOUS FIRST
            Dim bridePreviousFirstNameFieldName As String = ""
            Dim bridePreviousFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(bridePreviousFirstNameFieldName) Then
                If Not IsDBNull(odbRdr(bridePreviousFirstNameFieldName)) Then
                    bridePreviousFirstNameString = Trim(odbRdr(bridePreviousFirstNameFieldName))
                End If
            End If
            ' The previous first and middle names are unmapped and send empty values.
            ' CleanedUpMarriageParty has no property for either, so neither reaches the stored
            ' party.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousFirstName
            licenseData.SingleValue = bridePreviousFirstNameString
            dirtys.Add(licenseData)

            'BRIDE PREVIOUS MIDDLE NAME
            Dim bridePreviousMiddleNameFieldName As String = ""
            Dim bridePreviousMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(bridePreviousMiddleNameFieldName) Then
                If Not IsDBNull(odbRdr(bridePreviousMiddleNameFieldName)) Then
                    bridePreviousMiddleNameString = Trim(odbRdr(bridePreviousMiddleNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousMiddleName
            licenseData.SingleValue = bridePreviousMiddleNameString
            dirtys.Add(licenseData)

            'BRIDE ALIAS LAST
            Dim brideAliasLastNameFieldName As String = ""
            Dim brideAliasLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideAliasLastNameFieldName) Then
                If Not IsDBNull(odbRdr(brideAliasLastNameFieldName)) Then
                    brideAliasLastNameString = Trim(odbRdr(brideAliasLastNameFieldName))
                End If
            End If
            ' The three alias blocks are unmapped, so AltLastName, AltFirstName and AltMiddleName
            ' on the stored party are whatever the cleaner returns for empty text.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltLastName
            licenseData.SingleValue = brideAliasLastNameString
            dirtys.Add(licenseData)

            'BRIDE ALIAS FIRST
            Dim brideAliasFirstNameFieldName As String = ""
            Dim brideAliasFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideAliasFirstNameFieldName) Then
                If Not IsDBNull(odbRdr(brideAliasFirstNameFieldName)) Then
                    brideAliasFirstNameString = Trim(odbRdr(brideAliasFirstNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltFirstName
            licenseData.SingleValue = brideAliasFirstNameString
            dirtys.Add(licenseData)

            'BRIDE ALIAS MIDDLE
            Dim brideAliasMiddleNameFieldName As String = ""
            Dim brideAliasMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(brideAliasMiddleNameFieldName) Then
                If Not IsDBNull(odbRdr(brideAliasMiddleNameFieldName)) Then
                    brideAliasMiddleNameString = Trim(odbRdr(brideAliasMiddleNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltMiddleName
            licenseData.SingleValue = brideAliasMiddleNameString
            dirtys.Add(licenseData)

            'BRIDE FELONY CONVICTION
            Dim brideFelonyFieldName As String = ""
            Dim brideFelonyString As String = String.Empty
            If Not String.IsNullOrEmpty(brideFelonyFieldName) Then
                If Not IsDBNull(odbRdr(brideFelonyFieldName)) Then
                    brideFelonyString = Trim(odbRdr(brideFelonyFieldName))
                End If
            End If
            ' The felony flag is sent as text under the String type, although the cleaner's result
            ' holds it as a Boolean. With the field unmapped, the cleaner receives an empty
            ' string.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.HasFelonyConviction
            licenseData.SingleValue = brideFelonyString
            dirtys.Add(licenseData)

            'BRIDE FELONY LOCATION
            Dim brideFelonyLocationFieldName As String = ""
            Dim brideFelonyLocationString As String = String.Empty
            If Not String.IsNullOrEmpty(brideFelonyLocationFieldName) Then
                If Not IsDBNull(odbRdr(brideFelonyLocationFieldName)) Then
                    brideFelonyLocationString = Trim(odbRdr(brideFelonyLocationFieldName))
                End If
            End If

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.FelonyLocation
            licenseData.SingleValue = brideFelonyLocationString
            dirtys.Add(licenseData)

            'PARTY TYPE
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Numeric
            licenseData.FieldName = Field.Type
            ' Party type 2 is sent for the bride and 1 for the groom. The cleaner returns it as
            ' PartyType on the stored party.
            licenseData.SingleValue = CStr(2)
            dirtys.Add(licenseData)

            ' Only one party is put in the list, so the identity read after the store belongs to
            ' that party.
            Dim dbMarriagePartyList As New System.Collections.Generic.List(Of ConversionStorage.Domain.MarriageParty)
            ' The cleaner is called only after the Type item is added, so every field the bride
            ' needs must be in dirtys before this point. Items added after this call would be
            ' ignored.
            Dim brideMarriageParty As CleanedUpMarriageParty = MarriagePartyTextCleaner.clean(dirtys)

            ' RaceID is 0 for every bride, since no source column is read for race.
            Dim brideRaceId As Integer = 0

            ' LicenseID ties the bride to the license id read through IDENT_CURRENT. POB and State
            ' go through GetStateID only when the cleaner's value is not Nothing: Nothing gives 0
            ' without a query, while an empty string still triggers a lookup. The father and
            ' mother fields on the party stay empty or 0, because parents are written to their own
            ' table below.
            Dim dbMarriageParty As ConversionStorage.Domain.MarriageParty = New ConversionStorage.Domain.MarriageParty With _
                {.LicenseID = licenseId, .Type = brideMarriageParty.PartyType, .LastName = brideMarriageParty.LastName, _
                .FirstName = brideMarriageParty.FirstName, .MiddleName = brideMarriageParty.MiddleName, .MarrigeCount = brideMarriageParty.MarriageCount, _
                 .CourtType = brideEndDocType, _
                .ProofTypeID = brideProofTypeId, _
                .ResidenceCounty = brideMarriageParty.County, _
                .BirthPlace = brideMarriageParty.BirthPlace, _
                .DOB = brideMarriageParty.DOB, _
                .POB = If(brideMarriageParty.POB Is Nothing, 0, GetStateID(conDest, brideMarriageParty.POB)), _
                .RaceID = brideRaceId, _
                .DateEnded = brideMarriageParty.DateEnded, _
                .EndReasonID = brideEndedByReason, _
                .MaidenName = brideMarriageParty.PrevLastName, _
                .MaritalStatus = String.Empty, _
                .ProofDescription = brideProofTypeString, _
                .MaritalStatusID = 0, _
                .SSN = brideMarriageParty.SSN, _
                .PreviousMarriageLocation = brideMarriageParty.PreviousMarriageLocation, _
                .FatherBirthLocation = String.Empty, _
                .FatherName = String.Empty, _
                .FatherPOB = 0, _
                .MotherBirthLocation = String.Empty, _
                .MotherName = String.Empty, _
                .MotherPOB = 0, _
                .Street = brideMarriageParty.Street, _
                .City = brideMarriageParty.City, _
                .State = If(brideMarriageParty.State Is Nothing, 0, GetStateID(conDest, brideMarriageParty.State)), _
                .Zip = brideMarriageParty.Zip, _
                .AltCity = String.Empty, _
                .AltCounty = String.Empty, _
                .BirthName = brideMarriageParty.BirthName, _
                .AltFirstName = brideMarriageParty.AltFirstName, _
                .AltMiddleName = brideMarriageParty.AltMiddleName, _
                .AltLastName = brideMarriageParty.AltLastName, _
                .FelonyLocation = brideMarriageParty.FelonyLocation, _
                .HasFelonyConviction = brideMarriageParty.HasFelonyConviction}

            'Save the document
            dbMarriagePartyList.Add(dbMarriageParty)

            ' Parent rows are written only for a stored party, as they need its id.
            Dim brideStored As Boolean = True
            Try
                ' The bride is stored alone in its list. A failure is caught here, so the groom is
                ' still converted for the same license.
                ConversionStorage.DataController.MarriageParty.StoreMarriageParties(dbMarriagePartyList)
            Catch ex As Exception
                Dim errorGenerated As String = "Exception occurred writing bride record"
                ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                ' The bride id is still read below after a failed store. With brideStored False,
                ' however, neither bride parent insert runs, so that id, which would then belong
                ' to an earlier party, is never used.
                brideStored = False
            End Try

            ' This is read right after the bride is stored and before the groom, because it takes
            ' the newest MarriageParties identity. Both bride parent rows use it as their PartyID,
            ' so moving the groom store above this line would attach them to the groom.
            cmdText = "SELECT IDENT_CURRENT ('MarriageParties')"
            sqlCmd.CommandText = cmdText
            Dim brideId As Integer = Val(sqlCmd.ExecuteScalar & "")

            'BRIDE FATHER FULL NAME
            'BRIDE FATHER FIRST NAME
            'BRIDE FATHER MIDDLE NAME
            'BRIDE FATHER LAST NAME
            'BRIDE FATHER POLACE OF BIRTH
            Dim brideFatherFullNameString As String = ""
            Dim brideFatherFirstNameString As String = String.Empty
            Dim brideFatherMiddleNameString As String = String.Empty
            Dim brideFatherLastNameString As String = String.Empty

            'Bride father location
            Dim brideFathersLocationString As String = ""

            'Bride father street address
            Dim brideFathersStreetString As String = ""

            ' These two integers stay 0 for every row, because nothing below changes them before
            ' they go into the insert.
            Dim brideFatherType As Integer = 0
            Dim brideFatherPOB As Integer = 0

            ' These two bride father column names end in a space and must stay as written. The
            ' last name column has no trailing space.
            If Not IsDBNull(odbRdr("BrideFatherFirstName ")) Then
                ' Each name part is trimmed on its own, so the full name built below has single
                ' spaces only where the concatenation puts them.
                brideFatherFirstNameString = Trim(odbRdr("BrideFatherFirstName "))
            End If

            If Not IsDBNull(odbRdr("BrideFatherMiddleName ")) Then
                brideFatherMiddleNameString = Trim(odbRdr("BrideFatherMiddleName "))
            End If

            If Not IsDBNull(odbRdr("BrideFatherLastName")) Then
                brideFatherLastNameString = Trim(odbRdr("BrideFatherLastName"))
            End If

            ' The full name is built as first, then " middle" only when a middle name exists, then
            ' a space and the last name. For example, "Ann", "", "Lee" gives "Ann Lee", and with
            ' "Marie" as middle it gives "Ann Marie Lee". With all three parts empty it gives " ".
            brideFatherFullNameString = brideFatherFirstNameString & IIf(Not String.IsNullOrEmpty(brideFatherMiddleNameString), " " & brideFatherMiddleNameString, "") & " " & brideFatherLastNameString

            ' The street address is the only address read for the father, and it is the value sent
            ' as both City and Location in the insert below.
            If Not IsDBNull(odbRdr("BrideFathersStreetAddress")) Then
                brideFathersStreetString = Trim(odbRdr("BrideFathersStreetAddress"))
            End If

            ' The trimmed check turns the lone-space name from empty parts into "", so a parent
            ' row is written only when at least one name part is present.
            If brideStored AndAlso Not String.IsNullOrEmpty(Trim(brideFatherFullNameString)) Then
                ' The insert uses parameters, so a parent name with an apostrophe, such as O'Neil,
                ' goes in as written without escaping, unlike the end reason query built as text.
                cmdText = "INSERT INTO MarriagePartyParents ([PartyID], [FullName],[FirstName], [MiddleName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @FirstName, @MiddleName, @LastName, @City, @Location, @State, @POB, @Type)"
                sqlCmd.CommandText = cmdText
                ' sqlCmd is shared with the later IDENT_CURRENT and MarriageEndReasons queries and
                ' with the next parent insert. Clearing before and after each insert keeps one
                ' command's parameters from being sent with another.
                sqlCmd.Parameters.Clear()
                ' AddWithValue infers the SQL type from each .NET value, so the Integer ids go as
                ' int and the name strings go as nvarchar.
                sqlCmd.Parameters.AddWithValue("@PartyID", brideId)
                sqlCmd.Parameters.AddWithValue("@FullName", brideFatherFullNameString)
                sqlCmd.Parameters.AddWithValue("@FirstName", brideFatherFirstNameString)
                sqlCmd.Parameters.AddWithValue("@MiddleName", brideFatherMiddleNameString)
                sqlCmd.Parameters.AddWithValue("@LastName", brideFatherLastNameString)
                ' An empty street is sent as an empty string, not as NULL, because AddWithValue
                ' passes the String value exactly as given.
                sqlCmd.Parameters.AddWithValue("@City", brideFathersStreetString)
                sqlCmd.Parameters.AddWithValue("@Location", brideFathersStreetString)
                ' Both integers are still 0 here, so every bride father row is written with 0 in
                ' State and POB.
                sqlCmd.Parameters.AddWithValue("@State", brideFatherPOB)
                sqlCmd.Parameters.AddWithValue("@POB", brideFatherType)
                ' A parent Type of 1 is the father row and 2 is the mother row. This matches the
                ' bride and groom father and mother blocks.
                sqlCmd.Parameters.AddWithValue("@Type", 1)
                Try
                    ' A failed parent insert is logged and the row carries on with the mother and
                    ' the groom, unlike a failed license, which skips the rest of the row.
                    sqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    Dim errorGenerated As String = "Exception occurred writing bride father record"
                    ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                End Try
                ' Clearing again after the insert leaves sqlCmd with no parameters for the next
                ' query, which is either the mother insert or the groom's end reason lookup.
                sqlCmd.Parameters.Clear()
            End If

            'BRIDE MOTHER FULL NAME
            'BRIDE MOTHER FIRST NAME
            'BRIDE MOTHER MIDDLE NAME
            'BRIDE MOTHER LAST NAME
            'BRIDE MOTHER POLACE OF BIRTH
            Dim brideMotherFullNameString As String = ""
            Dim brideMotherFirstNameString As String = ""
            Dim brideMotherMiddleNameString As String = ""
            Dim brideMotherLastNameString As String = ""

            'Bride mother street address
            Dim brideMothersStreetString As String = ""

            'Bride mother location
            Dim brideMothersLocationString As String = ""

            Dim brideMotherType As Integer = 0
            Dim brideMotherPOB As Integer = 0

            ' The bride mother columns are named FirstName, MiddleName and LastName with no
            ' trailing spaces, unlike the bride father's first and middle names.
            If Not IsDBNull(odbRdr("BrideMotherFirstName")) Then
                brideMotherFirstNameString = Trim(odbRdr("BrideMotherFirstName"))
            End If

            If Not IsDBNull(odbRdr("BrideMotherMiddleName")) Then
                brideMotherMiddleNameString = Trim(odbRdr("BrideMotherMiddleName"))
            End If

            If Not IsDBNull(odbRdr("BrideMotherLastName")) Then
                brideMotherLastNameString = Trim(odbRdr("BrideMotherLastName"))
            End If

            ' The same rule as for the father applies. "Rosa", "", "" gives "Rosa " with a
            ' trailing space, since the space before the last name is always added.
            brideMotherFullNameString = brideMotherFirstNameString & IIf(Not String.IsNullOrEmpty(brideMotherMiddleNameString), " " & brideMotherMiddleNameString, "") & " " & brideMotherLastNameString

            ' As with the father, the mother row is written only when the bride was stored and at
            ' least one name part is left after trimming.
            If brideStored AndAlso Not String.IsNullOrEmpty(Trim(brideMotherFullNameString)) Then
                cmdText = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [FirstName], [MiddleName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @FirstName, @MiddleName, @LastName, @City, @Location, @State, @POB, @Type)"
                sqlCmd.CommandText = cmdText
                sqlCmd.Parameters.Clear()
                sqlCmd.Parameters.AddWithValue("@PartyID", brideId)
                sqlCmd.Parameters.AddWithValue("@FullName", brideMotherFullNameString)
                sqlCmd.Parameters.AddWithValue("@FirstName", brideMotherFirstNameString)
                sqlCmd.Parameters.AddWithValue("@MiddleName", brideMotherMiddleNameString)
                sqlCmd.Parameters.AddWithValue("@LastName", brideMotherLastNameString)
                ' The mother's City and Location both come from brideMothersLocationString, which
                ' is never filled here, so both are sent as empty strings.
                sqlCmd.Parameters.AddWithValue("@City", brideMothersLocationString)
                sqlCmd.Parameters.AddWithValue("@Location", brideMothersLocationString)
                sqlCmd.Parameters.AddWithValue("@State", brideMotherPOB)
                sqlCmd.Parameters.AddWithValue("@POB", brideMotherType)
                sqlCmd.Parameters.AddWithValue("@Type", 2)
                Try
                    sqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    Dim errorGenerated As String = "Exception occurred writing bride mother record"
                    ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                End Try
                ' After this clear the command is empty again for the groom's MarriageEndReasons
                ' lookup and identity read.
                sqlCmd.Parameters.Clear()
            End If

            'Get groom data
            dirtys = New List(Of DirtyFieldData)

            'RESIDENCE COUNTY
            Dim groomResidenceCountyFieldName As String = ""
            ' The groom list is built in the same order and with the same Field keys as the
            ' bride's. Only the source column names and the Type value differ.
            Dim groomResidenceCountyString As String = String.Empty
            If Not String.IsNullOrEmpty(groomResidenceCountyFieldName) Then
                If Not IsDBNull(odbRdr(groomResidenceCountyFieldName)) Then
                    groomResidenceCountyString = Trim(odbRdr(groomResidenceCountyFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.ResidenceCounty
            licenseData.SingleValue = groomResidenceCountyString
            dirtys.Add(licenseData)

            'GROOM STREET ADDRESS
            Dim groomAddressFieldName As String = "GroomStreetAddress"
            ' The groom address columns mirror the bride's with the Groom prefix:
            ' GroomStreetAddress, GroomCity, GroomState and GroomCountryZip.
            Dim groomAddressString As String = String.Empty
            If Not String.IsNullOrEmpty(groomAddressFieldName) Then
                If Not IsDBNull(odbRdr(groomAddressFieldName)) Then
                    groomAddressString = Trim(odbRdr(groomAddressFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Street
            licenseData.SingleValue = groomAddressString
            dirtys.Add(licenseData)

            'GROOM CITY
            Dim groomCityFieldName As String = "GroomCity"
            Dim groomCityString As String = String.Empty
            If Not String.IsNullOrEmpty(groomCityFieldName) Then
                If Not IsDBNull(odbRdr(groomCityFieldName)) Then
                    groomCityString = Trim(odbRdr(groomCityFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.City
            licenseData.SingleValue = groomCityString
            dirtys.Add(licenseData)

            'GROOM STATE
            Dim groomStateFieldName As String = "GroomState"
            Dim groomStateString As String = String.Empty
            If Not String.IsNullOrEmpty(groomStateFieldName) Then
                If Not IsDBNull(odbRdr(groomStateFieldName)) Then
                    groomStateString = Trim(odbRdr(groomStateFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.State
            licenseData.SingleValue = groomStateString
            dirtys.Add(licenseData)

            'GROOM ZIP
            Dim groomZipFieldName As String = "GroomCountryZip"
            ' The zip column is GroomCountryZip, matching the bride's BrideCountryZip, and it is
            ' tagged String so it reaches the cleaner as text.
            Dim groomZipString As String = String.Empty
            If Not String.IsNullOrEmpty(groomZipFieldName) Then
                If Not IsDBNull(odbRdr(groomZipFieldName)) Then
                    groomZipString = Trim(odbRdr(groomZipFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Zip
            licenseData.SingleValue = groomZipString
            dirtys.Add(licenseData)

            'GROOM POB
            Dim groomPobFieldName As String = "GroomBirthCity"
            ' As for the bride, the birth city is used only inside the BirthPlace item, joined
            ' with the state part.
            Dim groomPobString As String = String.Empty
            If Not String.IsNullOrEmpty(groomPobFieldName) Then
                If Not IsDBNull(odbRdr(groomPobFieldName)) Then
                    groomPobString = Trim(odbRdr(groomPobFieldName))
                End If
            End If

            Dim groomStatePOBFieldName As String = ""
            Dim groomStatePobString As String = String.Empty
            If Not String.IsNullOrEmpty(groomStatePOBFieldName) Then
                If Not IsDBNull(odbRdr(groomStatePOBFieldName)) Then
                    groomStatePobString = Trim(odbRdr(groomStatePOBFieldName))
                End If
            End If
            ' The leading space separates city and state in BirthPlace, the same as for the bride.
            If Not String.IsNullOrEmpty(groomStatePobString) Then
                groomStatePobString = " " & groomStatePobString
            End If

            ' The POB item is sent for the groom too, but the stored groom's POB is set to 0 below
            ' rather than looked up, unlike the bride's.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.POB
            licenseData.SingleValue = groomStatePobString
            dirtys.Add(licenseData)

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.BirthPlace
            licenseData.SingleValue = groomPobString & groomStatePobString
            dirtys.Add(licenseData)

            'GROOM DOB
            Dim groomDOBFieldName As String = "GroomDateOfBirth"
            Dim groomDOBString As String = String.Empty
            If Not String.IsNullOrEmpty(groomDOBFieldName) Then
                If Not IsDBNull(odbRdr(groomDOBFieldName)) Then
                    groomDOBString = Trim(odbRdr(groomDOBFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.DOB
            licenseData.SingleValue = groomDOBString
            dirtys.Add(licenseData)

            'GROOM SSNS
            Dim groomSsnFieldName As String = ""
            Dim groomSsnString As String = String.Empty
            If Not String.IsNullOrEmpty(groomSsnFieldName) Then
                If Not IsDBNull(odbRdr(groomSsnFieldName)) Then
                    groomSsnString = Trim(odbRdr(groomSsnFieldName))
                End If
            End If
            ' Only this second column, GroomSocialSecurityNumber, is sent to the cleaner. The
            ' first SSN block reads nothing because its name is empty.
            Dim groomSsnFieldName2 As String = "GroomSocialSecurityNumber"
            Dim groomSsnString2 As String = String.Empty
            If Not String.IsNullOrEmpty(groomSsnFieldName2) Then
                If Not IsDBNull(odbRdr(groomSsnFieldName2)) Then
                    groomSsnString2 = Trim(odbRdr(groomSsnFieldName2))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.SSN
            licenseData.SingleValue = groomSsnString2
            dirtys.Add(licenseData)

            'GROOM PROOF OF DOB MEANS
            Dim groomProofTypeFieldName As String = ""
            Dim groomProofTypeString As String = String.Empty
            ' The groom proof values also bypass the cleaner and go straight into ProofTypeID and
            ' ProofDescription on the stored party.
            Dim groomProofTypeId As Integer = 0
            ' These are the same proof rules and ids as the bride's: 3 birth certificate, 1
            ' drivers license, 2 passport, 5 other, 0 none.
            If Not IsDBNull(odbRdr("GroomBirthCertificate")) AndAlso odbRdr("GroomBirthCertificate") = "true" Then
                groomProofTypeString = "Birth Certificate"
                groomProofTypeId = 3
            ElseIf Not IsDBNull(odbRdr("GroomDriversLicense")) AndAlso odbRdr("GroomDriversLicense") = "true" Then
                groomProofTypeString = "Drivers License"
                groomProofTypeId = 1
            ElseIf Not IsDBNull(odbRdr("GroomPassport")) AndAlso odbRdr("GroomPassport") = "true" Then
                groomProofTypeString = "Passport"
                groomProofTypeId = 2
            ElseIf Not IsDBNull(odbRdr("GroomOther")) AndAlso odbRdr("GroomOther") = "true" Then
                groomProofTypeId = 5
                If Not IsDBNull(odbRdr("GroomOtherSpecify")) Then
                    groomProofTypeString = Trim(odbRdr("GroomOtherSpecify"))
                End If
            End If

            'GROOM MARRIAGE COUNT
            Dim groomMarriageCountFieldName As String = ""
            Dim groomMarriageCount As Integer = 0
            If Not String.IsNullOrEmpty(groomMarriageCountFieldName) Then
                If Not IsDBNull(odbRdr(groomMarriageCountFieldName)) Then
                    ' Val reads the leading number as for the bride, so "1 previous" gives 1
                    ' before the increment below.
                    groomMarriageCount = Val(odbRdr(groomMarriageCountFieldName) & "")
                End If
            End If
            ' This is the same rule as for the bride: source value plus one, giving 1 while no
            ' column is mapped.
            groomMarriageCount += 1
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Numeric
            licenseData.FieldName = Field.MarriageCount
            licenseData.SingleValue = CStr(groomMarriageCount)
            dirtys.Add(licenseData)

            'GROOM DATE ENDED
            'GROOM ENDED BY
            'GROOM PREVIOUS MARRIAGE LOCATION
            'GROOM END DOC TYPE
            Dim groomDateEndedString As String = String.Empty
            Dim groomEndedByString As String = String.Empty
            Dim groomPreviousMarriageLocationString As String = String.Empty
            Dim groomEndDocType As String = String.Empty
            Dim groomEndedByReason As Integer = 0

            ' The groom columns are named differently from the bride's (WidowedDateOfDeath here,
            ' WidowedDate for the bride), so each side must keep its own spelling.
            If Not IsDBNull(odbRdr("GroomWidowedDateOfDeath")) Then
                groomDateEndedString = CStr(DateValue(odbRdr("GroomWidowedDateOfDeath")))
                groomEndedByString = "Death"
                If Not IsDBNull(odbRdr("GroomWidowedPlaceOfDeath")) Then
                    groomPreviousMarriageLocationString = Trim(odbRdr("GroomWidowedPlaceOfDeath"))
                End If
            ElseIf Not IsDBNull(odbRdr("GroomDivorcedDate")) Then
                groomDateEndedString = CStr(DateValue(odbRdr("GroomDivorcedDate")))
                groomEndedByString = "Divorce"
                If Not IsDBNull(odbRdr("GroomDivorcedPlace")) Then
                    groomPreviousMarriageLocationString = Trim(odbRdr("GroomDivorcedPlace"))
                End If

                ' The court is read only on the divorce branch, so a widowed groom always keeps an
                ' empty CourtType.
                If Not IsDBNull(odbRdr("GroomDivorcedCourt")) Then
                    groomEndDocType = Trim(odbRdr("GroomDivorcedCourt"))
                End If
            End If

            ' This uses the same lookup as the bride's. With no end reason, groomEndedByReason
            ' stays 0.
            If Not String.IsNullOrEmpty(groomEndedByString) Then
                ' As for the bride, only "Death" or "Divorce" reaches this query. sqlCmd holds no
                ' parameters here, because any bride parent insert cleared its own.
                cmdText = "SELECT ReasonID FROM MarriageEndReasons WHERE Reason LIKE '%" & SqlSafe(groomEndedByString) & "%'"
                sqlCmd.CommandText = cmdText
                groomEndedByReason = Val(sqlCmd.ExecuteScalar & "")
            End If

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Date
            licenseData.FieldName = Field.DateEnded
            licenseData.SingleValue = groomDateEndedString
            dirtys.Add(licenseData)

            ' The reason text goes to the cleaner, while groomEndedByReason skips it and becomes
            ' EndReasonID on the stored groom.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.EndReason
            licenseData.SingleValue = groomEndedByString
            dirtys.Add(licenseData)

            'GROOM PREVIOUS SPOUSE LOCATION OF MARRIAGE
            Dim groomPreviousSpouseLocationFieldName As String = ""
            Dim groomPreviousSpouseLocationString As String = String.Empty
            If Not String.IsNullOrEmpty(groomPreviousSpouseLocationFieldName) Then
                If Not IsDBNull(odbRdr(groomPreviousSpouseLocationFieldName)) Then
                    groomPreviousSpouseLocationString = Trim(odbRdr(groomPreviousSpouseLocationFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousMarriageLocation
            ' This item takes groomPreviousMarriageLocationString from the widowed or divorced
            ' branch, not from the empty-named block above it.
            licenseData.SingleValue = groomPreviousMarriageLocationString
            dirtys.Add(licenseData)

            'GROOM FIRST NAME
            Dim groomFirstNameFieldName As String = "GroomFirstName"
            ' Unlike the bride's first name column, GroomFirstName is written with no trailing
            ' space.
            Dim groomFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomFirstNameFieldName) Then
                If Not IsDBNull(odbRdr(groomFirstNameFieldName)) Then
                    groomFirstNameString = Trim(odbRdr(groomFirstNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.FirstName
            licenseData.SingleValue = groomFirstNameString
            dirtys.Add(licenseData)

            'GROOM MIDDLE NAME
            Dim groomMiddleNameFieldName As String = "GroomMiddleName"
            Dim groomMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomMiddleNameFieldName) Then
                If Not IsDBNull(odbRdr(groomMiddleNameFieldName)) Then
                    groomMiddleNameString = Trim(odbRdr(groomMiddleNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.MiddleName
            licenseData.SingleValue = groomMiddleNameString
            dirtys.Add(licenseData)

            'GROOM LAST NAME
            Dim groomLastNameFieldName As String = "GroomLastName"
            Dim groomLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomLastNameFieldName) Then
                If Not IsDBNull(odbRdr(groomLastNameFieldName)) Then
                    groomLastNameString = Trim(odbRdr(groomLastNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.LastName
            licenseData.SingleValue = groomLastNameString
            dirtys.Add(licenseData)

            'GROOM SUFFIX
            Dim groomSuffixFieldName As String = "GroomSuffix"
            Dim groomSuffixString As String = String.Empty
            If Not String.IsNullOrEmpty(groomSuffixFieldName) Then
                If Not IsDBNull(odbRdr(groomSuffixFieldName)) Then
                    groomSuffixString = Trim(odbRdr(groomSuffixFieldName))
                End If
            End If
            ' The groom suffix is sent to the cleaner, but CleanedUpMarriageParty has no suffix
            ' property, so it goes no further.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.Suffix
            licenseData.SingleValue = groomSuffixString
            dirtys.Add(licenseData)

            ' Unlike the bride's, the groom suffix is mapped to a source column.
            Dim groomLastNameBirthFieldName As String = "GroomLastNameAtBirth"
            ' The groom's last name at birth becomes BirthName. His previous last name below is
            ' unmapped, so his MaidenName is whatever the cleaner returns for empty text.
            Dim groomLastNameBirthString As String = String.Empty
            If Not String.IsNullOrEmpty(groomLastNameBirthFieldName) Then
                If Not IsDBNull(odbRdr(groomLastNameBirthFieldName)) Then
                    groomLastNameBirthString = Trim(odbRdr(groomLastNameBirthFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.BirthName
            licenseData.SingleValue = groomLastNameBirthString
            dirtys.Add(licenseData)

            'GROOM PREVIOUS LAST NAME
            Dim groomPreviousLastNameFieldName As String = ""
            Dim groomPreviousLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomPreviousLastNameFieldName) Then
                If Not IsDBNull(odbRdr(groomPreviousLastNameFieldName)) Then
                    groomPreviousLastNameString = Trim(odbRdr(groomPreviousLastNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousLastName
            licenseData.SingleValue = groomPreviousLastNameString
            dirtys.Add(licenseData)

            'GROOM PREVIOUS FIRST
            Dim groomPreviousFirstNameFieldName As String = ""
            Dim groomPreviousFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomPreviousFirstNameFieldName) Then
                If Not IsDBNull(odbRdr(groomPreviousFirstNameFieldName)) Then
                    groomPreviousFirstNameString = Trim(odbRdr(groomPreviousFirstNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousFirstName
            licenseData.SingleValue = groomPreviousFirstNameString
            dirtys.Add(licenseData)

            'GROOM PREVIOUS MIDDLE NAME
            Dim groomPreviousMiddleNameFieldName As String = ""
            Dim groomPreviousMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomPreviousMiddleNameFieldName) Then
                If Not IsDBNull(odbRdr(groomPreviousMiddleNameFieldName)) Then
                    groomPreviousMiddleNameString = Trim(odbRdr(groomPreviousMiddleNameFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.PreviousMiddleName
            licenseData.SingleValue = groomPreviousMiddleNameString
            dirtys.Add(licenseData)

            'GROOM ALIAS LAST
            Dim groomAliasLastFieldName As String = ""
            Dim groomAliasLastNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomAliasLastFieldName) Then
                If Not IsDBNull(odbRdr(groomAliasLastFieldName)) Then
                    groomAliasLastNameString = Trim(odbRdr(groomAliasLastFieldName))
                End If
            End If
            ' The groom alias blocks are unmapped like the bride's, so each sends an empty value
            ' under its Alt key.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltLastName
            licenseData.SingleValue = groomAliasLastNameString
            dirtys.Add(licenseData)

            'GROOM ALIAS FIRST
            Dim groomAliasFirstFieldName As String = ""
            Dim groomAliasFirstNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomAliasFirstFieldName) Then
                If Not IsDBNull(odbRdr(groomAliasFirstFieldName)) Then
                    groomAliasFirstNameString = Trim(odbRdr(groomAliasFirstFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltFirstName
            licenseData.SingleValue = groomAliasFirstNameString
            dirtys.Add(licenseData)

            'GROOM ALIAS MIDDLE
            Dim groomAliasMiddleFieldName As String = ""
            Dim groomAliasMiddleNameString As String = String.Empty
            If Not String.IsNullOrEmpty(groomAliasMiddleFieldName) Then
                If Not IsDBNull(odbRdr(groomAliasMiddleFieldName)) Then
                    groomAliasMiddleNameString = Trim(odbRdr(groomAliasMiddleFieldName))
                End If
            End If
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.AltMiddleName
            licenseData.SingleValue = groomAliasMiddleNameString
            dirtys.Add(licenseData)

            'GROOM FELONY CONVICTION
            Dim groomHasFelonyFieldName As String = ""
            Dim groomHasFelonyString As String = String.Empty
            If Not String.IsNullOrEmpty(groomHasFelonyFieldName) Then
                If Not IsDBNull(odbRdr(groomHasFelonyFieldName)) Then
                    groomHasFelonyString = Trim(odbRdr(groomHasFelonyFieldName))
                End If
            End If
            ' The felony flag and location are unmapped for the groom as well and go to the
            ' cleaner as empty text.
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.HasFelonyConviction
            licenseData.SingleValue = groomHasFelonyString
            dirtys.Add(licenseData)

            'GROOM FELONY LOCATION
            Dim groomFelonyLocationFieldName As String = ""
            Dim groomFelonyLocationString As String = String.Empty
            If Not String.IsNullOrEmpty(groomFelonyLocationFieldName) Then
                If Not IsDBNull(odbRdr(groomFelonyLocationFieldName)) Then
                    groomFelonyLocationString = Trim(odbRdr(groomFelonyLocationFieldName))
                End If
            End If

            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.String
            licenseData.FieldName = Field.FelonyLocation
            licenseData.SingleValue = groomFelonyLocationString
            dirtys.Add(licenseData)

            'PARTY TYPE
            licenseData = New DirtyFieldData
            licenseData.DataType = ConvertedDataType.Numeric
            licenseData.FieldName = Field.Type
            ' Party type 1 marks the groom, against 2 for the bride.
            licenseData.SingleValue = CStr(1)
            dirtys.Add(licenseData)

            ' The groom gets its own list so the bride's stored party is not sent again.
            Dim dbGroomMarriagePartyList As New System.Collections.Generic.List(Of ConversionStorage.Domain.MarriageParty)
            ' As for the bride, the cleaner runs only after the Type item is added, so the groom's
            ' list is complete at this point.
            Dim groomMarriageParty As CleanedUpMarriageParty = MarriagePartyTextCleaner.clean(dirtys)

            ' RaceID is 0 for every groom as well, since no race column is read.
            Dim groomRaceId As Integer = 0

            ' LicenseID uses the same licenseId as the bride, so both parties point at this row's
            ' license. POB is 0 without a lookup, and State follows the same Nothing check as the
            ' bride's.
            Dim dbGroomMarriageParty As ConversionStorage.Domain.MarriageParty = New ConversionStorage.Domain.MarriageParty With _
                {.LicenseID = licenseId,
                 .Type = groomMarriageParty.PartyType,
                 .LastName = groomMarriageParty.LastName,
                 .FirstName = groomMarriageParty.FirstName,
                 .MiddleName = groomMarriageParty.MiddleName,
                 .MarrigeCount = groomMarriageParty.MarriageCount,
                 .CourtType = groomEndDocType,
                 .ProofTypeID = groomProofTypeId,
                 .ResidenceCounty = groomMarriageParty.County,
                 .BirthPlace = groomMarriageParty.BirthPlace,
                 .DOB = groomMarriageParty.DOB,
                 .POB = 0,
                 .RaceID = groomRaceId,
                .DateEnded = groomMarriageParty.DateEnded,
                .EndReasonID = groomEndedByReason,
                .MaidenName = groomMarriageParty.PrevLastName,
                .MaritalStatus = String.Empty,
                .ProofDescription = groomProofTypeString,
                .MaritalStatusID = 0,
                .SSN = groomMarriageParty.SSN,
                .PreviousMarriageLocation = groomMarriageParty.PreviousMarriageLocation,
                .FatherBirthLocation = String.Empty,
                .FatherName = String.Empty,
                .FatherPOB = 0,
                .MotherBirthLocation = String.Empty,
                .MotherName = String.Empty,
                .MotherPOB = 0,
                .Street = groomMarriageParty.Street,
                .City = groomMarriageParty.City,
                .State = If(groomMarriageParty.State Is Nothing, 0, GetStateID(conDest, groomMarriageParty.State)),
                .Zip = groomMarriageParty.Zip,
                .AltCity = String.Empty,
                .AltCounty = String.Empty,
                .BirthName = groomMarriageParty.BirthName,
                .AltFirstName = groomMarriageParty.AltFirstName,
                .AltMiddleName = groomMarriageParty.AltMiddleName,
                .AltLastName = groomMarriageParty.AltLastName,
                .FelonyLocation = groomMarriageParty.FelonyLocation,
                .HasFelonyConviction = groomMarriageParty.HasFelonyConviction}

            'Save the document
            dbGroomMarriagePartyList.Add(dbGroomMarriageParty)

            ' Parent rows are written only for a stored party, as they need its id.
            Dim groomStored As Boolean = True
            Try
                ' The groom is stored alone in its list, and a failure is caught so the loop can
                ' move on to the next application.
                ConversionStorage.DataController.MarriageParty.StoreMarriageParties(dbGroomMarriagePartyList)
            Catch ex As Exception
                Dim errorGenerated As String = "Exception occurred writing groom record"
                ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                ' With groomStored False, both groom parent inserts are skipped. Nothing else
                ' follows in the row, so the loop goes on to the next application.
                groomStored = False
            End Try

            ' This is read after the groom store and before the groom parent inserts, for the same
            ' reason as the bride id above.
            cmdText = "SELECT IDENT_CURRENT ('MarriageParties')"
            sqlCmd.CommandText = cmdText
            ' groomId must be read after the groom store and before the groom parent inserts. Its
            ' conversion through Val is the same as for the license and bride ids.
            Dim groomId As Integer = Val(sqlCmd.ExecuteScalar & "")

            'GROOM FATHER FULL NAME
            'GROOM FATHER FIRST NAME
            'GROOM FATHER MIDDLE NAME
            'GROOM FATHER LAST NAME
            'GROOM FATHER POLACE OF BIRTH
            Dim groomFatherFullNameString As String = ""
            Dim groomFatherFirstNameString As String = String.Empty
            Dim groomFatherMiddleNameString As String = String.Empty
            Dim groomFatherLastNameString As String = String.Empty

            'Groom father location
            Dim groomFathersLocationString As String = ""

            'Groom father street address
            Dim groomFathersStreetString As String = ""

            Dim groomFatherType As Integer = 0
            Dim groomFatherPOB As Integer = 0

            ' The groom father's first and middle columns use the long FirstName and MiddleName
            ' forms, while his last name column uses the short form.
            If Not IsDBNull(odbRdr("GroomFatherFirstName")) Then
                groomFatherFirstNameString = Trim(odbRdr("GroomFatherFirstName"))
            End If

            If Not IsDBNull(odbRdr("GroomFatherMiddleName")) Then
                groomFatherMiddleNameString = Trim(odbRdr("GroomFatherMiddleName"))
            End If

            ' The groom father and mother columns use the short forms Last, First and Middle,
            ' unlike the bride's FirstName and LastName forms. Keep them exactly as spelled.
            If Not IsDBNull(odbRdr("GroomFatherLast")) Then
                groomFatherLastNameString = Trim(odbRdr("GroomFatherLast"))
            End If

            ' The full name follows the same rule as the bride's parents. "Juan", "Carlos", "Ruiz"
            ' gives "Juan Carlos Ruiz", and "Juan", "", "Ruiz" gives "Juan Ruiz".
            groomFatherFullNameString = groomFatherFirstNameString & IIf(Not String.IsNullOrEmpty(groomFatherMiddleNameString), " " & groomFatherMiddleNameString, "") & " " & groomFatherLastNameString

            If Not IsDBNull(odbRdr("GroomFathersStreetAddress")) Then
                groomFathersStreetString = Trim(odbRdr("GroomFathersStreetAddress"))
            End If

            ' The groom father row is written only when the groom was stored and at least one name
            ' part is left after trimming.
            If groomStored AndAlso Not String.IsNullOrEmpty(Trim(groomFatherFullNameString)) Then
                cmdText = "INSERT INTO MarriagePartyParents ([PartyID], [FullName],[FirstName], [MiddleName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @FirstName, @MiddleName, @LastName, @City, @Location, @State, @POB, @Type)"
                sqlCmd.CommandText = cmdText
                sqlCmd.Parameters.Clear()
                ' groomId is the identity read after the groom store, so both groom parents point
                ' at the groom and not at the bride.
                sqlCmd.Parameters.AddWithValue("@PartyID", groomId)
                sqlCmd.Parameters.AddWithValue("@FullName", groomFatherFullNameString)
                sqlCmd.Parameters.AddWithValue("@FirstName", groomFatherFirstNameString)
                sqlCmd.Parameters.AddWithValue("@MiddleName", groomFatherMiddleNameString)
                sqlCmd.Parameters.AddWithValue("@LastName", groomFatherLastNameString)
                ' As for the bride's father, the street address is sent as both City and Location,
                ' and an empty street goes in as an empty string.
                sqlCmd.Parameters.AddWithValue("@City", groomFathersStreetString)
                sqlCmd.Parameters.AddWithValue("@Location", groomFathersStreetString)
                sqlCmd.Parameters.AddWithValue("@State", groomFatherPOB)
                sqlCmd.Parameters.AddWithValue("@POB", groomFatherType)
                sqlCmd.Parameters.AddWithValue("@Type", 1)
                Try
                    ' A failed groom father insert is logged under the license number, and the
                    ' groom mother insert is still attempted.
                    sqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    Dim errorGenerated As String = "Exception occurred writing groom father record"
                    ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                End Try
                ' Clearing after the insert leaves sqlCmd empty for the groom mother insert or, if
                ' that is skipped, for the next row's first query.
                sqlCmd.Parameters.Clear()
            End If

            '--------------------------------------------------------------------------------
            'GROOM MOTHER FULL NAME
            'GROOM MOTHER FIRST NAME
            'GROOM MOTHER MIDDLE NAME
            'GROOM MOTHER LAST NAME
            'GROOM MOTHER POLACE OF BIRTH
            '--------------------------------------------------------------------------------
            Dim groomMotherFullNameString As String = ""
            Dim groomMotherFirstNameString As String = ""
            Dim groomMotherMiddleNameString As String = ""
            Dim groomMotherLastNameString As String = ""

            'Groom mother street address
            Dim groomMothersStreetString As String = ""

            'Groom mother location
            Dim groomMothersLocationString As String = ""

            Dim groomMotherType As Integer = 0
            Dim groomMotherPOB As Integer = 0

            If Not IsDBNull(odbRdr("GroomMotherFirst")) Then
                groomMotherFirstNameString = Trim(odbRdr("GroomMotherFirst"))
            End If

            If Not IsDBNull(odbRdr("GroomMotherMiddle")) Then
                groomMotherMiddleNameString = Trim(odbRdr("GroomMotherMiddle"))
            End If

            If Not IsDBNull(odbRdr("GroomMotherLast")) Then
                groomMotherLastNameString = Trim(odbRdr("GroomMotherLast"))
            End If

            ' With all three parts empty, this gives a single space, which the trimmed check below
            ' rejects, so no empty mother row is written.
            groomMotherFullNameString = groomMotherFirstNameString & IIf(Not String.IsNullOrEmpty(groomMotherMiddleNameString), " " & groomMotherMiddleNameString, "") & " " & groomMotherLastNameString

            ' As with the father, the mother row needs a stored groom and at least one non-empty
            ' name part.
            If groomStored AndAlso Not String.IsNullOrEmpty(Trim(groomMotherFullNameString)) Then
                cmdText = "INSERT INTO MarriagePartyParents ([PartyID], [FullName], [FirstName], [MiddleName], [LastName], [City], [Location],[State], [POB], [Type]) VALUES (@PartyID, @FullName, @FirstName, @MiddleName, @LastName, @City, @Location, @State, @POB, @Type)"
                sqlCmd.CommandText = cmdText
                sqlCmd.Parameters.Clear()
                sqlCmd.Parameters.AddWithValue("@PartyID", groomId)
                sqlCmd.Parameters.AddWithValue("@FullName", groomMotherFullNameString)
                sqlCmd.Parameters.AddWithValue("@FirstName", groomMotherFirstNameString)
                sqlCmd.Parameters.AddWithValue("@MiddleName", groomMotherMiddleNameString)
                sqlCmd.Parameters.AddWithValue("@LastName", groomMotherLastNameString)
                ' The groom mother's City and Location come from groomMothersLocationString, which
                ' is never filled here, so both go in as empty strings.
                sqlCmd.Parameters.AddWithValue("@City", groomMothersLocationString)
                sqlCmd.Parameters.AddWithValue("@Location", groomMothersLocationString)
                sqlCmd.Parameters.AddWithValue("@State", groomMotherPOB)
                sqlCmd.Parameters.AddWithValue("@POB", groomMotherType)
                sqlCmd.Parameters.AddWithValue("@Type", 2)
                Try
                    ' A failed groom mother insert is logged and the loop still moves on to the
                    ' next application.
                    sqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    Dim errorGenerated As String = "Exception occurred writing groom mother record"
                    ConversionLogWriter.LogError(0, cleanedLicense.LicenseNumber, ConversionSections.Marriage, errorGenerated, ex, "Exception")
                End Try
                ' This is the last command of the row. With its parameters cleared, the next row's
                ' IDENT_CURRENT read starts from an empty parameter list.
                sqlCmd.Parameters.Clear()
            End If
        Loop

        ' The reader is closed before the commands are disposed. The connections stay open for the
        ' caller.
        odbRdr.Close()
        odbCmd.Dispose()
        sqlCmd.Dispose()
    End Sub
End Module
