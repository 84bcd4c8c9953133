''' <summary>
''' A marriage license as MarriageLicenseTextCleaner returns it.
''' </summary>
Public Class CleanedUpMarriageLicense
    Public Property LicenseNumber As String
    ''' <summary>
    ''' The four dates are nullable, so a missing date stays Nothing. The converter stores
    ''' ApplicationDate, MarriageDate and RecordedDate from here, but gives IssueDate a fixed value
    ''' instead.
    ''' </summary>
    Public Property ApplicationDate As Date?
    Public Property MarriageDate As Date?
    Public Property IssueDate As Date?
    Public Property RecordedDate As Date?
    Public Property CeremonyType As String
    Public Property AreApplicantsRelated As Boolean
    Public Property HowRelated As String
    Public Property ResidenceStreet As String
    Public Property ResidenceCity As String
    ''' <summary>
    ''' ResidenceState is text, and the converter turns it into a state id through GetStateID.
    ''' </summary>
    Public Property ResidenceState As String
    Public Property ResidenceZip As String
End Class
