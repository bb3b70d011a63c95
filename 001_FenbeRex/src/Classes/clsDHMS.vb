' Plain holder of day, hour, minute and second counts as Short fields.
Namespace Classes
Public Class clsDHMS
    Public iDays As Short
    Public iHours As Short
    Public iMinutes As Short
    Public iSeconds As Short

    Public Sub New()

    End Sub

End Class
End Namespace
