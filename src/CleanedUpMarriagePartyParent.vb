''' <summary>
''' A party's parent as MarriagePartyParentTextCleaner returns it; the cleaner sets no values yet.
''' </summary>
Public Class CleanedUpMarriagePartyParent
End Class
