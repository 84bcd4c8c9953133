''' <summary>
''' A receipt as ReceiptTextCleaner returns it; the cleaner sets no values yet.
''' </summary>
Public Class CleanedUpReceipt
End Class
