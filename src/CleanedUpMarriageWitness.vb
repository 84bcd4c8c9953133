''' <summary>
''' A witness as MarriageWitnessTextCleaner returns it; the cleaner sets no values yet.
''' </summary>
Public Class CleanedUpMarriageWitness
End Class
