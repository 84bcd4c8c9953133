' Holds the fields that link a document to a related one, each set by its own setter, and copies
' them as is onto a new RelatedDocument when Validate runs. Only the sort order is checked.
Option Explicit On
Imports ConversionStorage.Domain

Public Class RelatedDocumentTextValidator
    Dim iDocID, iRelatedDocID, iSortOrder As Integer
    Dim sRelatedDocNumber, sRelatedBook, sRelatedPage As String

    Public Sub setDocID(DocID As Integer)
        iDocID = DocID
    End Sub
    Public Sub setRelatedDocID(RelatedDocID As Integer)
        iRelatedDocID = RelatedDocID
    End Sub
    Public Sub setRelatedDocNumber(RelatedDocNumber As String)
        sRelatedDocNumber = RelatedDocNumber
    End Sub
    Public Sub setRelatedBook(RelatedBook As String)
        sRelatedBook = RelatedBook
    End Sub
    Public Sub setRelatedPage(RelatedPage As String)
        sRelatedPage = RelatedPage
    End Sub

    Public Sub setSortOrder(SortOrder As Integer)
        ' Only values of 1 or more are kept; 0 or less throws ArgumentException and leaves the
        ' earlier value in place, so an unset sort order reaches Validate as 0.
        If SortOrder > 0 Then
            iSortOrder = SortOrder
        Else
            Throw New ArgumentException("SortOrder needs to be positive: " & SortOrder)
        End If
    End Sub

    Public Function Validate() As RelatedDocument

        Dim relateddocument As New RelatedDocument
        relateddocument.DocID = iDocID
        relateddocument.RelatedDocID = iRelatedDocID
        relateddocument.RelatedDocNumber = sRelatedDocNumber
        relateddocument.RelatedBook = sRelatedBook
        relateddocument.RelatedPage = sRelatedPage
        relateddocument.SortOrder = iSortOrder


        Return relateddocument


    End Function

End Class
