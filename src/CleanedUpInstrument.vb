''' <summary>
''' An instrument type as InstrumentTextCleaner returns it.
''' </summary>
Public Class CleanedUpInstrument
    Public Property InstName As String
    Public Property InstCode As String
End Class
