' Bundles an event with a reason, reference time, host and voice command.
Namespace Classes
Public Class HandleTimeEventQ
    Public ev As EventClass
    Public Reason As String
    Public ref_time As Date
    Public host As String
    Public voice_command As String
End Class
End Namespace
