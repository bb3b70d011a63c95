''' <summary>
''' Friend, so only this assembly can use it. Setters store values unchecked: nothing ties UsedTime
''' to TotalTime or UsedDayTime to DayTime, and the counts may be negative.
''' </summary>
Friend Class TVTimer
    ''' <summary>
    ''' The time counts are Short, so each holds only -32768 to 32767.
    ''' </summary>
    Dim mvarTotalTime As Short
    Dim mvarDayTime As Short
    Dim mvarUsedTime As Short
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Like the other counters, pwcount starts at 0 and accepts any Short.
    ''' </summary>
    Dim mvarpwcount As Short
    Public Property pwcount() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.pwcount
            pwcount = mvarpwcount
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.pwcount = 5
            mvarpwcount = value
        End Set
    End Property
    ''' <summary>
    ''' False until set.
    ''' </summary>
    Dim mvarNoLimit As Boolean
    Public Property NoLimit() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.NoLimit
            NoLimit = mvarNoLimit
        End Get
        Set(ByVal value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.NoLimit = 5
            mvarNoLimit = value
        End Set
    End Property


    ''' <summary>
    ''' TimeType is a bare Short; no set of allowed values is enforced here.
    ''' </summary>
    Dim mvarTimeType As Short
    Public Property TimeType() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.TimeType
            TimeType = mvarTimeType
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.TimeType = 5
            mvarTimeType = value
        End Set
    End Property

    ''' <summary>
    ''' Date.MinValue until assigned; any time-of-day part is kept as given.
    ''' </summary>
    Dim mvarDayTimerDate As Date
    Public Property DayTimerDate() As Date
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.DayTimerDate
            DayTimerDate = mvarDayTimerDate
        End Get
        Set(ByVal value As Date)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.DayTimerDate = 5
            mvarDayTimerDate = value
        End Set
    End Property

    ''' <summary>
    ''' UsedDayTime and DayTime are separate from UsedTime and TotalTime; setting one pair never
    ''' touches the other.
    ''' </summary>
    Dim mvarUsedDayTime As Short
    Public Property UsedDayTime() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UsedDayTime
            UsedDayTime = mvarUsedDayTime
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UsedDayTime = 5
            mvarUsedDayTime = value
        End Set
    End Property

    ''' <summary>
    ''' status is a bare Short with no values defined in this class.
    ''' </summary>
    Dim mvarstatus As Short
    Public Property status() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.status
            status = mvarstatus
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.status = 5
            mvarstatus = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike clsLastVR, the string fields here start as Nothing rather than empty, so callers must
    ''' check before calling Trim or similar.
    ''' </summary>
    Dim mvarUserName As String
    Public Property UserName() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UserName
            UserName = mvarUserName
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UserName = 5
            mvarUserName = value
        End Set
    End Property

    ''' <summary>
    ''' ModDev and ModHouse are stored as given, with no trimming or case change.
    ''' </summary>
    Dim mvarModDev As String
    Public Property ModDev() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.ModDev
            ModDev = mvarModDev
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.ModDev = 5
            mvarModDev = value
        End Set
    End Property

    Dim mvarModHouse As String
    Public Property ModHouse() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.ModHouse
            ModHouse = mvarModHouse
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.ModHouse = 5
            mvarModHouse = value
        End Set
    End Property

    ''' <summary>
    ''' PassDev1 to PassDev4 and PassHouse are independent strings; setting one leaves the others
    ''' unchanged, and none is checked for length or format.
    ''' </summary>
    Dim mvarPassDev4 As String
    Public Property PassDev4() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PassDev4
            PassDev4 = mvarPassDev4
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PassDev4 = 5
            mvarPassDev4 = value
        End Set
    End Property

    Dim mvarPassDev3 As String
    Public Property PassDev3() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PASSDEV3
            PassDev3 = mvarPassDev3
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PASSDEV3 = 5
            mvarPassDev3 = value
        End Set
    End Property

    Dim mvarPassDev2 As String
    Public Property PassDev2() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PASSDEV2
            PassDev2 = mvarPassDev2
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PASSDEV2 = 5
            mvarPassDev2 = value
        End Set
    End Property

    Dim mvarPassDev1 As String
    Public Property PassDev1() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PASSDEV1
            PassDev1 = mvarPassDev1
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PASSDEV1 = 5
            mvarPassDev1 = value
        End Set
    End Property

    Dim mvarPassHouse As String
    Public Property PassHouse() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PASSHOUSE
            PassHouse = mvarPassHouse
        End Get
        Set(ByVal value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PASSHOUSE = 5
            mvarPassHouse = value
        End Set
    End Property


    ''' <summary>
    ''' UsedTime, DayTime and TotalTime use fields declared at the top of the class rather than
    ''' beside each property.
    ''' </summary>
    Public Property UsedTime() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UsedTime
            UsedTime = mvarUsedTime
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UsedTime = 5
            mvarUsedTime = value
        End Set
    End Property

    Public Property DayTime() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.DayTime
            DayTime = mvarDayTime
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.DayTime = 5
            mvarDayTime = value
        End Set
    End Property

    Public Property TotalTime() As Short
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.TotalTime
            TotalTime = mvarTotalTime
        End Get
        Set(ByVal value As Short)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.TotalTime = 5
            mvarTotalTime = value
        End Set
    End Property
End Class
