' Gathers one party's fields through setters and builds a Party in Validate. A name that is too
' long is shortened, and each shortening is written straight to the conversion log rather than
' queued.
Option Explicit On
Imports ConversionStorage.Domain

Public Class PartyTextValidator
    Dim iDocNumber As Integer
    Dim sPartyName As String
    Dim tPartyType As Type
    Dim iSortOrder As Integer

    Public Enum Type
        Grantor = 0
        Grantee = 1
    End Enum
    Public Sub setDocNumber(DocID As Integer)
        iDocNumber = DocID
    End Sub
    Public Sub setPartyName(PartyName As String)
        sPartyName = PartyName
    End Sub
    Public Sub setPartyType(PartyType As Type)
        tPartyType = PartyType
    End Sub
    Public Sub setSortOrder(SortOrder As Integer)
        ' Zero or negative values throw, so 0 gives the message SortOrder needs to be positive: 0;
        ' if this is never called, SortOrder stays 0.
        If SortOrder > 0 Then
            iSortOrder = SortOrder
        Else
            Throw New ArgumentException("SortOrder needs to be positive: " & SortOrder)
        End If
    End Sub

    Public Function Validate() As Party

        Dim message As String
        Dim original As String
        Dim truncated As String
        ' setPartyName must run first, since a Nothing name fails on Length. A 75-character name
        ' keeps its first 70 characters, and the log stores the cut name as the new value and the
        ' full name as the original.
        If sPartyName.Length > 70 Then
            original = sPartyName
            truncated = original.Substring(0, 70)
            message = "Truncating party name"
            ConversionLogWriter.LogError(iDocNumber,
                                         String.Empty,
                                         GlobalMethods.ConversionSections.Parties,
                                         message,
                                         truncated,
                                         original,
                                         "Truncation")
            sPartyName = truncated
        End If
        Dim party As New Party
        party.DocumentID = iDocNumber
        party.PartyName = sPartyName
        ' Stored values are one higher than the enum: Grantor 0 becomes 1 and Grantee 1 becomes 2.
        party.PartyType = tPartyType + 1
        party.SortOrder = iSortOrder

        Return party

    End Function

End Class
