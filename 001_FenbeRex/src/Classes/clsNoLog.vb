' Holds a no-log flag with its date, and one sort field's name, label and number.
Namespace Classes
Public Class clsNoLog
    Public bNoLog As Boolean
    Public dteDate As Date
End Class
Public Class clsSortFields
    Public FieldName As String
    Public FieldLabel As String
    Public FieldNumber As Short
End Class
End Namespace
