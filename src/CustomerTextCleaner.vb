''' <summary>
''' Builds a CleanedUpCustomer from a list of name/value field records by copying each recognised
''' field's SingleValue onto the customer after cutting it to a fixed maximum length. Fields are
''' handled in list order, so a repeated field name overwrites the earlier value, and names that
''' match no case leave the customer untouched. Each cut is reported through frmMain.WriteLogEntry,
''' and every message except the name's own is prefixed with whatever CustName holds at that moment.
''' </summary>
Public Class CustomerTextCleaner
    ''' <summary>
    ''' Returns a new customer even for an empty list, with its properties left at whatever
    ''' CleanedUpCustomer gives them by default. Every field that reaches a truncation check reads
    ''' SingleValue's Length, so that value must not be Nothing for those fields.
    ''' </summary>
    Public Shared Function Clean(ByVal dirtyFields As List(Of DirtyFieldData)) As CleanedUpCustomer
        Dim CleanCustomer As New CleanedUpCustomer

        For Each dirtyField As DirtyFieldData In dirtyFields
            Dim CleanName As String
            Dim CleanAddress1 As String
            Dim CleanAddress2 As String
            Dim CleanCity As String
            Dim CleanState As String
            Dim CleanZip As String
            Dim CleanPhone As String
            Dim CleanFax As String
            Dim CleanEmail As String
            Dim CleanExternalID As String

            ' Matches on the string form of FieldName, so each Case string must equal the field
            ' name exactly as ToString renders it.
            Select Case dirtyField.FieldName.ToString()

                Case "CustomerName"
                    CleanName = dirtyField.SingleValue
                    ' A name over 50 characters keeps only its first 50, and the log entry shows
                    ' the full original name.
                    If CleanName.Length > 50 Then
                        frmMain.WriteLogEntry("Truncating customer " + CleanName)
                        CleanName = CleanName.Substring(0, 50)
                    End If
                    CleanCustomer.CustName = CleanName

                Case "Address1"
                    CleanAddress1 = dirtyField.SingleValue
                    If CleanAddress1.Length > 50 Then
                        ' The log prefix uses CustName as set so far, so it names the customer
                        ' only when the CustomerName field came before this one in the list.
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating address1 " + CleanAddress1)
                        CleanAddress1 = CleanAddress1.Substring(0, 50)
                    End If
                    CleanCustomer.Address1 = CleanAddress1

                Case "Address2"
                    CleanAddress2 = dirtyField.SingleValue
                    If CleanAddress2.Length > 50 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating address2 " + CleanAddress2)
                        CleanAddress2 = CleanAddress2.Substring(0, 50)
                    End If
                    CleanCustomer.Address2 = CleanAddress2

                Case "City"
                    CleanCity = dirtyField.SingleValue
                    If CleanCity.Length > 50 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating city " + CleanCity)
                        CleanCity = CleanCity.Substring(0, 50)
                    End If
                    CleanCustomer.City = CleanCity

                Case "State"
                    CleanState = dirtyField.SingleValue
                    ' State keeps only two characters, so a value such as Texas is stored as Te.
                    If CleanState.Length > 2 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating state " + CleanState)
                        CleanState = CleanState.Substring(0, 2)
                    End If
                    CleanCustomer.State = CleanState

                Case "Zip"
                    CleanZip = dirtyField.SingleValue
                    ' Zip keeps ten characters, which fits a 5+4 code with its hyphen; an
                    ' 11-character value such as 12345-67890 becomes 12345-6789.
                    If CleanZip.Length > 10 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncting zip " + CleanZip)
                        CleanZip = CleanZip.Substring(0, 10)
                    End If
                    CleanCustomer.Zip = CleanZip

                Case "Phone"
                    CleanPhone = dirtyField.SingleValue
                    If CleanPhone.Length > 50 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating phone number " + CleanPhone)
                        CleanPhone = CleanPhone.Substring(0, 50)
                    End If
                    CleanCustomer.Phone = CleanPhone

                Case "Fax"
                    CleanFax = dirtyField.SingleValue
                    If CleanFax.Length > 50 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating fax " + CleanFax)
                        CleanFax = CleanFax.Substring(0, 50)
                    End If
                    CleanCustomer.Fax = CleanFax

                Case "Email"
                    CleanEmail = dirtyField.SingleValue
                    If CleanEmail.Length > 50 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating e-mail " + CleanEmail)
                        CleanEmail = CleanEmail.Substring(0, 50)
                    End If
                    CleanCustomer.Email = CleanEmail

                Case "Credit"

                Case "Debit"

                Case "Limit"

                Case "Active"

                Case "AccountType"

                Case "PrintReturnLabels"

                Case "ExternalID"
                    CleanExternalID = dirtyField.SingleValue
                    ' ExternalID is capped at 20 characters, a tighter limit than the 50 used for
                    ' most text fields here.
                    If CleanExternalID.Length > 20 Then
                        frmMain.WriteLogEntry(CleanCustomer.CustName + "> truncating ExternalID " + CleanExternalID)
                        CleanExternalID = CleanExternalID.Substring(0, 20)
                    End If
                    CleanCustomer.ExternalID = CleanExternalID
                Case "Contact"

                Case "Notes"

            End Select

        Next
        Return CleanCustomer

    End Function

End Class
