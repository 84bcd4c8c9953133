' Gathers legal-description values through setter calls, then Validate checks them and returns a
' ConversionStorage.Domain.Legal built from them. The Lot and Sec setters normalize their input as
' it arrives, while the other setters store it as given. Validate needs DocID set first, then pads
' or flags Sec and appends a line to Notes for each Sec, Block or Lot value that fails its check,
' leaving the flagged values in place.
Imports ConversionStorage
Imports ConversionStorage.Domain

Public Class LegalTextValidator
    ''' <summary>
    ''' Validate throws while this is zero, including when it was explicitly set to 0.
    ''' </summary>
    Private iDocID As Integer = 0
    Private iAbstractNumber As Integer = 0
    Private sBlock As String = String.Empty
    Private iCityID As Integer = 0
    Private sCustom1 As String = String.Empty
    Private sCustom2 As String = String.Empty
    Private sCustom3 As String = String.Empty
    Private sLegal As String = String.Empty
    Private lLegalCompare As Long = 0
    Private iLegalSort As Integer = 0
    Private sLot As String = String.Empty
    Private sNotes As String = String.Empty
    Private iPage As Integer = 0
    Private sRge As String = String.Empty
    Private sSec As String = String.Empty
    Private iSubdivisionID As Integer = 0
    Private sSurveyName As String = String.Empty
    Private sTwp As String = String.Empty

    Public Sub setDocID(ByVal DocID As Integer)
        iDocID = DocID
    End Sub

    Public Sub setAbstractNumber(ByVal AbstractNumber As Integer)
        iAbstractNumber = AbstractNumber
    End Sub

    Public Sub setBlock(ByVal Block As String)
        sBlock = Block
    End Sub

    Public Sub setCityID(ByVal CityID As Integer)
        iCityID = CityID
    End Sub

    Public Sub setCustom1(ByVal Custom1 As String)
        sCustom1 = Custom1
    End Sub

    Public Sub setCustom2(ByVal Custom2 As String)
        sCustom2 = Custom2
    End Sub

    Public Sub setCustom3(ByVal Custom3 As String)
        sCustom3 = Custom3
    End Sub

    Public Sub setLegal(ByVal Legal As String)
        sLegal = Legal
    End Sub

    Public Sub setLegalCompare(ByVal LegalCompare As Long)
        lLegalCompare = LegalCompare
    End Sub

    Public Sub setLegalSort(ByVal LegalSort As Integer)
        iLegalSort = LegalSort
    End Sub

    Public Sub setLot(ByVal Lot As String)
        ' Passing Nothing throws at the Trim call. An ampersand becomes a comma, so "1 & 2" is
        ' stored as "1 , 2", which Validate then flags for its comma.
        sLot = Lot
        sLot = sLot.Trim()
        sLot = Replace(sLot, "&", ",")
        sLot = Replace(sLot, "*", "")
    End Sub

    Public Sub setNotes(ByVal Notes As String)
        sNotes = Notes
    End Sub

    Public Sub setPage(ByVal Page As Integer)
        iPage = Page
    End Sub

    Public Sub setRge(ByVal Rge As String)
        sRge = Rge
    End Sub

    Public Sub setSec(ByVal Sec As String)
        ' This uses the same normalization as setLot, so "3*" is stored as "3", which Validate
        ' later pads to "03".
        sSec = Sec
        sSec = sSec.Trim() ' trims leading and trailing whitespace   
        sSec = Replace(sSec, "&", ",")
        sSec = Replace(sSec, "*", "")
    End Sub

    Public Sub setSubdivisionID(ByVal SubdivisionID As Integer)
        iSubdivisionID = SubdivisionID
    End Sub

    Public Sub setSurveyName(ByVal SurveyName As String)
        sSurveyName = SurveyName
    End Sub

    Public Sub setTwp(ByVal Twp As String)
        sTwp = Twp
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Legal
        If (iDocID = 0) Then
            Throw New ArgumentException("DocID needs to be set!")
        End If

        Dim iLegalValidationsFired As Integer = 0

        ' A Sec longer than two characters fails only if it is not numeric, so "123" passes while
        ' "12A" is flagged, and a two-character value such as "AB" is never flagged.
        If ((sSec.Length > 2) AndAlso (Not IsNumeric(sSec))) Then
            iLegalValidationsFired = iLegalValidationsFired + 1
        End If

        ' deal with invalid Sec
        If (iLegalValidationsFired > 0) Then
            ' Notes are joined with a newline only when earlier text exists. Validate changes
            ' sNotes and sSec in place, so calling it again appends the same flags a second time.
            If (Not String.IsNullOrEmpty(sNotes)) Then
                sNotes &= Environment.NewLine & "Section " & sSec
            Else
                sNotes &= "Section " & sSec
            End If
        Else
            ' add leading zero if needed...
            If (sSec.Length = 1) Then
                ' A one-character Sec such as "7" becomes "07", and an empty Sec stays empty.
                sSec = "0" & sSec
            End If
        End If

        ' deal with oversized Block...
        If ((sBlock.Length > 3) Or sBlock.Contains(",") Or sBlock.Contains("&")) Then
            If (Not String.IsNullOrEmpty(sNotes)) Then
                sNotes &= Environment.NewLine & "Block " & sBlock
            Else
                sNotes &= "Block " & sBlock
            End If
        End If

        ' deal with oversized Lot...
        If (sLot.Length > 10 Or sLot.Contains(",") Or sLot.Contains("&") Or sLot.Contains("-")) Then
            If (Not String.IsNullOrEmpty(sNotes)) Then
                sNotes &= Environment.NewLine & "Lot " & sLot
            Else
                sNotes &= "Lot " & sLot
            End If
        End If

        Return New Legal With {.DocID = iDocID, .AbstractNumber = iAbstractNumber, .Block = sBlock, .CityID = iCityID, .Custom1 = sCustom1,
                               .Custom2 = sCustom2, .Custom3 = sCustom3, .LegalCompare = lLegalCompare, .LegalSort = iLegalSort,
                               .Lot = sLot, .Notes = sNotes, .Page = iPage, .Rge = sRge, .Sec = sSec, .SubdivisionID = iSubdivisionID, .SurveyName = sSurveyName, .Twp = sTwp}
    End Function
End Class
