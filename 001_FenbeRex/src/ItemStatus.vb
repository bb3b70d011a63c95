''' <summary>
''' Holds the display and control data for one status item: a label, an integer value with its
''' image, a command string, a row and column position, a free-form tag, a unique number, and
''' status-page text and visibility. Each property reads and writes its own backing field with no
''' checks or side effects. The class is exposed to COM through the three GUIDs below. Because it is
''' a MarshalByRefObject, it is reached by reference across application domain boundaries rather
''' than copied.
''' </summary>
<ComClass(ItemStatus.ClassId, ItemStatus.InterfaceId, ItemStatus.EventsId)> _
Public Class ItemStatus
    Inherits MarshalByRefObject

    ''' <summary>
    ''' These are fixed COM identities for the class, its default interface and its events
    ''' interface. Changing any of them gives the class a new COM identity, and existing COM clients
    ''' registered against the old one will no longer find it.
    ''' </summary>
    Public Const ClassId As String = "1431452E-74FF-42E7-97DD-464666D293CF"
    Public Const InterfaceId As String = "A4E57F33-E861-444A-8DC8-6B3639783E74"
    Public Const EventsId As String = "AFA9ED42-FF98-430D-B8F3-9B4ECA03451D"

    'local variable(s) to hold property value(s)
    Private mvarlabel As String 'local copy
    Private mvarircommand As String 'local copy
    Private mvarvalue As Integer 'local copy
    Private mvarimage As String 'local copy
    Private mvarir_row As Integer 'local copy
    Private mvarir_column As Integer 'local copy
    Private mvartag As String 'local copy
    Private mvarUnique As Integer 'local copy


    ''' <summary>
    ''' Items start visible on the status page. StatusText starts as an empty string, so a reader
    ''' gets "" rather than Nothing before any set.
    ''' </summary>
    Private mvarShowOnStatusPage As Boolean = True
    Private mvarStatusText As String = ""


    ''' <summary>
    ''' Unique is stored as given, and nothing here checks that it differs from other items.
    ''' </summary>
    Public Property Unique() As Integer
        Get
            Unique = mvarUnique
        End Get
        Set(ByVal value As Integer)
            mvarUnique = value
        End Set
    End Property

    Public Property tag() As String
        Get
            If IsReference(mvartag) Then
                tag = mvartag
            Else
                tag = mvartag
            End If
        End Get
        Set(ByVal value As String)
            ' Both branches store the value unchanged, so the setter behaves as a plain
            ' assignment.
            If IsReference(value) And TypeOf value Is String = False Then
                mvartag = value
            Else
                mvartag = value
            End If
        End Set
    End Property

    Public Property ir_column() As Integer
        Get
            ir_column = mvarir_column
        End Get
        Set(ByVal value As Integer)
            mvarir_column = value
        End Set
    End Property

    Public Property ir_row() As Integer
        Get
            ir_row = mvarir_row
        End Get
        Set(ByVal value As Integer)
            mvarir_row = value
        End Set
    End Property

    Public Property image() As String
        Get
            image = mvarimage
        End Get
        Set(ByVal value As String)
            mvarimage = value
        End Set
    End Property

    Public Property value() As Integer
        Get
            value = mvarvalue
        End Get
        Set(ByVal value As Integer)
            mvarvalue = value
        End Set
    End Property

    Public Property ircommand() As String
        Get
            ircommand = mvarircommand
        End Get
        Set(ByVal value As String)
            mvarircommand = value
        End Set
    End Property

    Public Property label() As String
        Get
            label = mvarlabel
        End Get
        Set(ByVal value As String)
            mvarlabel = value
        End Set
    End Property

    Public Property ShowOnStatusPage() As Boolean
        Get
            ShowOnStatusPage = mvarShowOnStatusPage
        End Get
        Set(ByVal value As Boolean)
            mvarShowOnStatusPage = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the current status string.
    ''' </summary>
    Public Property StatusText() As String
        Get
            StatusText = mvarStatusText
        End Get
        Set(ByVal value As String)
            mvarStatusText = value
        End Set
    End Property

End Class
