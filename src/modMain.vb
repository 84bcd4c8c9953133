#Region "Imports statements"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.Odbc
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports ConversionStorage.Configuration
#End Region

Partial Module modMain
    Public Const PROJECT_NAME As String = "BraneRa"
    Public Const USE_SOURCE_TEXT_FILE As Boolean = True
    Public Const USE_SOURCE_DATABASE As Boolean = False

    'These are examples of field names from a text file.  
    'Initial conversions will use hard coded field names for mapping
    'allows for moderate security based on the logic that only those that would have been able to see the 
    'screen mapping would be able to determine the mapping information

    Const sDocNumberField As String = "INS_2_NO"

    Const instrumentCodeField As String = "NAT_AA_NO"          'Need to add to the instrument table
    Const instrumentNameField As String = "NAT_DESC"          'Need to add to the instrument table
    Const DocTypeCodeField As String = "INS_AB_CD"      'Column A is the code field for document types
    Const DocTypeNameField As String = "INS_DESC"    'Column B is the name field for document type
    'we may not need to set anything for the special instrument.  It is marked by a 1 in the isSpecial field


    Const documentDateField As String = "INS_INSDATE"              'Column D is the field containing the document date
    Const createDateTimeField As String = ""            'Column F is the field containting the create date
    Const recordDateField As String = "INS_FIDATE"              'Column G is the field containting the record date
    Const recordTimeField As String = "INS_FITIME"              'Column B is the field containing the record time
    Const receiveFromField As String = ""
    Const createByField As String = ""
    Const consideration As String = "INS_CONSIDER"                  'Column J is the field containing the consideration amount
    Const notesField As String = "INS_NOTE"                 'Column F is the field containting the notes
    Const note1Field As String = "INS_REM1"
    Const note2Field As String = "INS_REM2"
    Const note3Field As String = "INS_REM3"
    Const pagesField As String = "INS_PAGES"                    'Column H is the field containing the number of pages
    Const voidField As String = "INS_VOID"                   'Column I is the field containing an X if the document has been voided

    Const sReceiptNameField As String = "INS_RECNAME"           'we need to add a name on receipt field to the transaction (receipt) table

    Const sFilingFeeCashField As String = "INS_RECCASH"
    Const sFilingFeeChargeField As String = "INS_RECCHRG"
    Const sReceiptChargeCustomerCodeField As String = "INS_RECCUS"
    
    Const sTransferDocNameField As String = "INS_TRANAME"
    Const sTransferDocCashField As String = "INS_TRACASH"
    Const sTransferDocChargeField As String = "INS_TRACHRG"
    Const sTransferDocCustomerField As String = "INS_TRACUS"
    
    Const sSeqYearField As String = "INS_SEQ1YR"
    Const sSeqNumberField As String = "INS_SEQ2NO"
    Const sEXCDField As String = "INS_EXCD"
    Const sCORPSEALField As String = "INS_CORPSEAL"
    
    Const sLegal1Field As String = "INS_LEGAL1"
    Const sLegal2Field As String = "INS_LEGAL2"
    Const sLegal3Field As String = "INS_LEGAL3"

    Const returnToField As String = "INS_WHONAME"
    Const returnAdd1Field As String = "INS_WHOADDR1"
    Const returnAdd2Field As String = "INS_WHOADDR2"
    Const returnAdd3Field As String = "INS_WHOADDR3"
    Const returnCityField As String = "INS_WHOCITY"
    Const returnStateField As String = "INS_WHOSTATE"
    Const returnZipField As String = "INS_WHOZIP"

    Const returnDateField As String = "INS_WHODATE"

    Const sGrantorNameField As String = "INS_TORNAME"
    Const sGrantorAddress1Field As String = "INS_TORADDR1"
    Const sGrantorAddress2Field As String = "INS_TORADDR2"
    Const sGrantorAddress3Field As String = "INS_TORADDR3"

    Const sGrantorCityField As String = "INS_TORCITY"
    Const sGrantorStateField As String = "INS_TORSTATE"
    Const sGrantorZipField As String = "INS_TORZIP"

    Const sGranteeNameField As String = "INS_TEENAME"
    Const sGranteeAddress1Field As String = "INS_TEEADDR1"
    Const sGranteeAddress2Field As String = "INS_TEEADDR2"
    Const sGranteeAddress3Field As String = "INS_TEEADDR3"
    Const sGranteeCityField As String = "INS_TEECITY"
    Const sGranteeStateField As String = "INS_TEESTATE"
    Const sGranteeZipField As String = "INS_TEEZIP"

    Const sRelatedBook1Field As String = "INS_SATISBOOK1"
    Const sRelatedBook2Field As String = "INS_SATISBOOK2"
    Const sRelatedBook3Field As String = "INS_SATISBOOK3"
    Const sRelatedPage1Field As String = "INS_SATISFPAGE1"
    Const sRelatedPage2Field As String = "INS_SATISFPAGE2"
    Const sRelatedPage3Field As String = "INS_SATISFPAGE3"

    'Section:Description			BK/PG		Image		Document Name
    '01:Instruments                 449/163     Yes         Mortgage - RE
    '02:Amends                      436/135     Yes         Affidavit including Allodium, Partition Affidavit, Survey Plat
    '10:UCC                         452/168     No                            No instruments were scanned for this area
    '99:Misc                        53/A        Yes         Brand

    Const sImageDocumentNumField As String = "Document#"
    Const sImageBookField As String = "Book"
    Const sImagePageField As String = "Page"
    Const sImagelocation1Field As String = "Image location 1"
    Const sImagelocation2Field As String = "Image location 2"
    Const sImagelocation3Field As String = "Image location 3"
    Const sImagelocation4Field As String = "Image location 4"
    Const sImagelocation5Field As String = "Image location 5"
    Const sImagelocation6Field As String = "Image location 6"
    Const sImagelocation7Field As String = "Image location 7"
    Const sImagelocation8Field As String = "Image location 8"
    Const sImagelocation9Field As String = "Image location 9"
    Const sImagelocation10Field As String = "Image location 10"
    Const sImagelocation11Field As String = "Image location 11"
    Const sImagelocation12Field As String = "Image location 12"
    Const sImagelocation13Field As String = "Image location 13"
    Const sImagelocation14Field As String = "Image location 14"
    Const sImagelocation15Field As String = "Image location 15"
    Const sImagelocation16Field As String = "Image location 16"
    Const sImagelocation17Field As String = "Image location 17"
    Const sImagelocation18Field As String = "Image location 18"
    Const sImagelocation19Field As String = "Image location 19"
    Const sImagelocation20Field As String = "Image location 20"
    Const sImagelocation21Field As String = "Image location 21"
    Const sImagelocation22Field As String = "Image location 22"
    Const sImagelocation23Field As String = "Image location 23"
    Const sImagelocation24Field As String = "Image location 24"
    Const sImagelocation25Field As String = "Image location 25"
    Const sImagelocation26Field As String = "Image location 26"
    Const sImagelocation27Field As String = "Image location 27"
    Const sImagelocation28Field As String = "Image location 28"
    Const sImagelocation29Field As String = "Image location 29"
    Const sImagelocation30Field As String = "Image location 30"
    Const sImagelocation31Field As String = "Image location 31"
    Const sImagelocation32Field As String = "Image location 32"
    Const sImagelocation33Field As String = "Image location 33"
    Const sImagelocation34Field As String = "Image location 34"
    Const sImagelocation35Field As String = "Image location 35"
    Const sImagelocation36Field As String = "Image location 36"
    Const sImagelocation37Field As String = "Image location 37"
    Const sImagelocation38Field As String = "Image location 38"
    Const sImagelocation39Field As String = "Image location 39"
    Const sImagelocation40Field As String = "Image location 40"
    Const sImagelocation41Field As String = "Image location 41"
    Const sImagelocation42Field As String = "Image location 42"

    ''' <summary>
    ''' Imports instrument types from C26NAT.txt, skipping rows without a name and names already in
    ''' the destination.
    ''' </summary>
    Public Sub ConvertInstruments(ByVal conSrc As OdbcConnection, conDest As SqlConnection)
        Dim cmdSource As New OdbcCommand

        Dim sql As String
        Dim adp As New OdbcDataAdapter
        Dim dt As New DataTable

        Dim drInst As OdbcDataReader
        Dim cmdDest As New SqlCommand

        cmdSource.Connection = conSrc
        cmdDest.Connection = conDest

        'get the instrument fee structure
        Dim intFeeStructureID As Integer = GlobalMethods.GetFeeStructureID(conDest, "Recording")

        ' The columns are listed literally, so renaming instrumentCodeField or instrumentNameField
        ' also requires changing this query.
        sql = "SELECT NAT_AA_NO, NAT_DESC FROM [C26NAT.txt]"


        cmdSource.CommandText = sql

        adp.SelectCommand = cmdSource
        adp.Fill(dt)
        drInst = cmdSource.ExecuteReader

        Try
            While drInst.Read
                'assemble a list of dirty fields to pass to the cleaner.  We will also need to pass the field prompt, section name,
                'and whether it is a string, numeric, or date field and what to do if it is blank.
                'These should be contained int he screen mapping table.  if a field is not mapped, then no entry passed for the dirty field
                'once cleaned passed back to process, then converted back to whatever string primitive the dirty value was passed in

                Dim lstDirtyFields As New List(Of DirtyFieldData)

                Dim sDocTypeName As String
                Dim sDocTypeCode As String

                sDocTypeName = GlobalMethods.getDataField(drInst, instrumentNameField)

                ' Rows with an empty name are skipped entirely, even when a code is present.
                If Not String.IsNullOrEmpty(sDocTypeName) Then
                    lstDirtyFields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.InstrumentName, sDocTypeName))
                    sDocTypeCode = GlobalMethods.getDataField(drInst, instrumentCodeField)

                    lstDirtyFields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.InstrumentCode, sDocTypeCode))

                    Dim cleanInst As CleanedUpInstrument = InstrumentTextCleaner.Clean(lstDirtyFields)


                    'check for duplicate instruments in the table before attempting to import
                    sql = "SELECT InstrumentID FROM instruments where name = @name"
                    cmdDest.CommandText = sql
                    cmdDest.Parameters.Clear()
                    ' Keeps the parameter value from being Nothing, which ADO.NET treats as a
                    ' parameter that was not supplied.
                    cmdDest.Parameters.AddWithValue("@name", If(cleanInst.InstName, String.Empty))
                    ' ExecuteScalar returns Nothing when no row matches. Appending "" and applying Val
                    ' turns that into 0, so only a found ID above 0 counts as a duplicate.
                    Dim intInstCount As Integer = Val(cmdDest.ExecuteScalar & "")
                    If intInstCount > 0 Then
                        Call ConversionLogWriter.LogError(0, String.Empty, GlobalMethods.ConversionSections.Instruments,
                                                          "Duplicate Instrument: " & cleanInst.InstName & " (" & cleanInst.InstCode & ")", Nothing, "Exception")
                    Else

                        Dim instToImport As New ConversionStorage.Domain.Instrument

                        instToImport.Name = cleanInst.InstName
                        instToImport.Code = cleanInst.InstCode
                        instToImport.BookTypeID = 0
                        instToImport.FeeStructureID = intFeeStructureID
                        instToImport.Party1 = String.Empty
                        instToImport.Party2 = String.Empty

                        GlobalMethods.InsertInstrument(instToImport)
                    End If
                End If

            End While
        Finally
            drInst.Close()
            cmdSource.Dispose()
            cmdDest.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Converts every row of C26INS.txt into a document with its receipt, history, instrument link
    ''' and fee transactions, one row at a time.
    ''' </summary>
    Public Sub ConvertDocs(conSrc As OdbcConnection, conDest As SqlConnection)

        Dim cmdSource As New OdbcCommand
        Dim cmdDest As New SqlCommand
        Dim sql As String
        Dim adp As New OdbcDataAdapter
        Dim dt As New DataTable
        Dim rowCount As Integer
        Dim currentRowCount As Integer
        Dim drDocs As OdbcDataReader

        cmdSource.Connection = conSrc
        cmdDest.Connection = conDest
        mWarning = False

        'Since we import only one department in one run
        'the department will not be in txt file . Please enter the department from the GUI
        'by a combo box. Get the ID & idetify this deptiD in the data processing code
        Dim sDeptName As String = frmMain.cboDepartments.Text
        Dim intDeptID As Integer = GetDepartmentID(conDest, sDeptName)

        Dim select1, from1, where1, orderBy1 As String

        select1 = "SELECT * "
        from1 = "FROM [C26INS.txt] "
        where1 = " "
        orderBy1 = ""
        sql = select1 + from1 + where1 + orderBy1

        cmdSource.CommandText = sql
        adp.SelectCommand = cmdSource
        adp.Fill(dt)
        ' The row count comes from reading the whole file into dt and is used only for progress.
        ' The reader below runs the query again to process the rows.
        rowCount = dt.Rows.Count

        drDocs = cmdSource.ExecuteReader


        Try
            currentRowCount = 0
            Do While drDocs.Read()

                ' The counter is zero-based and raised after the call, so the first status shows 0 of
                ' the total.
                ProcessDocumentRecords(drDocs, conDest, cmdDest, currentRowCount, rowCount)
                ' Lets the form process pending messages between rows.
                Application.DoEvents()
                currentRowCount += 1

            Loop
        Finally
            drDocs.Close()

            cmdSource.Dispose()
            cmdDest.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Handles one document row. The order of the steps matters, because later inserts use the IDs
    ''' produced by earlier ones.
    ''' </summary>
    Public Sub ProcessDocumentRecords(ByVal dr As OdbcDataReader, conDest As SqlConnection, cmdDest As SqlCommand, currentCount As Integer, totalCount As Integer)
        ''************************************************
        'Section 0 is the document processing
        'Need to cleanup document type, deletes extra spaces, other clean up
        'Cleans up Date fields and all dates get formatted as MM/DD/YYYY
        'Will set an Active flag in the future in release 2
        '*************************************************

        Dim cleanDoc As CleanedUpDocument = ParseAndCleanDocumentFields(dr, conDest)
        UpdateStatus("Converting doc " & cleanDoc.DocNumber, currentCount, totalCount, False)

        'there is no receipt matching for data 

        'Get the fee out of the document
        Dim intTotalFees As Decimal = ParseFeeFields(dr)

        ' The receipt is written before the document so its ID can be set on cleanDoc and stored
        ' with the document. With zero fees the ID is 0 and no receipt row exists.
        cleanDoc.ReceiptID = WriteReceipt(cmdDest, intTotalFees, cleanDoc.RecordDateTime, GetReceiptCount(conDest))

        Dim newInstDoc As ConversionStorage.Domain.Document = GlobalMethods.InsertDocument(cleanDoc)

        ' Keep this directly after InsertDocument, because the event logs, instrument link,
        ' receipt item and transactions below all use this ID.
        Dim newDocID As Integer = GetNewRecordID(conDest, "Documents")

        'write to the Transaction Log table
        Dim lstEventLogs As New List(Of ConversionStorage.Domain.EventLog)
        Dim eventCreatedLog, eventModifiedLog, eventConvertedLog As EventLog

        'Write transaction log- update
        eventConvertedLog = New EventLog
        eventConvertedLog.Title = "Converted"
        eventConvertedLog.Details = "Document " & newInstDoc.DocNum & " was converted into Document Pro."
        eventConvertedLog.ItemType = 2
        ' Time first, then date, each in the current culture's format.
        eventConvertedLog.EventDateTime = Now.ToLongTimeString & " " & Now.ToShortDateString
        eventConvertedLog.UserID = 1
        eventConvertedLog.ItemID = newDocID
        eventConvertedLog.WorkStation = GetMachineName()
        lstEventLogs.Add(eventConvertedLog)

        'Write log created
        eventCreatedLog = New EventLog
        eventCreatedLog.Title = "Created"
        eventCreatedLog.Details = "Document " & newInstDoc.DocNum & " created."
        eventCreatedLog.ItemType = 2
        ' The Created entry uses the document's creation date, not the conversion time.
        eventCreatedLog.EventDateTime = newInstDoc.DateCreated
        eventCreatedLog.ItemID = newDocID
        eventCreatedLog.UserID = 1
        eventCreatedLog.WorkStation = GetMachineName()
        lstEventLogs.Add(eventCreatedLog)

        ' The Modified entry is added only when the inserted document has a LastModID above 0. It
        ' takes the creation date as its time.
        If newInstDoc.LastModID > 0 Then
            'write log modified
            eventModifiedLog = New EventLog
            eventModifiedLog.Title = "Modified"
            eventModifiedLog.Details = "Document " & newInstDoc.DocNum & " was modified."
            eventModifiedLog.ItemType = 2
            eventModifiedLog.EventDateTime = newInstDoc.DateCreated
            eventModifiedLog.ItemID = newDocID
            eventModifiedLog.UserID = 1
            eventModifiedLog.WorkStation = String.Empty
            lstEventLogs.Add(eventModifiedLog)
        End If

        'Add the event logs to the db
        ConversionStorage.DataController.EventLogProvider.StoreEventLogs(lstEventLogs)

        Dim instID As Integer

        instID = GlobalMethods.GetInstIDByCode(conDest, cleanDoc.InstrumentCode)
        ' A missing instrument is only logged. The document is still linked with instrument ID 0,
        ' and its fees are still posted under that ID.
        If instID = 0 Then
            'log an error
            Call ConversionLogWriter.LogError(newDocID, newInstDoc.DocNum, GlobalMethods.ConversionSections.Documents,
                                              "This document does not have a valid Instrument: " & cleanDoc.InstrumentName & " (" & cleanDoc.InstrumentCode & ")", Nothing, "Exception")
        End If

        'Write to the instruments
        Dim strBook As String = "INS_AC_BOOK"
        Dim strPage As String = "INS_AD_PAGE"
        Dim secBook As String = GetDataField(dr, strBook)
        Dim secPage As String = GetDataField(dr, strPage)

        GlobalMethods.InsertDocumentInstrument(newDocID, instID, secBook, secPage, newInstDoc.DocNum)

        'record the fee for this document in the receipt item table
        'Other reocrds to insert Debit and credit transactions

        If intTotalFees > 0 Then
            GlobalMethods.InsertReceiptItem(newInstDoc.ReceiptID, newDocID, instID, intTotalFees, newInstDoc.DocNum)

            'add transactions
            Dim newReceiptItemID As Integer = GlobalMethods.GetNewRecordID(conDest, "ReceiptItems")
            Dim lstTransactions As New List(Of ConversionStorage.Domain.Transaction)

            'Debit the customer account
            Dim workTransaction As ConversionStorage.Domain.Transaction

            'create a transaction amount for the customer account
            workTransaction = New ConversionStorage.Domain.Transaction
            workTransaction.ReceiptID = newInstDoc.ReceiptID
            workTransaction.ReceiptItemID = newReceiptItemID
            workTransaction.DocID = newDocID
            workTransaction.AccountID = 1
            ' The pair always nets to zero: fees of 25 give -25 on account 1 as Charge and +25 on
            ' account 0 as Cash.
            workTransaction.Amount = intTotalFees * -1
            workTransaction.PaymentType = "Charge"
            lstTransactions.Add(workTransaction)

            'create a transaction for the cash account
            workTransaction = New ConversionStorage.Domain.Transaction
            workTransaction.ReceiptID = newInstDoc.ReceiptID
            workTransaction.ReceiptItemID = newReceiptItemID
            workTransaction.DocID = newDocID
            workTransaction.AccountID = 0
            workTransaction.Amount = intTotalFees
            workTransaction.PaymentType = "Cash"
            lstTransactions.Add(workTransaction)

            'Write both transactions
            GlobalMethods.InsertTransactionsItems(lstTransactions, newDocID, newInstDoc.DocNum)
        End If

    End Sub

    ''' <summary>
    ''' Reads one document row into dirty fields and returns the cleaned document. Nothing is
    ''' inserted here.
    ''' </summary>
    Public Function ParseAndCleanDocumentFields(ByVal dr As OdbcDataReader, conDest As SqlConnection) As CleanedUpDocument
        'parses the document file fields and sends back a cleaned document object, which is the pre-formatted data for inserting in the db
        'Need to cleanup document type, deletes extra spaces, other clean up
        'Cleans up Date fields and all dates get formatted as MM/DD/YYYY
        'Will set an Active flag in the future in release 2


        'Document Number and type
        'String Fields
        'Will be blank populated depending on the situation
        'Document Number, DoctypeCode, DoctypeName, date created, Date recorded, Date entered, Date Deceased
        'Transfer Deed Date, Return Address
        'first name, Last name, Maiden name, Cross grantor name, Petitioner, Admin Petitioner
        'Address, city, county, state
        'Grantor Cross Reference Book and Page, Grantor Cross Reference Book and Page, Cross grantor Reference Book and Page
        'Acting Book

        'Other data is entered from book pageouts, by user and broadcast to the database later

        'Numeric fields
        'zero is default unless otherwise stated
        'Pages, Pages 1/2, Pages 1/3, 1/4 pages, consideration, pages use PA, pages use  1/2, Pages use 1/3, 1/4 pages used
        'UserEntered, Typed (Proofed), Reference, Lock, Cancelled, Order of  Satisfaction, Sales Order, Number of Pages

        Dim lstDirtyfields As New List(Of DirtyFieldData)

        Dim iPages As Integer

        Dim curConsideration As Decimal
        Dim strConsideration As String

        Dim sDocNumber As String = GetDataField(dr, sDocNumberField)
        ' Only the exact value "1" marks a void. The number then gets a "V" suffix, so "12345" is
        ' stored as "12345V".
        If GetDataField(dr, voidField) = "1" Then
            sDocNumber = sDocNumber & "V"
        End If

        'Required document data is document number.  Clean up the document number for output
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.DocNumber, sDocNumber))

        Dim sDocumentDate As String = GetDataField(dr, documentDateField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Date, DocumentTextCleaner.Field.DocDate, sDocumentDate))


        'Record date/time
        Dim sDateTimeTest As String = GetDataField(dr, recordDateField)
        If Not String.IsNullOrEmpty(sDateTimeTest) Then
            Dim sDateField As String = GetDataField(dr, recordTimeField)

            If Not String.IsNullOrEmpty(sDateField) Then
                ' DateValue and TimeValue parse using the current culture and throw on text they
                ' cannot read. The result is turned back into a string in that same culture. With
                ' no time only the date is kept, and with no record date the empty string is
                ' passed on.
                sDateTimeTest = DateValue(sDateTimeTest) & " " & TimeValue(sDateField)
            Else
                sDateTimeTest = DateValue(sDateTimeTest)
            End If
        End If
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Date, DocumentTextCleaner.Field.RecordDateTime, sDateTimeTest))

        ' The create date always equals the record date, since createDateTimeField maps no column.
        Dim sCreateDateField As String = sDateTimeTest
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Date, DocumentTextCleaner.Field.CreateDateTime, sCreateDateField))

        'optional data is return address
        Dim strReceiveFrom As String = GetDataField(dr, receiveFromField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReceivedFrom, strReceiveFrom))

        'Group all the names on the receipt to be added to the Notes field so we won't change the db structure here

        Dim sRetToName As String = GetDataField(dr, returnToField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnTo, sRetToName))

        Dim sRetAdd1 As String = GetDataField(dr, returnAdd1Field)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnAdd1, sRetAdd1))

        Dim sRetAdd2 As String = GetDataField(dr, returnAdd2Field)
        Dim sRetAdd3 As String = GetDataField(dr, returnAdd3Field)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnAdd2, sRetAdd2 & " " & sRetAdd3))

        Dim sRetCity As String = GetDataField(dr, returnCityField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnCity, sRetCity))

        Dim sRetState As String = GetDataField(dr, returnStateField)
        ' Values of two characters or fewer are kept as abbreviations, and longer ones are looked
        ' up as full state names. The Length call needs GetDataField to return a string, not
        ' Nothing.
        If sRetState.Length > 2 Then
            'convert the state name to a state abbrev
            sRetState = GetStateAbbrev(conDest, sRetState)
        End If
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnState, sRetState))

        Dim sRetZip As String = GetDataField(dr, returnZipField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.ReturnZip, sRetZip))

        'Format shoud be mm/dd/yyyy
        Dim sRetDate As String = GetDataField(dr, returnDateField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Date, DocumentTextCleaner.Field.ReturnDate, sRetDate))

        'if the user is not contained in the name it goes into the memo - cannot populate the user

        Dim sUser As String = GetDataField(dr, createByField)
        
        Dim iUserID As Integer
        If Not String.IsNullOrEmpty(sUser) Then
            'Call the cleaning function to convert fields to the proper data
            'get userID from User name and insert in userID field
            iUserID = GlobalMethods.GetUserID(conDest, sUser)
        Else
            ' With no user name, user ID 1 is used, the same ID the event logs use.
            sUser = "docupro"
            iUserID = 1
        End If

        'added thie code after  I realized that it was not deleting the blank in the numeric fields.
        'Can be modified but would require grouping all numeric fields into one
        
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Numeric, DocumentTextCleaner.Field.UserID, iUserID))

        Dim sDocTypeCode As String = GetDataField(dr, DocTypeCodeField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Numeric, DocumentTextCleaner.Field.InstrumentCode, sDocTypeCode))

        Dim sDocTypeName As String = GetDataField(dr, DocTypeNameField)
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.InstrumentName, sDocTypeName))

        'Since we import only one department in one run. Will get the poulated in from Form
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Numeric, DocumentTextCleaner.Field.DeptID, GetDepartmentID(conDest, frmMain.cboDepartments.Text)))

        'Consideration amounts
        strConsideration = GetDataField(dr, consideration)
        curConsideration = 0
        If Not String.IsNullOrEmpty(strConsideration) Then
            ' Val reads only the leading number and stops at the first character it cannot use, so
            ' "1,250.00" gives 1 and "abc" gives 0.
            curConsideration = Val(strConsideration)
        End If
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Numeric, DocumentTextCleaner.Field.Consideration, curConsideration))

        'Pages 
        Dim sPages As String = GetDataField(dr, pagesField)
        iPages = 0
        If Not String.IsNullOrEmpty(sPages) Then
            ' The Double from Val converts to Integer with round-half-to-even, so "2.5" becomes 2
            ' pages.
            iPages = Val(sPages)
        End If
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.Numeric, DocumentTextCleaner.Field.Pages, iPages))

        'Notes
        'concatenate all the notes to one field (5 notes plus names

        Dim note As String = GetDataField(dr, notesField)
        Dim note1 As String = GetDataField(dr, note1Field)
        Dim note2 As String = GetDataField(dr, note2Field)
        Dim note3 As String = GetDataField(dr, note3Field)

        Dim sReceiptName As String = GetDataField(dr, sReceiptNameField)
        Dim sFilingFeeCash As String = GetDataField(dr, sFilingFeeCashField)
        Dim sFilingFeeCharge As String = GetDataField(dr, sFilingFeeChargeField)
        Dim sReceiptCustomer As String = GetDataField(dr, sReceiptChargeCustomerCodeField)

        Dim sTransferDocName As String = GetDataField(dr, sTransferDocNameField)
        Dim sTransferDocCash As String = GetDataField(dr, sTransferDocCashField)
        Dim sTransferDocCharge As String = GetDataField(dr, sTransferDocChargeField)
        Dim sTransferDocCustomer As String = GetDataField(dr, sTransferDocCustomerField)

        Dim sSeqYear As String = GetDataField(dr, sSeqYearField)
        Dim sSeqNumber As String = GetDataField(dr, sSeqNumberField)
        Dim sEXCD As String = GetDataField(dr, sEXCDField)
        Dim sCORPSEAL As String = GetDataField(dr, sCORPSEALField)


        ' Every label is written even when its value is blank, so each document's notes list all
        ' of these fields in this order.
        lstDirtyfields.Add(GlobalMethods.getDirtyField(ConvertedDataType.String, DocumentTextCleaner.Field.Notes,
                    GlobalMethods.RemoveExtraSpaces(note & Environment.NewLine &
                                        note1 & Environment.NewLine &
                                        note2 & Environment.NewLine &
                                        note3 & Environment.NewLine &
                                        "Name on Receipt: " & sReceiptName & Environment.NewLine &
                                        "Receipt Cash: " & sFilingFeeCash & Environment.NewLine &
                                        "Receipt Charge: " & sFilingFeeCharge & Environment.NewLine &
                                        "Receipt Customer Code: " & sReceiptCustomer & Environment.NewLine &
                                        "Trans Name: " & sTransferDocName & Environment.NewLine &
                                        "Trans Cash: " & sTransferDocCash & Environment.NewLine &
                                        "Trans Charge: " & sTransferDocCharge & Environment.NewLine &
                                        "Trans Customer Code: " & sTransferDocCustomer & Environment.NewLine &
                                        "Seq Year: " & sSeqYear & Environment.NewLine &
                                        "Seq Number: " & sSeqNumber & Environment.NewLine &
                                        "EXCD: " & sEXCD & Environment.NewLine &
                                        "CORPSEAL: " & sCORPSEAL & Environment.NewLine, True)))

        ' All fields above are collected first and then cleaned in a single pass.
        Return DocumentTextCleaner.Clean(lstDirtyfields)

    End Function

    ''' <summary>
    ''' Adds the cash and charge filing fees, with blank fields counting as 0.
    ''' </summary>
    Public Function ParseFeeFields(ByVal dr As OdbcDataReader) As Decimal
        Dim sTotalFees As String
        Dim curTotalFees As Decimal = 0.0

        sTotalFees = GetDataField(dr, sFilingFeeCashField)
        If Not String.IsNullOrEmpty(sTotalFees) Then
            curTotalFees += Val(sTotalFees)
        End If

        sTotalFees = GetDataField(dr, sFilingFeeChargeField)
        If Not String.IsNullOrEmpty(sTotalFees) Then
            curTotalFees += Val(sTotalFees)
        End If

        ' The total keeps its cents, so cash 10.50 plus charge 2.00 returns 12.50 for the receipt
        ' and the transactions.
        Return curTotalFees

    End Function


    ''' <summary>
    ''' Stores a receipt only when totalFees is above 0 and returns its ID, otherwise 0.
    ''' </summary>
    Public Function WriteReceipt(cmdDest As SqlCommand, totalFees As Decimal, recordingDate As Date, receiptCount As Integer) As Integer
        'inserts a receipt into the destination receipt table

        Dim intNewReceiptID As Integer

        'create a new seq based on the toatl docs inserted + 1
        If totalFees > 0 Then
            receiptCount += 1
            ' The count is raised by one before formatting, so a count of 41 gives "CO000042".
            ' PadLeft only pads, so counts past 999999 produce more than six digits.
            Dim strReceiptNumber As String = "CO" & receiptCount.ToString.PadLeft(6, "0"c)

            Dim sql As String

            Dim newReceipt As New ConversionStorage.Domain.Receipt
            newReceipt.ReceiptNumber = strReceiptNumber
            newReceipt.ReceiptDateTime = recordingDate
            newReceipt.Memo = String.Empty
            newReceipt.CustomeriD = 0
            newReceipt.CustomerName = String.Empty
            newReceipt.Amount = totalFees

            ConversionStorage.DataController.receipt.StoreReceipt(newReceipt)

            'get the ID of the receipt
            sql = "SELECT IDENT_CURRENT('Receipts')"
            cmdDest.CommandText = sql
            intNewReceiptID = Val(cmdDest.ExecuteScalar & "")
        Else
            intNewReceiptID = 0
        End If
        Return intNewReceiptID

    End Function

    ''' <summary>
    ''' Converts grantor and grantee data for each row of the document file.
    ''' </summary>
    Public Sub ConvertParties(ByVal conText As OdbcConnection, ByVal conDest As SqlConnection)
        Dim cmdSource As New OdbcCommand
        Dim cmdDest As New SqlCommand
        Dim sql As String
        Dim adp As New OdbcDataAdapter
        Dim dt As New DataTable
        Dim rowCount As Integer
        Dim currentRowCount As Integer

        Dim drParties As OdbcDataReader

        cmdSource.Connection = conText
        cmdDest.Connection = conDest
        mWarning = False

        'Since we import only one department in one run
        'the department will not be in txt file . Please enter the department from the GUI
        'by a combo box. Get the ID & idetify this deptiD in the data processing code
        Dim sDeptName As String = frmMain.cboDepartments.Text
        Dim intDeptID As Integer = GetDepartmentID(conDest, sDeptName)

        Dim select1, from1, where1, orderBy1 As String

        select1 = "SELECT * "
        ' This reads the same document file as ConvertDocs. Each party row needs its document
        ' already in the destination, so this must run after ConvertDocs.
        from1 = "FROM [C26INS.txt] "
        where1 = " "
        orderBy1 = " "
        sql = select1 + from1 + where1 + orderBy1

        cmdSource.CommandText = sql
        adp.SelectCommand = cmdSource
        adp.Fill(dt)
        rowCount = dt.Rows.Count

        drParties = cmdSource.ExecuteReader

        Try
            currentRowCount = 0
            Do While drParties.Read()

                ProcessPartyRecords(drParties, conDest, currentRowCount, rowCount)
                Application.DoEvents()
                currentRowCount += 1

            Loop
        Finally
            drParties.Close()

            cmdSource.Dispose()
            cmdDest.Dispose()
        End Try


    End Sub

    Public Sub ProcessPartyRecords(ByVal dr As OdbcDataReader, conDest As SqlConnection, currentCount As Integer, totalCount As Integer)
        Dim sDocNumber As String = GetDataField(dr, sDocNumberField)
        Dim intDocID As Integer = GlobalMethods.GetDocID(conDest, sDocNumber)

        ' Without a matching document, nothing is written for either party, and the row is logged
        ' both to the form and to the conversion log.
        If intDocID > 0 Then
            UpdateStatus("Converting party info for doc " & sDocNumber, currentCount, totalCount, False)

            'process grantor
            Dim partyID As Integer = ProcessGrantor(intDocID, sDocNumber, sGrantorNameField, dr, conDest)
            'process the grantor address
            ProcessGrantorAddress(intDocID, sDocNumber, partyID, sGrantorAddress1Field, sGrantorAddress2Field, sGrantorAddress3Field, sGrantorCityField, sGrantorStateField,
                                  sGrantorZipField, dr, conDest)

            'process grantee
            partyID = ProcessGrantee(intDocID, sDocNumber, sGranteeNameField, dr, conDest)
            ProcessGranteeAddress(intDocID, sDocNumber, partyID, sGranteeAddress1Field, sGranteeAddress2Field, sGranteeAddress3Field, sGranteeCityField, sGranteeStateField,
                                  sGranteeZipField, dr, conDest)

        Else
            'log an error
            Dim txt As String = "No document found for " & sDocNumber
            frmMain.WriteLogEntry(txt)

            Call ConversionLogWriter.LogError(intDocID, sDocNumber, GlobalMethods.ConversionSections.Parties, txt, Nothing, "Parent record not found")


        End If

    End Sub

    ''' <summary>
    ''' Inserts the grantor for one document and returns the new party ID.
    ''' </summary>
    Public Function ProcessGrantor(ByVal docID As Integer, ByVal docNum As String, ByVal partyNameField As String, ByVal dr As OdbcDataReader, conDest As SqlConnection) As Integer
        'create a grantor record for doc number and get the grantor ID

        Dim validator As New PartyTextValidator
        validator.setDocNumber(docID)

        Dim sName As String = GetDataField(dr, partyNameField)

        validator.setPartyName(sName)

        validator.setPartyType(PartyTextValidator.Type.Grantor)
        ' Each document gets one grantor, with sort order 1.
        validator.setSortOrder(1)
        Dim grantor As ConversionStorage.Domain.Party = validator.Validate


        GlobalMethods.InsertParty(docNum, conDest, grantor)


        ' Read right after InsertParty so the address that follows is attached to this grantor.
        Return GetNewRecordID(conDest, "Parties")



    End Function

    Public Sub ProcessGrantorAddress(ByVal docID As Integer, ByVal docNum As String, ByVal partyID As Integer, ByVal address1Field As String, ByVal address2Field As String, ByVal address3Field As String,
                                ByVal cityField As String, ByVal stateField As String, ByVal zipField As String, ByVal dr As OdbcDataReader, conDest As SqlConnection)

        'add the grantor address and give it the reference to the new party

        Dim validator As New PartyAddressTextValidator
        validator.setPartyID(partyID)

        'Get the grantor address Add 2 and 3
        Dim sAddr1 As String = GetDataField(dr, address1Field)
        validator.setAddress1(sAddr1)

        Dim sAddr2 As String = GetDataField(dr, address2Field)
        Dim sAddr3 As String = GetDataField(dr, address3Field)

        ' Trimmed, so two blank lines give an empty string rather than a space.
        validator.setAddress2(Trim(sAddr2 & " " & sAddr3))

        Dim sCity As String = GetDataField(dr, cityField)
        validator.setCity(sCity)

        Dim sState As String = GetDataField(dr, stateField)
        validator.setState(sState)

        Dim sZip As String = GetDataField(dr, zipField)
        validator.setZip(sZip)

        'this needs a docID to get the document creation date in order to figure out the proper state format
        Dim grantorAddress As ConversionStorage.Domain.PartyAddress = validator.Validate(docID, docNum)

        GlobalMethods.InsertPartyAddress(docID, docNum, conDest, grantorAddress)

    End Sub


    '****************************************************************
    'Document images

    ''' <summary>
    ''' Places the pages listed in the image index (the Data File Name) under the Image Location and
    ''' stores an Images row for each, for documents converted before.
    ''' </summary>
    Public Sub ConvertImages(conText As OdbcConnection, conDest As SqlConnection)
        Dim cmdSource As New OdbcCommand
        Dim adp As New OdbcDataAdapter
        Dim dt As New DataTable
        Dim drImages As OdbcDataReader
        Dim currentRowCount As Integer
        Dim imageFields() As String = {
            sImagelocation1Field, sImagelocation2Field, sImagelocation3Field, sImagelocation4Field, _
            sImagelocation5Field, sImagelocation6Field, sImagelocation7Field, sImagelocation8Field, _
            sImagelocation9Field, sImagelocation10Field, sImagelocation11Field, sImagelocation12Field, _
            sImagelocation13Field, sImagelocation14Field, sImagelocation15Field, sImagelocation16Field, _
            sImagelocation17Field, sImagelocation18Field, sImagelocation19Field, sImagelocation20Field, _
            sImagelocation21Field, sImagelocation22Field, sImagelocation23Field, sImagelocation24Field, _
            sImagelocation25Field, sImagelocation26Field, sImagelocation27Field, sImagelocation28Field, _
            sImagelocation29Field, sImagelocation30Field, sImagelocation31Field, sImagelocation32Field, _
            sImagelocation33Field, sImagelocation34Field, sImagelocation35Field, sImagelocation36Field, _
            sImagelocation37Field, sImagelocation38Field, sImagelocation39Field, sImagelocation40Field, _
            sImagelocation41Field, sImagelocation42Field}

        cmdSource.Connection = conText
        mWarning = False

        Dim sDeptName As String = frmMain.cboDepartments.Text
        Dim sImageRoot As String = frmMain.txtSrcImages.Text

        cmdSource.CommandText = "SELECT * FROM [" & frmMain.txtDataFile.Text & "]"
        adp.SelectCommand = cmdSource
        adp.Fill(dt)

        drImages = cmdSource.ExecuteReader
        Try
            currentRowCount = 0
            Do While drImages.Read()
                Dim docNum As String = GetDataField(drImages, sImageDocumentNumField)
                Dim docID As Integer = GetDocID(conDest, docNum)

                If docID > 0 Then
                    UpdateStatus("Converting images for doc " & docNum, currentRowCount, dt.Rows.Count, False)
                    ' A document without a record date is filed under 1/1/1900, the date documents
                    ' get when theirs is missing.
                    Dim recordDate As Date = If(GetRecordDate(conDest, docID), DateValue("1/1/1900"))
                    For page = 1 To imageFields.Length
                        If dt.Columns.Contains(imageFields(page - 1)) Then
                            Dim sImage As String = GetDataField(drImages, imageFields(page - 1))
                            If Not String.IsNullOrEmpty(sImage) Then
                                If Not Path.IsPathRooted(sImage) Then
                                    sImage = sImageRoot & "\" & sImage
                                End If
                                ' The index may name a file that was filed in another folder.
                                If frmMain.chkSearch.Checked AndAlso Not File.Exists(sImage) Then
                                    Dim found = Directory.GetFiles(sImageRoot, sImage.Substring(sImage.LastIndexOfAny({"\"c, "/"c}) + 1), SearchOption.AllDirectories)
                                    If found.Length > 0 Then sImage = found(0)
                                End If
                                Dim validator As New ImageTextValidator
                                validator.setAndMoveImage(docID, docNum, page, sImageRoot, sDeptName, recordDate, sImage)
                                InsertImage(docNum, conDest, validator.Validate)
                            End If
                        End If
                    Next
                Else
                    Dim sError As String = "No document found for " & docNum
                    frmMain.WriteLogEntry(sError)
                    ConversionLogWriter.LogError(docID, docNum, ConversionSections.Images, sError, Nothing, "Parent record not found")
                End If
                Application.DoEvents()
                currentRowCount += 1
            Loop
        Finally
            drImages.Close()
            cmdSource.Dispose()
        End Try
    End Sub

End Module
