Namespace Classes
''' <summary>
''' These GUIDs fix the COM identity of the class, its interface and its events; changing them
''' breaks clients registered against the old values.
''' </summary>
<ComClass(clsPair.ClassId, clsPair.InterfaceId, clsPair.EventsId)> _
Public Class clsPair
    Public Const ClassId As String = "9EA7A5EF-DC73-423B-895E-6D4DDB0DA89A"
    Public Const InterfaceId As String = "68966E86-E340-43C0-8E2A-8290F93E43B6"
    Public Const EventsId As String = "E7C1F9FD-9937-48DF-898A-E83593769A22"

    'local variable(s) to hold property value(s)
    Private mvarName As String 'local copy
    Private mvarValue As String 'local copy

    ''' <summary>
    ''' COM creation needs this public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Name() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Name
            Name = mvarName
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Name = 5
            mvarName = vData
        End Set
    End Property

    Public Property Value() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Value
            Value = mvarValue
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Value = 5
            mvarValue = vData
        End Set
    End Property
End Class
End Namespace
