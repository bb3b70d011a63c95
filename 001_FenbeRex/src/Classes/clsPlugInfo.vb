' Plain holder of details about one plugin file as public fields; only HSCOMPort has an explicit
' default, False.
Namespace Classes
Public Class clsPlugInfo
    Public FileName As String
    Public PluginName As String
    Public Capabilities As Integer
    Public RegistrationLevel As Short
    Public RegistrationStatus As String
    Public PlugVersion As String
    Public PluginIsCOM As Boolean
    Public PluginIsEXE As Boolean
    Public ProgID As String
    Public HSCOMPort As Boolean = False
    Public Sub New()

    End Sub

End Class
End Namespace
