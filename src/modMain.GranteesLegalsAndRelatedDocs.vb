' Copies grantee parties and their addresses, legal descriptions and related-document references
' from ODBC text rows into the destination SQL Server database. The Convert routines first count
' the source rows by filling a DataTable. They then run the same command again as a reader and
' pass each row to a Process routine. Each Process routine looks up the parent document ID by
' document number, feeds the row's fields through a text validator and inserts what Validate
' returns. Rows whose document number gives no ID above zero are written to the log and not
' inserted.
Imports System.Data.Odbc
Imports BraneRa.GlobalMethods
Imports System.Data.SqlClient

Partial Module modMain
    'mdb field names

    Public Function ProcessGrantee(docID As Integer, docNum As String, partyNameField As String, dr As OdbcDataReader, conDest As SqlConnection) As Integer
        ' Builds one grantee party from a single name column. The sort order is always 1, so every
        ' party made here gets the same position.
        Dim partyValidator As New PartyTextValidator
        partyValidator.setDocNumber(docID)
        'party name
        Dim partyName As String = getDataField(dr, partyNameField)
        partyValidator.setPartyName(partyName)

        partyValidator.setPartyType(PartyTextValidator.Type.Grantee)
        partyValidator.setSortOrder(1)

        Dim newDataRecord = partyValidator.Validate
        InsertParty(docNum, conDest, newDataRecord)
        ' The ID is read back through GetNewRecordID on the same connection right after
        ' InsertParty. The call order must stay this way for the value to match the party just
        ' inserted.
        Return GetNewRecordID(conDest, "Parties")
    End Function

    ''' <summary>
    ''' Takes a partyID, such as the value ProcessGrantee returns, so the address can be tied to its
    ''' party. The column names are passed in, so one routine serves any layout of address fields.
    ''' </summary>
    Public Sub ProcessGranteeAddress(docID As Integer, docNum As String, partyID As Integer, partyAddress1Field As String, partyAddress2Field As String, partyAddress3Field As String, partyCityField As String, partyStateField As String, partyZipField As String, dr As OdbcDataReader, conDest As SqlConnection)
        Dim pAddValidator As New PartyAddressTextValidator
        pAddValidator.setPartyID(partyID)

        Dim address1 As String = getDataField(dr, partyAddress1Field)
        pAddValidator.setAddress1(address1)

        Dim address2 As String = getDataField(dr, partyAddress2Field)
        Dim address3 As String = getDataField(dr, partyAddress3Field)
        pAddValidator.setAddress2(Trim(address2 & " " & address3))

        Dim city As String = getDataField(dr, partyCityField)
        pAddValidator.setCity(city)

        Dim fieldState As String = getDataField(dr, partyStateField)
        pAddValidator.setState(fieldState)

        Dim zip As String = getDataField(dr, partyZipField)
        pAddValidator.setZip(zip)

        ' Unlike the party validator, this Validate takes docID and docNum directly.
        Dim newDataRecord = pAddValidator.Validate(docID, docNum)
        InsertPartyAddress(docID, docNum, conDest, newDataRecord)
    End Sub

#Region "Legals"
    ''' <summary>
    ''' Adds one legal record per source row of C26INS.txt, matching each row to its document by
    ''' number.
    ''' </summary>
    Public Sub ConvertLegals(conText As OdbcConnection, conDest As SqlConnection)
        Dim selCmd As OdbcCommand = New OdbcCommand
        Dim destCmd As SqlCommand = New SqlCommand

        Dim strSQL As String
        Dim strFields As String
        Dim strTables As String
        Dim strWhere As String
        Dim strOrderBy As String

        Dim adp As Odbc.OdbcDataAdapter = New OdbcDataAdapter
        Dim dr As OdbcDataReader
        Dim dtbl As DataTable = New DataTable

        Dim currentCount As Integer
        Dim totalCount As Integer

        selCmd.Connection = conText
        destCmd.Connection = conDest
        mWarning = False

        Dim selectedDept As String = frmMain.cboDepartments.Text
        Dim deptID As Integer = GetDepartmentID(conDest, selectedDept)

        strFields = "SELECT * "
        strTables = "FROM [C26INS.txt] "
        strWhere = " "
        strOrderBy = " "

        strSQL = strFields & strTables & strWhere & strOrderBy
        selCmd.CommandText = strSQL

        adp.SelectCommand = selCmd
        ' The query runs twice. The Fill here only supplies totalCount for progress, and the
        ' reader below does the real pass, so the count stays right only if the file does not
        ' change between the two runs.
        adp.Fill(dtbl)
        totalCount = dtbl.Rows.Count

        dr = selCmd.ExecuteReader
        Try
            ' Counting starts at zero, so the first row is shown as 0 of totalCount.
            currentCount = 0
            Do While dr.Read
                ProcessLegalRecords(dr, conDest, currentCount, totalCount)
                currentCount += 1
                ' Lets the form repaint and handle input between rows on this UI thread.
                Application.DoEvents()
            Loop
        Finally
            ' The reader is closed and the commands disposed even if a row throws. The connections
            ' themselves stay open for the caller.
            dr.Close()
            selCmd.Dispose()
            destCmd.Dispose()
        End Try
    End Sub

    Public Sub ProcessLegalRecords(dr As OdbcDataReader, conDest As SqlConnection,
                                  currentCount As Integer, totalCount As Integer)
        Dim legalValidator As New LegalTextValidator

        Dim docNum As String = getDataField(dr, sDocNumberField)
        Dim docID As Integer = GetDocID(conDest, docNum)

        ' A docID of zero or less means the document was not found, and nothing is inserted for
        ' this row.
        If docID > 0 Then
            UpdateStatus("Converting legal info for doc " & docNum, currentCount, totalCount, False)
            legalValidator.setDocID(docID)

            Dim legal1 As String = getDataField(dr, sLegal1Field)
            Dim legal2 As String = getDataField(dr, sLegal2Field)
            Dim legal3 As String = getDataField(dr, sLegal3Field)
            ' The three legal columns become one note with a line break between each. The joined
            ' text then goes through RemoveExtraSpaces.
            legalValidator.setNotes(RemoveExtraSpaces(legal1 & Environment.NewLine & legal2 & Environment.NewLine & legal3, True))

            Dim newDataRecord = legalValidator.Validate
            InsertLegal(docNum, conDest, newDataRecord)
        Else
            Dim sError As String = "No document found for " & docNum
            frmMain.WriteLogEntry(sError)
            ' The unresolved docID is logged together with the document number, under the Legals
            ' section.
            ConversionLogWriter.LogError(docID, docNum, ConversionSections.Legals, sError, Nothing, "Parent record not found")
        End If
    End Sub
#End Region

#Region "Related Docs"
    Public Sub ConvertRelatedDocs(conText As OdbcConnection, conDest As SqlConnection)
        Dim selCmd As OdbcCommand = New OdbcCommand
        Dim destCmd As SqlCommand = New SqlCommand

        Dim strSQL As String
        Dim strFields As String
        Dim strTables As String
        Dim strWhere As String
        Dim strOrderBy As String

        Dim adp As Odbc.OdbcDataAdapter = New OdbcDataAdapter
        Dim dr As OdbcDataReader
        Dim dtbl As DataTable = New DataTable

        Dim currentCount As Integer
        Dim totalCount As Integer

        selCmd.Connection = conText
        destCmd.Connection = conDest
        mWarning = False

        Dim selectedDept As String = frmMain.cboDepartments.Text
        Dim deptID As Integer = GetDepartmentID(conDest, selectedDept)

        strFields = "SELECT * "
        ' Reads the same source file as ConvertLegals, so both passes walk the same rows.
        strTables = "FROM [C26INS.txt] "
        strWhere = " "
        strOrderBy = " "

        strSQL = strFields & strTables & strWhere & strOrderBy
        selCmd.CommandText = strSQL

        adp.SelectCommand = selCmd
        adp.Fill(dtbl)
        totalCount = dtbl.Rows.Count

        dr = selCmd.ExecuteReader
        Try
            currentCount = 0
            Do While dr.Read
                ProcessRelatedRecords(dr, conDest, currentCount, totalCount)
                currentCount += 1
                Application.DoEvents()
            Loop
        Finally
            dr.Close()
            selCmd.Dispose()
            destCmd.Dispose()
        End Try
    End Sub

    Public Sub ProcessRelatedRecords(dr As OdbcDataReader, conDest As SqlConnection,
                                  currentCount As Integer, totalCount As Integer)
        ' One validator is reused for up to three references per row. Each slot calls all three
        ' setters again before Validate.
        Dim relatedDocValidator As New RelatedDocumentTextValidator

        Dim docNum As String = getDataField(dr, sDocNumberField)
        Dim docID As Integer = GetDocID(conDest, docNum)

        If docID > 0 Then
            UpdateStatus("Converting related docs info for doc " & docNum, currentCount, totalCount, False)

            Dim newBook As String
            Dim newDataRecord As ConversionStorage.Domain.RelatedDocument

            newBook = getDataField(dr, sRelatedBook1Field)
            ' A slot is skipped only when its book is empty. A page with no book is dropped, while
            ' a book with no page is still inserted.
            If Not String.IsNullOrEmpty(newBook) Then
                relatedDocValidator.setDocID(docID)
                relatedDocValidator.setRelatedBook(newBook)
                relatedDocValidator.setRelatedPage(getDataField(dr, sRelatedPage1Field))
                newDataRecord = relatedDocValidator.Validate
                InsertRelatedDoc(docNum, conDest, newDataRecord)
            End If

            newBook = getDataField(dr, sRelatedBook2Field)
            If Not String.IsNullOrEmpty(newBook) Then
                relatedDocValidator.setDocID(docID)
                relatedDocValidator.setRelatedBook(newBook)
                relatedDocValidator.setRelatedPage(getDataField(dr, sRelatedPage2Field))
                newDataRecord = relatedDocValidator.Validate
                InsertRelatedDoc(docNum, conDest, newDataRecord)
            End If

            newBook = getDataField(dr, sRelatedBook3Field)
            If Not String.IsNullOrEmpty(newBook) Then
                relatedDocValidator.setDocID(docID)
                relatedDocValidator.setRelatedBook(newBook)
                relatedDocValidator.setRelatedPage(getDataField(dr, sRelatedPage3Field))
                newDataRecord = relatedDocValidator.Validate
                InsertRelatedDoc(docNum, conDest, newDataRecord)
            End If
        Else
            Dim sError As String = "No document found for " & docNum
            frmMain.WriteLogEntry(sError)
            ' Logged under the Related section so these misses stay apart from legal-pass misses
            ' for the same document.
            ConversionLogWriter.LogError(docID, docNum, ConversionSections.Related, sError, Nothing, "Parent record not found")
        End If
    End Sub
#End Region

End Module
