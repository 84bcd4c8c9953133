Imports BraneRa.DocumentTextCleaner

''' <summary>
''' The cleaners on field lists built the way the conversion builds them.
''' </summary>
Public Class CleanerTests

    ''' <summary>
    ''' A list of fields from pairs of field and value.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As Object) As List(Of BraneRa.DirtyFieldData)
        ' Assigning to the function's own name builds the result in place; pairs are read two at a
        ' time, so an odd number of arguments would index past the end at pairs(i + 1).
        Fields = New List(Of BraneRa.DirtyFieldData)
        For i = 0 To pairs.Length - 1 Step 2
            ' Even slots are cast to Field and odd slots to String; CStr leaves Nothing as
            ' Nothing, which is how a test passes a field whose value is absent.
            Fields.Add(New BraneRa.DirtyFieldData With {.FieldName = CType(pairs(i), Field), .SingleValue = CStr(pairs(i + 1))})
        Next
    End Function

    <Fact>
    Sub DocumentsWithoutAReturnDateOrSecondAddressLineAreCleaned()
        ' Both ReturnDate and ReturnAdd2 are given as Nothing, yet the assertions expect different
        ' results: a null date but an empty string for the second address line.
        Dim doc = BraneRa.DocumentTextCleaner.Clean(Fields(Field.DocNumber, "A1", Field.ReturnDate, Nothing, Field.ReturnAdd2, Nothing))
        Assert.Null(doc.ReturnDate)
        Assert.Equal("", doc.ReturnAdd2)
    End Sub

    <Fact>
    Sub CustomersAreMatchedByFieldName()
        Dim customer = BraneRa.CustomerTextCleaner.Clean(Fields(Field.City, "AUSTIN", Field.State, "TX", Field.Zip, "78701"))
        Assert.Equal({"AUSTIN", "TX", "78701"}, {customer.City, customer.State, customer.Zip})
    End Sub

    <Fact>
    Sub LicenseResidenceIsSplitIntoStreetCityStateAndZip()
        ' The residence is one string that the cleaner must split at the spaces and comma; the
        ' next two lines check that a lone zip still lands in ResidenceZip and that a Nothing
        ' address gives an empty zip.
        Dim license = BraneRa.MarriageLicenseTextCleaner.Clean(Fields(Field.DocNumber, "M1", Field.ResidenceAddress, "123 Main St Springfield, TX 75001"))
        Assert.Equal({"M1", "123 Main St", "Springfield", "TX", "75001"},
                     {license.LicenseNumber, license.ResidenceStreet, license.ResidenceCity, license.ResidenceState, license.ResidenceZip})
        Assert.Equal("75001", BraneRa.MarriageLicenseTextCleaner.Clean(Fields(Field.ResidenceAddress, "75001")).ResidenceZip)
        Assert.Equal("", BraneRa.MarriageLicenseTextCleaner.Clean(Fields(Field.ResidenceAddress, Nothing)).ResidenceZip)
    End Sub

    <Fact>
    Sub PartyCourtTypeIsNotTakenFromRace()
        ' Race is given a value next to CourtType so that the test fails if the court type is
        ' filled from the race field.
        Dim party = BraneRa.MarriagePartyTextCleaner.Clean(Fields(Field.CourtType, "District", Field.Race, "W"))
        Assert.Equal("District", party.CourtType)
    End Sub
End Class
