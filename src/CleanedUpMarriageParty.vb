''' <summary>
''' A bride or groom as MarriagePartyTextCleaner returns it.
''' </summary>
Public Class CleanedUpMarriageParty
    ''' <summary>
    ''' PartyType holds the number the converter sends in the Type item, 2 for a bride and 1 for a
    ''' groom.
    ''' </summary>
    Public Property PartyType As Integer
    Public Property FirstName As String
    Public Property MiddleName As String
    Public Property LastName As String
    Public Property PrevLastName As String
    Public Property BirthName As String
    Public Property SSN As String
    Public Property Street As String
    Public Property City As String
    Public Property State As String
    Public Property Zip As String
    ''' <summary>
    ''' POB and State are text. The converter looks up a state id for the bride's POB and for State
    ''' only when the value is not Nothing, and uses 0 otherwise.
    ''' </summary>
    Public Property POB As String
    Public Property DOB As Date?
    Public Property DateEnded As Date?
    Public Property BirthPlace As String
    Public Property PreviousMarriageLocation As String
    Public Property PreviousEndReason As String
    Public Property County As String
    Public Property CourtType As String
    ''' <summary>
    ''' MarriageCount arrives as the source count plus one, so a party with no count column mapped
    ''' gets 1.
    ''' </summary>
    Public Property MarriageCount As Integer
    Public Property AltFirstName As String
    Public Property AltMiddleName As String
    Public Property AltLastName As String
    Public Property HasFelonyConviction As Boolean
    Public Property FelonyLocation As String
End Class
