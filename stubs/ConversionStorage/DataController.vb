' Stand-in for the maker's ConversionStorage library, which no registry serves: each store call
' is a parameterized INSERT through System.Data.SqlClient into the destination table that
' BraneRa's own queries name. Failures propagate to the caller.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain

Namespace DataController

    Public Module Connection
        Friend ConnectionString As String

        ''' <summary>
        ''' Builds the program's own SqlClient form for the destination and keeps it for the
        ''' store calls.
        ''' </summary>
        Public Function CreateConnectionString(server As String, database As String) As String
            ConnectionString = "Data Source=" & server & ";Initial Catalog=" & database & ";Integrated Security=SSPI;"
            Return ConnectionString
        End Function

        ''' <summary>
        ''' Inserts one row; columnsAndValues holds column names each followed by its value, and
        ''' Nothing is stored as NULL.
        ''' </summary>
        Friend Sub Insert(table As String, ParamArray columnsAndValues() As Object)
            Using con As New SqlConnection(ConnectionString), cmd As New SqlCommand()
                Dim columns As New List(Of String)
                Dim names As New List(Of String)
                For i = 0 To columnsAndValues.Length - 1 Step 2
                    Dim name = "@p" & (i \ 2)
                    columns.Add("[" & CStr(columnsAndValues(i)) & "]")
                    names.Add(name)
                    cmd.Parameters.AddWithValue(name, If(columnsAndValues(i + 1), DBNull.Value))
                Next
                cmd.CommandText = "INSERT INTO [" & table & "] (" & String.Join(", ", columns) & ") VALUES (" & String.Join(", ", names) & ")"
                cmd.Connection = con
                con.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Module

    Public Class Documents
        Public Shared Sub StoreDocument(d As Document)
            Insert("Documents", "DocNumber", d.DocNum, "RecordDateTime", d.RecDateTime, "DocDate", d.DocDate,
                   "DepartmentID", d.DeptID, "Consideration", d.Consideration, "Notes", d.Notes,
                   "CreatorID", d.CreatorID, "DateCreated", d.DateCreated, "DateModified", d.DateModified,
                   "DateReturned", d.DateReturned, "DateValidated", d.DateValidated, "Pages", d.Pages,
                   "CustomerID", d.CustID, "UCCDesc", d.UCCDesc, "ReturnTo", d.ReturnTo,
                   "ReturnAddress1", d.ReturnAddress1, "ReturnAddress2", d.ReturnAddress2,
                   "ReturnCity", d.ReturnCity, "ReturnState", d.ReturnState, "ReturnZip", d.ReturnZip,
                   "FileNumber", d.FileNumber, "OldDocNumber", d.OldDocNumber, "Paid", d.Paid,
                   "eVendorID", d.eVendorID, "ReceivedFrom", d.ReceivedFrom, "TitleNumber", d.TitleNumber,
                   "ReleasedBy", d.ReleasedBy, "ReceiptID", d.ReceiptID, "LastModID", d.LastModID)
        End Sub
    End Class

    Public Class Instruments
        Public Shared Sub StoreInstrument(i As Instrument)
            Insert("Instruments", "Name", i.Name, "Code", i.Code, "BookTypeID", i.BookTypeID,
                   "FeeStructureID", i.FeeStructureID, "Party1", i.Party1, "Party2", i.Party2)
        End Sub
    End Class

    Public Class DocumentInstruments
        Public Shared Sub StoreDocumentInstrument(d As DocumentInstrument)
            Insert("DocInstruments", "DocID", d.DocumentId, "InstrumentID", d.InstrumentId, "Book", d.Book, "Page", d.Page)
        End Sub
    End Class

    Public Class receipt
        Public Shared Sub StoreReceipt(r As Domain.Receipt)
            Insert("Receipts", "ReceiptNumber", r.ReceiptNumber, "ReceiptDateTime", r.ReceiptDateTime, "Memo", r.Memo,
                   "CustomerID", r.CustomeriD, "CustomerName", r.CustomerName, "Amount", r.Amount)
        End Sub
    End Class

    Public Class receiptitem
        Public Shared Sub StoreReceiptItem(r As Domain.ReceiptItem)
            Insert("ReceiptItems", "ReceiptID", r.ReceiptID, "DocID", r.DocID, "InstrumentID", r.InstrumentID, "ChargeTotal", r.ChargeTotal)
        End Sub
    End Class

    Public Class transaction
        Public Shared Sub StoreTransactions(transactions As List(Of Domain.Transaction))
            For Each t In transactions
                Insert("Transactions", "ReceiptID", t.ReceiptID, "ReceiptItemID", t.ReceiptItemID, "DocID", t.DocID,
                       "AccountID", t.AccountID, "Amount", t.Amount, "PaymentType", t.PaymentType)
            Next
        End Sub
    End Class

    Public Class EventLogProvider
        Public Shared Sub StoreEventLogs(logs As List(Of EventLog))
            For Each e In logs
                Insert("EventLogs", "Title", e.Title, "Details", e.Details, "ItemType", e.ItemType,
                       "EventDateTime", e.EventDateTime, "UserID", e.UserID, "ItemID", e.ItemID, "WorkStation", e.WorkStation)
            Next
        End Sub
    End Class

    Public Class ConversionLogProvider
        Public Shared Sub StoreConversionLog(l As ConversionLog)
            Insert("ConversionLog", "DocNumber", l.DocNumber, "ConversionSection", l.ConversionSection, "Type", l.Type,
                   "EventTime", Date.Now, "Comment", l.Comment, "OriginalValue", l.OriginalValue, "NewValue", l.NewValue,
                   "Exception", l.Exception, "InnerException", l.InnerException, "DocID", l.DocID)
        End Sub

        Public Shared Sub StoreConversionLogs(logs As List(Of ConversionLog))
            For Each l In logs
                StoreConversionLog(l)
            Next
        End Sub
    End Class

    Public Class Parties
        Public Shared Sub StoreParty(p As Party)
            Insert("Parties", "DocID", p.DocumentID, "PartyName", p.PartyName, "PartyType", p.PartyType, "SortOrder", p.SortOrder)
        End Sub
    End Class

    Public Class PartyAddresses
        Public Shared Sub StorePartyAddress(a As PartyAddress)
            Insert("PartyAddresses", "PartyID", a.PartyID, "Address1", a.Address1, "Address2", a.Address2,
                   "City", a.City, "State", a.State, "Zip", a.Zip)
        End Sub
    End Class

    Public Class legals
        Public Shared Sub StoreLegal(l As Legal)
            Insert("Legals", "DocID", l.DocID, "AbstractNumber", l.AbstractNumber, "Block", l.Block, "CityID", l.CityID,
                   "Custom1", l.Custom1, "Custom2", l.Custom2, "Custom3", l.Custom3, "LegalCompare", l.LegalCompare,
                   "LegalSort", l.LegalSort, "Lot", l.Lot, "Notes", l.Notes, "Page", l.Page, "Rge", l.Rge, "Sec", l.Sec,
                   "SubdivisionID", l.SubdivisionID, "SurveyName", l.SurveyName, "Twp", l.Twp)
        End Sub
    End Class

    Public Class relatedDocs
        Public Shared Sub StoreRelatedDoc(r As RelatedDocument)
            Insert("RelatedDocs", "DocID", r.DocID, "RelatedDocID", r.RelatedDocID, "RelatedDocNumber", r.RelatedDocNumber,
                   "RelatedBook", r.RelatedBook, "RelatedPage", r.RelatedPage, "SortOrder", r.SortOrder)
        End Sub
    End Class

    Public Class Images
        Public Shared Sub StoreImage(i As Image)
            Insert("Images", "DocID", i.DocID, "FileName", i.FileName, "PageNumber", i.PageNumber, "RelativePath", i.RelativePath)
        End Sub
    End Class

    Public Class MarriageLicense
        Public Shared Sub StoreLicenses(licenses As List(Of Domain.MarriageLicense))
            For Each m In licenses
                Insert("MarriageLicenses", "DocID", m.DocID, "ReceiptID", m.ReceiptID, "LicenseNumber", m.LicenseNumber,
                       "IssuedBy", m.IssuedBy, "IssueDate", m.IssueDate, "ApplicationDate", m.ApplicationDate,
                       "IssuedByCounty", m.IssuedByCounty, "IssuedByTitle", m.IssuedByTitle, "CeremonyCounty", m.CeremonyCounty,
                       "CeremonyCity", m.CeremonyCity, "CeremonyState", m.CeremonyState, "CeremonyType", m.CeremonyType,
                       "RecordedDocID", m.RecordedDocID, "AreApplicantsRelated", m.AreApplicantsRelated, "HowRelated", m.HowRelated,
                       "MarriageLocation", m.MarriageLocation, "RecordedByTitle", m.RecordeByTitle, "MarriageDate", m.MarriageDate,
                       "ResidenceStreet", m.ResidenceStreet, "ResidenceCity", m.ResidenceCity, "ResidenceState", m.ResidenceState,
                       "ResidenceZip", m.ResidenceZip, "RecordedDate", m.RecordedDate)
            Next
        End Sub
    End Class

    Public Class MarriageParty
        Public Shared Sub StoreMarriageParties(parties As List(Of Domain.MarriageParty))
            For Each p In parties
                Insert("MarriageParties", "LicenseID", p.LicenseID, "Type", p.Type, "LastName", p.LastName,
                       "FirstName", p.FirstName, "MiddleName", p.MiddleName, "MarriageCount", p.MarrigeCount,
                       "CourtType", p.CourtType, "ProofTypeID", p.ProofTypeID, "ResidenceCounty", p.ResidenceCounty,
                       "BirthPlace", p.BirthPlace, "DOB", p.DOB, "POB", p.POB, "RaceID", p.RaceID, "DateEnded", p.DateEnded,
                       "EndReasonID", p.EndReasonID, "MaidenName", p.MaidenName, "MaritalStatus", p.MaritalStatus,
                       "ProofDescription", p.ProofDescription, "MaritalStatusID", p.MaritalStatusID, "SSN", p.SSN,
                       "PreviousMarriageLocation", p.PreviousMarriageLocation, "FatherBirthLocation", p.FatherBirthLocation,
                       "FatherName", p.FatherName, "FatherPOB", p.FatherPOB, "MotherBirthLocation", p.MotherBirthLocation,
                       "MotherName", p.MotherName, "MotherPOB", p.MotherPOB, "Street", p.Street, "City", p.City,
                       "State", p.State, "Zip", p.Zip, "AltCity", p.AltCity, "AltCounty", p.AltCounty, "BirthName", p.BirthName,
                       "AltFirstName", p.AltFirstName, "AltMiddleName", p.AltMiddleName, "AltLastName", p.AltLastName,
                       "FelonyLocation", p.FelonyLocation, "HasFelonyConviction", p.HasFelonyConviction)
            Next
        End Sub
    End Class
End Namespace
