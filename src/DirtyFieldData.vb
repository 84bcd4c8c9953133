''' <summary>
''' Carries one field waiting to be cleaned: its name, a data type, and its text as either a single
''' value or a list of values. The text cleaners read FieldName and SingleValue.
''' </summary>
Public Class DirtyFieldData

    Private _fieldName As String
    Private _dataType As ConvertedDataType

    ''' <summary>
    ''' Starts as an empty list, so Values is never Nothing unless a caller assigns Nothing through
    ''' the setter.
    ''' </summary>
    Private _values As New List(Of String)

    Private _value As String


    Public Property FieldName() As DocumentTextCleaner.Field
        Get
            Return _fieldName

        End Get
        Set(ByVal value As DocumentTextCleaner.Field)
            _fieldName = value

        End Set
    End Property

    Public Property DataType() As ConvertedDataType
        Get
            Return _dataType
        End Get
        Set(ByVal value As ConvertedDataType)
            _dataType = value
        End Set
    End Property


    Public Property SingleValue() As String
        Get
            Return _value
        End Get
        Set(ByVal singleValue As String)
            _value = singleValue
        End Set
    End Property

    Public Property Values() As List(Of String)
        Get
            Return _values
        End Get
        Set(ByVal value As List(Of String))
            _values = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a one-letter type code to ConvertedDataType without storing it, so the caller must
    ''' assign the result to DataType. Any unrecognised code falls back to String.
    ''' </summary>
    Public Function ConvertDataType(ByVal dataType As String) As ConvertedDataType
        Select Case dataType
            Case "s"
                Return ConvertedDataType.String
            Case "n"
                Return ConvertedDataType.Numeric
            Case "d"
                Return ConvertedDataType.Date
            Case "x"
                Return ConvertedDataType.Null
            Case Else
                Return ConvertedDataType.String
        End Select
    End Function
End Class
