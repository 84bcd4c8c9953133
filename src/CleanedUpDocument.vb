''' <summary>
''' A document as DocumentTextCleaner returns it, ready for GlobalMethods.InsertDocument.
''' Dates that may stay unset are Nullable.
''' </summary>
Public Class CleanedUpDocument
    Public Property InstrumentCode As String
    Public Property InstrumentName As String
    ''' <summary>
    ''' Consideration is a Decimal, so amounts keep exact cents without binary rounding, and it
    ''' reads 0 when the cleaner never sets it.
    ''' </summary>
    Public Property Consideration As Decimal
    Public Property UserID As Integer
    Public Property CustID As Integer
    ''' <summary>
    ''' CreateDateTime and RecordDateTime are plain Date values, so an unset one holds
    ''' Date.MinValue, midnight on 1/1/0001, not Nothing.
    ''' </summary>
    Public Property CreateDateTime As Date
    ''' <summary>
    ''' The nullable dates stay Nothing until set, and HasValue tells an absent date apart from a
    ''' real one.
    ''' </summary>
    Public Property LastModDateTime As Date?
    Public Property ReturnDate As Date?
    Public Property ValidatedDate As Date?
    Public Property DeptID As Integer
    Public Property DocDate As Date?
    Public Property DocNumber As String
    Public Property EVendorID As Integer
    Public Property FileNumber As String
    Public Property LastModID As Integer
    Public Property Notes As String
    Public Property Pages As Integer
    ''' <summary>
    ''' Paid defaults to False and the Integer ids default to 0 when the cleaner leaves them unset.
    ''' </summary>
    Public Property Paid As Boolean
    Public Property RecordDateTime As Date
    Public Property ReceiptID As Integer
    Public Property ReceivedFrom As String
    Public Property ReleasedBy As String
    Public Property ReturnTo As String
    Public Property ReturnAdd1 As String
    Public Property ReturnAdd2 As String
    Public Property ReturnCity As String
    Public Property ReturnState As String
    Public Property ReturnZip As String
    Public Property TitleNumber As String
    Public Property UCCDesc As String
End Class
