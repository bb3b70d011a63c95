''' <summary>
''' Changing these GUIDs changes the COM identity seen by registered clients.
''' </summary>
<ComClass(clsLastVR.ClassId, clsLastVR.InterfaceId, clsLastVR.EventsId)> _
Public Class clsLastVR
    Public Const ClassId As String = "80345cb8-4529-4930-9969-858c7273fb56"
    Public Const InterfaceId As String = "1c63a554-18c1-4f76-9680-02580147b751"
    Public Const EventsId As String = "ea613c80-c7c7-4abc-b62f-050b2d4f4329"

    'local variable(s) to hold property value(s)
    Friend mvarRaw As String = "" 'local copy
    Friend mvarParsed As String = "" 'local copy
    Friend mvarHost As String = "" 'local copy
    Friend mvarInstance As String = "" 'local copy
    ''' <summary>
    ''' Until assigned, ID reads -1 and VRTime reads DateTime.MinValue; the strings start empty
    ''' rather than Nothing.
    ''' </summary>
    Friend mvarID As Integer = -1 'local copy
    Friend mvarTime As Date = DateTime.MinValue 'local copy

    ''' <summary>
    ''' A public parameterless constructor is required for COM creation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Raw() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Raw
            Raw = mvarRaw
        End Get
    End Property
    Public ReadOnly Property Parsed() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Parsed
            Parsed = mvarParsed
        End Get
    End Property


    Public ReadOnly Property Host() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Host
            Host = mvarHost
        End Get
    End Property


    Public ReadOnly Property Instance() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Instance
            Instance = mvarInstance
        End Get
    End Property



    Public ReadOnly Property VRTime() As Date
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.VRTime
            VRTime = mvarTime
        End Get
    End Property


    Public ReadOnly Property ID() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.ID
            ID = mvarID
        End Get
    End Property


End Class
