''' <summary>
''' Defines an empty class with no members or behaviour.
''' </summary>
Public Class DocumentXmlCleaner

End Class
