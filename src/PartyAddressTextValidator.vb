' Collects a party's address parts through separate setters, then copies them unchanged onto a new
' PartyAddress when Validate is called. Values persist between calls, so one instance can be
' reused by calling only the setters whose values change.
Option Explicit On
Imports ConversionStorage.Domain

Public Class PartyAddressTextValidator
    Dim iPartyID As Integer
    Dim sAddress1, sAddress2, sCity, sState, sZip As String
    Public Enum Type
        PartyID
        Address1
        Address2
        City
        State
        Zip
    End Enum
    Public Sub setPartyID(PartyID As Integer)
        iPartyID = PartyID
    End Sub
    Public Sub setAddress1(Address1 As String)
        sAddress1 = Address1
    End Sub
    Public Sub setAddress2(Address2 As String)
        sAddress2 = Address2
    End Sub
    Public Sub setCity(City As String)
        sCity = City
    End Sub
    Public Sub setState(State As String)
        sState = State
    End Sub
    Public Sub setZip(Zip As String)
        sZip = Zip
    End Sub
    ''' <summary>
    ''' No check or trimming is applied here; a setter that was never called leaves its property as
    ''' Nothing, or 0 for PartyID.
    ''' </summary>
    Public Function Validate(docID As Integer, docNum As String) As PartyAddress
        Dim partyaddress As New PartyAddress

        partyaddress.PartyID = iPartyID
        partyaddress.Address1 = sAddress1
        partyaddress.Address2 = sAddress2
        partyaddress.City = sCity
        partyaddress.State = sState
        partyaddress.Zip = sZip

        Return partyaddress
    End Function

End Class
