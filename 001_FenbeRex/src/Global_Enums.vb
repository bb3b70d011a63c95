''' <summary>
''' Collects the shared constants, enumerations and plain data holders used across the program, in a
''' Module so callers reach them without qualification. Most enums code the kinds of triggers,
''' conditions, device commands, Z-Wave actions, save requests and list requests; their numeric
''' values matter wherever they are stored or exchanged, so many are set explicitly rather than by
''' position. HSDAY, dvMISC and HSEvent are bit sets that are combined with Or and tested with And.
''' SYSTEMTIME, SECURITY_ATTRIBUTES, TIME_ZONE_INFORMATION and VS_FIXEDFILEINFO follow the field
''' order of the Win32 structures of those names. The only method, TIME_ZONE_INFORMATION.Initialize,
''' must run before that structure's name buffers are used.
''' </summary>
Module Global_Enums
    ''' <summary>
    ''' Equals CONDITION_TYPE.TYPE_DAY_OF_WEEK: that enum counts up from TYPE_TIME = 0, so its tenth
    ''' and last member is 9, and the two agree only while no member is added there.
    ''' </summary>
    Public Const LAST_CONDITION_TYPE As Integer = 9

    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure

    ''' <summary>
    ''' Eight 16-bit fields in Win32 SYSTEMTIME order; a VB structure is laid out sequentially by
    ''' default, so the field order fixes the layout.
    ''' </summary>
    Public Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    Public Structure TIME_ZONE_INFORMATION
        Dim bias As Int32
        
        ''' <summary>
        ''' VBFixedArray(63) means bounds 0 to 63, 64 bytes, but it only declares the size; the
        ''' array stays Nothing until Initialize runs.
        ''' </summary>
        <VBFixedArray(63)> Dim StandardName() As Byte
        Dim StandardDate As SYSTEMTIME
        Dim StandardBias As Int32

        <VBFixedArray(63)> Dim DaylightName() As Byte
        Dim DaylightDate As SYSTEMTIME
        Dim DaylightBias As Int32

        ''' <summary>
        ''' Allocates both name buffers at 64 bytes each. A new or default instance leaves them
        ''' Nothing, so call this before reading or writing the names.
        ''' </summary>
        Public Sub Initialize()
            ReDim StandardName(63)
            ReDim DaylightName(63)
        End Sub
    End Structure

    ''' <summary>
    ''' Values follow position, from TYPE_TIME = 0 to TYPE_MANUAL_WCOND = 14, so inserting a member
    ''' shifts every later value.
    ''' </summary>
    Public Enum TRIGGER_TYPE
        TYPE_TIME
        TYPE_SUNRISE
        TYPE_SUNSET
        TYPE_X10
        TYPE_CONDITION
        TYPE_POP_MAIL
        TYPE_RECURRING
        TYPE_MANUAL
        TYPE_IRMATCH
        TYPE_SECURITY
        TYPE_PHONE
        TYPE_STATUS_CHANGE
        TYPE_VALUE_CHANGE
        TYPE_PLUGIN
        TYPE_MANUAL_WCOND
    End Enum

    Public Enum CONDITION_TYPE
        TYPE_TIME
        TYPE_DEVICE
        TYPE_PLUGIN
        TYPE_DATE
        TYPE_D_W_LEFT
        TYPE_DAYS_BETWEEN
        TYPE_DAY_IS
        TYPE_DAY_EVEN_ODD
        TYPE_MOON_IS
        TYPE_DAY_OF_WEEK
    End Enum

    Public Enum COND_TIME
        BEFORE_SUNSET
        AFTER_SUNSET
        BEFORE_SUNRISE
        AFTER_SUNRISE
        BEFORE_SUNSET_OFFSET
        AFTER_SUNSET_OFFSET
        BEFORE_SUNRISE_OFFSET
        AFTER_SUNRISE_OFFSET
        [AT]
        [BEFORE]
        [AFTER]
        [DAY]
        [NIGHT]
    End Enum

    ''' <summary>
    ''' Positional values 0 to 15; VALUE_EXACTLY is 15.
    ''' </summary>
    Public Enum COND_DEVICE
        IS_ON
        IS_OFF
        HAS_BEEN_ON
        HAS_BEEN_OFF
        X10_ON
        X10_OFF
        X10_DIM
        X10_BRIGHT
        HAS_BEEN_ON_MORE
        HAS_BEEN_OFF_MORE
        ANY_CMD
        VALUE_EQUALS
        VALUE_NOTEQUAL
        VALUE_RANGE
        VALUE_AT_LEAST
        VALUE_EXACTLY
    End Enum

    Public Enum COND_DATE
        [AT]
        [AFTER]
        [BEFORE]
    End Enum

    ''' <summary>
    ''' Starts at 1, so DAYS_LEFT_MONTH is 2 and WEEK_OF_YEAR_IS is 6; a zero value matches no
    ''' member.
    ''' </summary>
    Public Enum CD_D_W_LEFT
        DAYS_LEFT_YEAR = 1
        DAYS_LEFT_MONTH
        WEEKS_LEFT
        [DAY_OF_YEAR_IS]
        [DAY_OF_MONTH_IS]
        [WEEK_OF_YEAR_IS]
    End Enum

    ''' <summary>
    ''' One bit per day, so days combine with Or: Monday Or Friday is 17, Weekends is 32 + 64 = 96,
    ''' Weekdays is 1 + 2 + 4 + 8 + 16 = 31, and All_Days sets all seven bits, 127. Test a day with
    ''' (mask And day) &lt;&gt; 0.
    ''' </summary>
    Public Enum HSDAY
        [Monday] = 1
        [Tuesday] = 2
        [Wednesday] = 4
        [Thursday] = 8
        [Friday] = 16
        [Saturday] = 32
        [Sunday] = 64
        [All_Days] = 127
        [Weekends] = 96  'Sat and Sunday
        [Weekdays] = 31  'Mon though Fri
    End Enum

    Public Enum CD_DAYS_BETWEEN
        WEEKDAYS_BETWEEN = 1
        WEEKEND_DAYS_BETWEEN = 2
    End Enum

    ''' <summary>
    ''' LAST is 5 and FIFTH is 6, so numeric order here differs from ordinal order; code that stores
    ''' or compares these must use the values, not the positions.
    ''' </summary>
    Public Enum CD_DAY_IS_TYPE
        FIRST = 1
        SECOND = 2
        THIRD = 3
        FOURTH = 4
        LAST = 5
        FIFTH = 6
    End Enum

    Public Enum CD_DAY_EvenOdd
        Even
        Odd
    End Enum

    Public Enum CD_DAY_EVENODD_TYPE
        MONTH_EVEN = 1     ' first day of each month is even
        MONTH_ODD = 2      ' first day of each month is odd
        YEAR_EVEN = 3      ' first day of each year is even
        YEAR_ODD = 4       ' first day of each year is odd
    End Enum

    ''' <summary>
    ''' The letter prefixes make the names sort alphabetically in the same order as their values 1
    ''' to 8.
    ''' </summary>
    Public Enum CD_MOON
        a_WANING_CRESCENT = 1
        b_LAST_QUARTER = 2
        c_WANING_GIBBOUS = 3
        d_FULL_MOON = 4
        e_WAXING_GIBBOUS = 5
        f_FIRST_QUARTER = 6
        g_WAXING_CRESCENT = 7
        h_NEW_MOON = 8
    End Enum

#Region "New Event Change Changes"
    Public Enum VALUE_CHANGE
        VALUE_EQUAL
        VALUE_NOT_EQUAL
        VALUE_GREATER
        VALUE_LESS
        VALUE_ANY
        VALUE_SET_TO
        VALUE_SET_TO_ANY
        VALUE_IN_RANGE
    End Enum

#End Region

    ''' <summary>
    ''' Counts up from 1 to Get_Version = 13, then jumps to Add_Association = 101;
    ''' Remove_Association follows as 102.
    ''' </summary>
    Public Enum ZWaveActions
        Add_BravoBex_Association = 1
        Remove_BravoBex_Association
        '----------
        Get_Node_Name
        Program_Node_Name
        '----------
        Get_Node_Location
        Program_Node_Location
        '----------
        Get_Classes
        Get_Level
        Get_Protection
        Get_Indicator
        Get_Alarm
        Get_Association
        Get_Version
        '----------
        Add_Association = 101
        Remove_Association
    End Enum

    ''' <summary>
    ''' ZW_All_On to ZW_Reset_Meter take 1 to 7; the LED and panic members take 100 to 103.
    ''' </summary>
    Public Enum ZWave_EventAction_Type
        'protection add/remove should be set for protection object or all objects in scene
        'protection read actions should be set for specific object (command class instance)

        ZW_All_On = 1
        ZW_All_Off

        ZW_Scene_On
        ZW_Scene_Off

        ZW_Protection   'not scene action type
        ZW_PollNode     'not scene action type
        ZW_Reset_Meter  'not scene type
        '----------------------
        ZW_LED_On = 100
        ZW_LED_Off

        ZW_Panic_Mode_On
        ZW_Panic_Mode_Off
    End Enum

    Public Enum ZWave_Scene_Type
        NotAScene
        Manual
        SavedHSDevice
        Aspire
        Standalone
    End Enum

    ''' <summary>
    ''' Ordered from Unknown = 0 to Excellent = 3, so a larger value means a better rating.
    ''' </summary>
    Public Enum ZWave_Neighbor_Rating
        Unknown = 0
        Poor
        Acceptable
        Excellent
    End Enum
    ''' <summary>
    ''' Bundles one save request: SaveWhat picks a DBSaveWhat case and SaveThis carries the item as
    ''' Object, so a reader must cast it to the type that matches the case.
    ''' </summary>
    Public Class SaveDBItem
        Public SaveWhat As DBSaveWhat
        Public SaveThis As Object
        Public IsImportExport As Boolean
        Public ref As Integer
        Public DBName As String
        Public CancelIgnore As Boolean = False
    End Class

    Public Enum Reminder_Type
        Speaker = 1
        Phone
        Email
    End Enum

    Public Enum ConfigChangeType
        change_device = 0
        change_event
    End Enum

    ''' <summary>
    ''' Positional values 0 to 8, with Everything as 0.
    ''' </summary>
    Public Enum DBSaveWhat
        Everything = 0
        Devices
        Events
        TVTimers
        DeleteEvent
        DeleteDevice
        DeleteEventActions
        ZWScenes
        DeleteZWScene
    End Enum

    ''' <summary>
    ''' Each member is a single bit so flags combine in one Integer with Or. Several members share
    ''' values: MISC_ZWAVE_MULTI_CHANNEL equals MISC_UNUSED_03 (2^20), and MISC_UNUSED_08 to _10
    ''' equal _04 to _06, so a bit test cannot tell these names apart and ToString of such a value
    ''' may yield either name.
    ''' </summary>
    <Serializable()> _
    Public Enum dvMISC
        PRESET_DIM = 1      '  = 2^0
        EXTENDED_DIM = 2    '  = 2^1
        SMART_LINC = 4      '  = 2^2
        NO_LOG = 8          '  = 2^3
        STATUS_ONLY = 16    '  = 2^4
        HIDDEN = 32         '  = 2^5
        THERMOSTAT = 64     '  = 2^6
        INCLUDE_POWERFAIL = 128 ' =2^7
        SHOW_VALUES = 256       ' = 2^8
        AUTO_VOICE_COMMAND = 512 '= 2^9
        VOICE_COMMAND_CONFIRM = 1024 '=2^10
        COMPOSE = 2048           '=2^11
        ZWAVE = 4096            '=2^12
        DIRECT_DIM = 8192 '=2^13
        SETSTATUS_NOTIFY = 16384 '=2^14
        SETVALUE_NOTIFY = 32768 ' = 2^15
        ON_OFF_ONLY = 65536 ' = 2 ^ 16
        NO_STATUS_TRIGGER = 131072 ' = 2^17
        ZWAVE_CHILD = 262144 ' = 2^18
        MISC_UNUSED_02 = 524288 '2 ^ 19
        MISC_UNUSED_03 = 1048576 '2 ^ 20
        MISC_UNUSED_04 = 2097152 ' 2 ^ 21
        MISC_UNUSED_05 = 4194304 '2 ^ 22
        MISC_UNUSED_06 = 8388608 '2 ^ 23
        MISC_ZWAVE_MULTI_CHANNEL = 1048576 '2 ^ 20 = 1048576 'indicates z-wave multi channel device
        MISC_UNUSED_08 = 2097152 '2^21
        MISC_UNUSED_09 = 4194304 '2^22
        MISC_UNUSED_10 = 8388608 '2^23
        MISC_UNUSED_11 = 16777216 '2^24
        MISC_UNUSED_12 = 33554432 '2^25
        MISC_UNUSED_13 = 67108864 '2^26
        MISC_UNUSED_14 = 134217728 '2^27
        MISC_UNUSED_15 = 268435456 '2^28
        MISC_UNUSED_16 = 536870912 '2^29
        ''' <summary>
        ''' 2^30 is the highest bit used; 2^31 would not fit the enum's signed Integer base type.
        ''' </summary>
        MISC_UNUSED_17 = 1073741824 '2^30
    End Enum

    Public Enum DeviceList_Request
        'needs to be backward compat to 3.0.0.455
        Get_Enumerator = 1
        Add_Device
        Delete_Device

        z_Clear_Device_List = 99
    End Enum

    Public Enum EventList_Request
        'needs to be backward compat to 3.0.0.455
        Get_Enumerator = 1
        Get_Event_By_Name
        Get_Event_By_GroupAndName
        ''' <summary>
        ''' Explicit 5 leaves 4 unused; Delete_Event_ByRef and Delete_Event_ByName follow as 6 and
        ''' 7, and the clear request is set to 8.
        ''' </summary>
        Add_Event = 5 'add or update
        Delete_Event_ByRef
        Delete_Event_ByName

        z_Clear_Event_List = 8
    End Enum

    Public Enum Delete_Add_Change
        Unknown = 0
        Add
        Delete
        Change
    End Enum

    ''' <summary>
    ''' Structure fields cannot have initializers, so Name and Value start as Nothing, not empty
    ''' strings.
    ''' </summary>
    Public Structure pair
        Public Name As String
        Public Value As String
    End Structure

    Public Enum PH_ACTION
        RINGS_E = 1
        RINGS
        RINGS_LINE
        GREETING_E
        GREETING
        DIAL_E
        DIAL
        SPEAK
        DIAL_LINE
        RING_E
        RING_MAX_TIME
        RING_SPEAK
        RING_ON
        RING_OFF
    End Enum

    ''' <summary>
    ''' The string fields start as "", so they are never Nothing unless set so; t_time starts at
    ''' DateTime.MinValue and evref at 0.
    ''' </summary>
    Public Class EventItem
        Public evref As Integer
        Public msg As String = ""
        Public t_time As DateTime
        Public host As String = ""
        Public voice_command As String = ""
        Public force_retrigger As Boolean
        Public event_name As String = ""
    End Class

    ''' <summary>
    ''' Being a structure, assigning it copies the fields, but DevObj is a class reference, so
    ''' copies share the same device object.
    ''' </summary>
    Public Structure x10type
        Dim Status As Integer
        Dim Changed As Boolean
        Dim Value As Integer
        Dim Str As String
        Dim InUse As Boolean
        Dim Last_Change As DateTime
        Dim DevObj As Classes.DeviceClass
    End Structure

    Public Structure CONTROL_PARMS
        Dim width As Integer
        Dim NoNewLine As Boolean
        Dim Visible As Boolean
        Dim caption As String
        Dim Multiline As Integer
        Dim password As Boolean
        Dim Sorted As Boolean
        Dim ListIndex As Integer
        Dim OnChange As Boolean
        Dim ExpandColumns As Integer
    End Structure

    Public Structure VS_FIXEDFILEINFO
        Dim dwSignature As Integer
        Dim dwStrucVersion As Integer
        Dim dwFileVersionMSl As Short
        Dim dwFileVersionMSh As Short
        Dim dwFileVersionLSl As Short
        Dim dwFileVersionLSh As Short
        Dim dwProductVersionMSl As Short
        Dim dwProductVersionMSh As Short
        Dim dwProductVersionLSl As Short
        Dim dwProductVersionLSh As Short
        Dim dwFileFlagsMask As Integer
        Dim dwFileFlags As Integer
        Dim dwFileOS As Integer
        Dim dwFileType As Integer
        Dim dwFileSubtype As Integer
        Dim dwFileDateMS As Integer
        Dim dwFileDateLS As Integer
    End Structure

    ''' <summary>
    ''' Bit values that can be combined; &amp;H8000 is an Integer literal, 32768 = 2^15, so GENERIC
    ''' overlaps none of the bits 1 to 2048.
    ''' </summary>
    <Serializable()> _
    Public Enum HSEvent
        GENERIC = &H8000
        X10 = 1
        [LOG] = 2
        STATUS_CHANGE = 4
        AUDIO = 8
        X10_TRANSMIT = 16
        CONFIG_CHANGE = 32
        STRING_CHANGE = 64
        SPEAKER_CONNECT = 128
        CALLER_ID = 256
        ZWAVE = 512
        VALUE_CHANGE = 1024
        STATUS_ONLY_CHANGE = 2048
    End Enum

    Public Enum DEVICE_COMMAND
        'This is a set of integers that describe the command a user can send to a device
        All_Units_Off = 0
        All_Lights_On
        UOn
        UOff
        UDim
        UBright
        All_Lights_Off
        Extended_Code
        Hail_Request
        HAil_Ack
        Preset_Dim1
        Preset_Dim2
        Ex_Data_Xfer
        Status_On
        Status_Off
        Status_Request
        Dim_To_Off
        No_Cmd
        ''' <summary>
        ''' The explicit 17 gives Stat_Unknown the same value as No_Cmd, so the two cannot be told
        ''' apart by value, and Any_Cmd continues from 18.
        ''' </summary>
        Stat_Unknown = 17
        Any_Cmd
        Value_Set
        Value_Increment
        Set_On
        Set_Off
        Set_Any
        ''' <summary>
        ''' Value_Decrement is 24, the value z_HIGHEST_ENUM sets explicitly, so a range up to
        ''' z_HIGHEST_ENUM covers every command only while no member is appended here.
        ''' </summary>
        Value_Decrement
        'ALWAYS LAST ENUM
        z_HIGHEST_ENUM = 24
    End Enum

End Module
