' Plain holder for one call log record: public, unvalidated fields, mostly strings, plus a Date, a
' Boolean InPBook and an Integer LineNum.
Namespace Classes
Public Class clsCallLog
    Public CallDateTime As Date
    Public CallFrom As String
    Public CallNumber As String
    Public NumType As String
    Public InPBook As Boolean
    Public Display As String
    Public CallDirection As String
    Public LogEntryType As String
    Public FileName As String
    Public MailBox As String
    Public Length As String
    Public Status As String
    Public Misc As String
    Public LineNum As Integer
    Public CallFromFull As String
    Public Sub New()

    End Sub
End Class
End Namespace
