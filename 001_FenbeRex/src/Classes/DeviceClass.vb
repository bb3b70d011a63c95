' Holds the state of one device: general properties such as name, locations, house code and device
' code, plus Z-Wave node data such as command class lists, association groups, wake-up limits and
' support bytes. Several lists are kept as arrays but can also be written and read as comma- or
' pipe-separated strings. The string setters parse back into the arrays, so both forms describe
' the same data. The setters for Name, location, location2, hc and dc compare the old and new
' value. When the value has changed and the late-bound object in hsobj is present, they notify it
' through Set_HSEvent_CG_Callback unless suppress_change_callbacks is True.
Namespace Classes
Public Class DeviceClass
    ''' <summary>
    ''' Non-generic Queue, so items come out as Object and must be cast by whoever dequeues them.
    ''' </summary>
    Public zwave_wakeup_queue As Queue

    Public zwave_remote_id As Integer
    Public AssociatedDevices As String
    ''' <summary>
    ''' When True, the Name, location and location2 setters store the new value but skip the change
    ''' callback. The hc and dc setters also skip the callback, but they still call Set_MR_X10Codes.
    ''' </summary>
    Public suppress_change_callbacks As Boolean
    ''' <summary>
    ''' Declared as Object, so every call on it such as WriteLog or Set_HSEvent_CG_Callback is
    ''' resolved at run time. Setters check it for Nothing before calling it.
    ''' </summary>
    Private hsobj As Object 'Homeseer object
    ''' <summary>
    ''' New devices start with house code A and device code 1, so the hc and dc setters always have
    ''' a prior value to fall back on when they reject input.
    ''' </summary>
    Private mvarhc As String = "A"
    Private mvardc As String = "1"
    Private mvarname As String = ""
    Private mvarlocation As String = ""
    Private mvarlocation2 As String = ""
    Private mvarcan_dim As Boolean
    Private mvarstatus_support As Boolean
    Private mvarstatus As Integer
    Private mvarref As Integer
    Private mvarmisc As Integer
    Private mvardev_type_string As String = ""
    Private mvarsldim As Short
    Private mvartime_on As Integer
    Private mvartime_off As Integer
    Private mvartag As Short
    Private mvartag1 As Short
    Private mvarinterface As String = ""
    Private mvariotype As Short
    Private mvariomisc As String = ""
    Private mvarui_action As String = ""
    Private mvarbuttons As String = ""
    Private mvarvalues As String = ""
    Private mvarsupports_cool_setpoint As Boolean
    Private mvarCustomStatus As CustomStatus

    Private mvarzwave_nodeid As Short
    Private mvarzwave_nodetype As ZW_Constants.ZW_GENERIC_DEVICE_CLASS
    Private mvarzwave_pollrate As Integer
    Private mvarzwave_polltimer As Integer
    Private mvarzwave_classes As String 'Instance.Command Class:Command class name
    Private mvarzwave_scene_button As Integer
    Private mvarzwave_scene_manual As String = ""
    Private mvarzwave_scene_name As String = ""
    Private mvarzwave_scene_number As Integer
    Private mvarzwave_scene_is_manual As Boolean
    Private mvargraphics As String = ""
    Private mvarUserNote As String = ""
    Private mvarSortString As String = ""
    Private mvarSortTime As String = ""
    Private mvarSortCode As String = ""

    Private mvarMFG_Prod_Type As Integer
    Private mvarMFG_Prod_ID As Integer
    Private mvarMFG_ID As Integer

    Private mvarPoll_Failures As Short = 0

    Private mvarzwave_max_groups As Integer 'store this here for retrieval by others so they won't have to ask the device
    'for it.  Devices that support common power monitoring functionality should set this value
    Private mvarZWave_Node_Version As String = "" 'store the version for a handful of devices that need to specify roll-back and in the eventual
    'version upgrade process - e.g., devices with a feedback parameter to flag new features have been upgraded.
    Private mvarZWave_Assoc_Groups() As Integer
    ''' <summary>
    ''' Byte array behind ZWave_GRI_String and ZWave_GRI_Bytes; the string form joins the bytes with
    ''' pipes.
    ''' </summary>
    Private mvarZWave_GRI() As Byte
    Private mvarZWave_Got_Assoc_Group_Limits As Boolean = False
    Private mvarZWave_CommandClass As Pridevex.ZWave.CommandClasses.Types
    Private mvarZWave_CommandClassSecure As Pridevex.ZWave.CommandClasses.Types

    Private mvarZWave_CommandClass_Instance As Integer
    Private mvarZWave_CommandClass_Version As Byte

    Private mvarZWave_SensorType As Integer
    ''' <summary>
    ''' Starts at -1 rather than 0, so an unset subtype can be told apart from a real subtype 0.
    ''' </summary>
    Private mvarZWave_SensorSubType As Integer = -1
    Private mvarZWave_SensorScale As Byte = 0
    Private mvarZWave_IsSecure As Boolean
    Private mvarZWave_Support() As Byte
    ''' <summary>
    ''' Kept as Object and cast back to ZW_CLASS_METER_SUPPORTED by ZWave_MeterSuppObj on each read.
    ''' </summary>
    Private mvarZWave_MeterSuppObj As Object = Nothing
    Private mvarZWave_Quantity_User_Codes As Integer
    ''' <summary>
    ''' Backing text for both wake-up properties, in the form "min,max,default,interval". It stays
    ''' empty until one of the setters runs.
    ''' </summary>
    Private mvarZWave_WakeUp_Supported As String = ""
    Private mvar_zwave_poll_power As Integer
    ''' <summary>
    ''' Parsed non-secure command class list. The setters store Nothing instead of an empty array,
    ''' so Nothing is the usual "no classes" state.
    ''' </summary>
    Private ZWave_Classes_Enum() As Pridevex.ZWave.CommandClasses.Types
    ''' <summary>
    ''' Raw text last passed to ZWave_Classes_Set_String. ZWave_Classes_Set_Array does not update
    ''' it, so readers go through the array, not this string.
    ''' </summary>
    Private ZWave_Classes_String As String
    Private ZWave_Classes_Enum_Secure() As Pridevex.ZWave.CommandClasses.Types
    Private ZWave_Classes_String_Secure As String

    ''' <summary>
    ''' Decoded view of mvarZWave_WakeUp_Supported. ValidData is False whenever the stored text
    ''' could not be split into exactly four fields.
    ''' </summary>
    Public Structure WakeUp_Supported
        Public Minimum_Time As Integer
        Public Maximum_Time As Integer
        Public Default_Time As Integer
        Public Interval_Time As Integer
        Public ValidData As Boolean
    End Structure

    ''' <summary>
    ''' Tags for entries of the wakeup queue. item_type on zwave_wakeup_queue_item holds one of
    ''' these values.
    ''' </summary>
    Public Enum zwave_wakeup_queue_item_types
        CONFIG_COMMAND = 1
        WAKEUP_INTERVAL = 2
        SETBACK_SET = 3
        ASSOCIATION_SET = 4
        ASSOCIATION_SET_HOMESEER = 5
        SET_DANFOSS_HORSTMANN_TEMP = 6
    End Enum

    ''' <summary>
    ''' Flat record that carries fields for every queue item type; item_type tells which kind of
    ''' entry it is.
    ''' </summary>
    Public Class zwave_wakeup_queue_item
        Public item_type As zwave_wakeup_queue_item_types
        Public config_number As Integer
        Public config_value As Integer
        Public Setpoint_Temp As Double
        Public setback_enable As Integer
        Public setback_value As String
        Public assoc_source As Integer
        Public assoc_dest As Integer
        Public assoc_group As Integer
    End Class

    Public Property zwave_poll_power As Integer
        Get
            zwave_poll_power = mvar_zwave_poll_power
        End Get
        Set(ByVal Value As Integer)
            mvar_zwave_poll_power = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter parses the stored text on every read instead of caching a structure, so changes
    ''' through ZWave_WakeUp_Supported_String show up at once.
    ''' </summary>
    Friend Property ZWave_WakeUp_Supported As WakeUp_Supported
        Get
            Dim tmpstr As String()
            Dim tmp_WakeUpSupported As WakeUp_Supported
            tmp_WakeUpSupported = New WakeUp_Supported
            tmp_WakeUpSupported.ValidData = False
            If String.IsNullOrEmpty(mvarZWave_WakeUp_Supported) Then
                Return tmp_WakeUpSupported
            End If
            ' A value with no comma cannot hold four fields, so it returns early with ValidData
            ' False.
            If Not mvarZWave_WakeUp_Supported.Contains(",") Then Return tmp_WakeUpSupported
            tmpstr = Split(mvarZWave_WakeUp_Supported, ",")
            If tmpstr Is Nothing Then
                Return tmp_WakeUpSupported
            End If
            ' Exactly four fields are needed. Both "60,3600,600" and "60,3600,600,60,1" give
            ' ValidData False with all times left at 0.
            If tmpstr.Length <> 4 Then Return tmp_WakeUpSupported
            tmp_WakeUpSupported.ValidData = True
            ' Val reads each field as a number, and a non-numeric field becomes 0. For example,
            ' "60, 86400, 3600, 60" gives Minimum 60, Maximum 86400 capped to 14400, Default 3600
            ' and Interval 60.
            tmp_WakeUpSupported.Minimum_Time = Val(tmpstr(0).Trim)
            tmp_WakeUpSupported.Maximum_Time = Val(tmpstr(1).Trim)
            ' The cap applies only when reading. The setter writes whatever Maximum_Time it is
            ' given, so the stored text can hold a larger number than the getter returns.
            If tmp_WakeUpSupported.Maximum_Time > 14400 Then
                tmp_WakeUpSupported.Maximum_Time = 14400
            End If
            tmp_WakeUpSupported.Default_Time = Val(tmpstr(2).Trim)
            tmp_WakeUpSupported.Interval_Time = Val(tmpstr(3).Trim)
            Return tmp_WakeUpSupported
        End Get
        Set(ByVal Value As WakeUp_Supported)
            ' Writes the four times in the order the getter reads them. ValidData is not stored,
            ' because the getter derives it again from the field count.
            Dim tempstr As String = ""
            tempstr = Value.Minimum_Time.ToString & ","
            tempstr &= Value.Maximum_Time.ToString & ","
            tempstr &= Value.Default_Time.ToString & ","
            tempstr &= Value.Interval_Time.ToString
            mvarZWave_WakeUp_Supported = tempstr
        End Set
    End Property

    ''' <summary>
    ''' Raw access to the same text the structured property parses, with no checking on write.
    ''' </summary>
    Friend Property ZWave_WakeUp_Supported_String As String
        Get
            Return mvarZWave_WakeUp_Supported
        End Get
        Set(value As String)
            mvarZWave_WakeUp_Supported = value
        End Set
    End Property


    Friend Property ZWave_Quantity_User_Codes As Integer
        Get
            Return mvarZWave_Quantity_User_Codes
        End Get
        Set(value As Integer)
            mvarZWave_Quantity_User_Codes = value
        End Set
    End Property

    Public Property ZWave_MeterSuppObj As ZW_Constants.ZW_CLASS_METER_SUPPORTED
        Get
            Return CType(mvarZWave_MeterSuppObj, ZW_Constants.ZW_CLASS_METER_SUPPORTED)
        End Get
        Set(Value As ZW_Constants.ZW_CLASS_METER_SUPPORTED)
            mvarZWave_MeterSuppObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Bitwise test of the misc field against one flag value. For example, misc 6 (binary 110) and
    ''' flag 2 gives 6 And 2 = 2, which is True, while flag 8 gives 0, which is False. A flag with
    ''' several bits set returns True if any one of them is set.
    ''' </summary>
    Friend Function MISC_Check(ByVal Misc As Global_Enums.dvMISC) As Boolean

        If (Me.mvarmisc And Misc) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Accepts exactly one non-blank character after trimming. The character is uppercased before
    ''' its code is checked against Device_Constants.FIRST_HC and the upper bound of 97.
    ''' </summary>
    Private Function ValidHC(ByRef HC As String) As Boolean

        If HC Is Nothing Then Return False

        If HC.Trim = "" Then Return False

        If Len(HC.Trim) > 1 Then Return False

        Dim asc_val As Integer

        Try
            ' Uppercasing first means lowercase letters map below 97 and can pass. Characters with
            ' codes of 97 and above that have no uppercase form, such as "{", are rejected.
            asc_val = Asc(HC.Trim.ToUpper)
            If asc_val >= Device_Constants.FIRST_HC And asc_val < 97 Then
                ' The digit codes 48 to 57 are rejected separately because they would otherwise
                ' fall inside the accepted range whenever FIRST_HC is at or below 48.
                If asc_val >= 48 And asc_val <= 57 Then
                    'This is a character between 0 and 9
                    Return False

                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks that the text reads as a number from 1 to Device_Constants.MAX_DEVICE_CODES.
    ''' </summary>
    Private Function ValidDC(ByRef DC As String) As Boolean

        Dim asc_val As Integer

        If DC Is Nothing Then Return False

        If DC.Trim = "" Then Return False

        Try
            ' Val reads leading digits and ignores the rest, so "3a" counts as 3. The Double it
            ' returns is converted to Integer, so "0.4" becomes 0 and is rejected.
            asc_val = Val(DC.Trim)

            If asc_val > 0 And asc_val <= Device_Constants.MAX_DEVICE_CODES Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Property ZWave_CommandClass_Instance() As Integer
        Get
            Return mvarZWave_CommandClass_Instance
        End Get
        Set(ByVal value As Integer)
            mvarZWave_CommandClass_Instance = value
        End Set
    End Property

    Public Property ZWave_CommandClass_Version() As Byte
        Get
            Return mvarZWave_CommandClass_Version
        End Get
        Set(ByVal value As Byte)
            mvarZWave_CommandClass_Version = value
        End Set
    End Property

    Public Property ZWave_SensorType() As Integer
        Get
            Return mvarZWave_SensorType
        End Get
        Set(ByVal value As Integer)
            mvarZWave_SensorType = value
        End Set
    End Property

    Public Property ZWave_SensorSubType() As Integer
        Get
            Return mvarZWave_SensorSubType
        End Get
        Set(ByVal value As Integer)
            mvarZWave_SensorSubType = value
        End Set
    End Property

    Public Property ZWave_SensorScale() As Byte
        Get
            Return mvarZWave_SensorScale
        End Get
        Set(ByVal value As Byte)
            mvarZWave_SensorScale = value
        End Set
    End Property


    Public Property ZWave_IsSecure() As Boolean
        Get
            Return mvarZWave_IsSecure
        End Get
        Set(ByVal value As Boolean)
            mvarZWave_IsSecure = value
        End Set
    End Property

    Public Property ZWave_CommandClass() As Pridevex.ZWave.CommandClasses.Types
        Get
            Return mvarZWave_CommandClass
        End Get
        Set(ByVal value As Pridevex.ZWave.CommandClasses.Types)
            mvarZWave_CommandClass = value
        End Set
    End Property

    Public Property ZWave_CommandClassSecure() As Pridevex.ZWave.CommandClasses.Types
        Get
            Return mvarZWave_CommandClassSecure
        End Get
        Set(ByVal value As Pridevex.ZWave.CommandClasses.Types)
            mvarZWave_CommandClassSecure = value
        End Set
    End Property

    ''' <summary>
    ''' Null is treated as empty. Populate_Class_Array then rebuilds ZWave_Classes_Enum from the new
    ''' text, so setting "" clears the class list.
    ''' </summary>
    Public WriteOnly Property ZWave_Classes_Set_String() As String
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            ZWave_Classes_String = value

            'populate the array
            Populate_Class_Array()
        End Set
    End Property

    Public WriteOnly Property ZWave_Classes_Set_String_Secure() As String
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            ZWave_Classes_String_Secure = value

            'populate the array
            Populate_Class_Array_Secure()
        End Set
    End Property

    ''' <summary>
    ''' True only when the non-secure array holds at least one class; the secure list is not
    ''' consulted.
    ''' </summary>
    Public ReadOnly Property ZWave_Classes_Present As Boolean
        Get
            If ZWave_Classes_Enum Is Nothing Then Return False
            If ZWave_Classes_Enum.Length < 1 Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property ZWave_Secure_Classes_Present As Boolean
        Get
            If ZWave_Classes_Enum_Secure Is Nothing Then Return False
            If ZWave_Classes_Enum_Secure.Length < 1 Then Return False
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Reads return the comma list from ZWave_Classes_Get_String. Assignments through this property
    ''' are discarded, so the list must be changed through ZWave_Classes_Set_String or
    ''' ZWave_Classes_Set_Array.
    ''' </summary>
    Public Property zwave_classes() As String
        Get
            Return ZWave_Classes_Get_String
        End Get
        Set(value As String)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Joins the numeric byte values with commas and no spaces. This is the format
    ''' Populate_Class_Array parses, so the output can be fed back through ZWave_Classes_Set_String.
    ''' </summary>
    Public ReadOnly Property ZWave_Classes_Get_String() As String
        Get
            If ZWave_Classes_Enum Is Nothing Then Return ""
            If ZWave_Classes_Enum.Length < 1 Then Return ""

            Dim tempstr As String = ""

            For i As Integer = 0 To ZWave_Classes_Enum.Length - 1
                If tempstr.Trim = "" Then
                    ' Converting to Byte first makes the text a number such as "37", not the enum
                    ' member name.
                    tempstr = CByte(ZWave_Classes_Enum(i)).ToString
                Else
                    tempstr &= "," & CByte(ZWave_Classes_Enum(i)).ToString
                End If
            Next

            Return tempstr

        End Get
    End Property

    ''' <summary>
    ''' Secure counterpart of ZWave_Classes_Get_String, producing the same comma format from the
    ''' secure array.
    ''' </summary>
    Public ReadOnly Property ZWave_Classes_Get_String_Secure() As String
        Get
            If ZWave_Classes_Enum_Secure Is Nothing Then Return ""
            If ZWave_Classes_Enum_Secure.Length < 1 Then Return ""

            Dim tempstr As String = ""

            For i As Integer = 0 To ZWave_Classes_Enum_Secure.Length - 1
                If tempstr.Trim = "" Then
                    tempstr = CByte(ZWave_Classes_Enum_Secure(i)).ToString
                Else
                    tempstr &= "," & CByte(ZWave_Classes_Enum_Secure(i)).ToString
                End If
            Next

            Return tempstr

        End Get
    End Property

    ''' <summary>
    ''' Gives readable text joined with ", ", using the enum member names. Values with no named
    ''' member print as their number, and this form is not meant to be parsed back.
    ''' </summary>
    Public ReadOnly Property ZWave_Classes_Get_Names() As String
        Get
            If ZWave_Classes_Enum Is Nothing Then Return ""
            If ZWave_Classes_Enum.Length < 1 Then Return ""

            Dim tempstr As String = ""

            For i As Integer = 0 To ZWave_Classes_Enum.Length - 1
                If tempstr.Trim = "" Then
                    tempstr = ZWave_Classes_Enum(i).ToString
                Else
                    tempstr &= ", " & ZWave_Classes_Enum(i).ToString
                End If
            Next

            Return tempstr

        End Get
    End Property

    Public ReadOnly Property ZWave_Classes_Get_Names_Secure() As String
        Get
            If ZWave_Classes_Enum_Secure Is Nothing Then Return ""
            If ZWave_Classes_Enum_Secure.Length < 1 Then Return ""

            Dim tempstr As String = ""

            For i As Integer = 0 To ZWave_Classes_Enum_Secure.Length - 1
                If tempstr.Trim = "" Then
                    tempstr = ZWave_Classes_Enum_Secure(i).ToString
                Else
                    tempstr &= ", " & ZWave_Classes_Enum_Secure(i).ToString
                End If
            Next

            Return tempstr

        End Get
    End Property

    ''' <summary>
    ''' Copies the given classes into a new array. Later changes to the caller's array therefore do
    ''' not reach this device. Nothing or an empty array clears the list.
    ''' </summary>
    Public WriteOnly Property ZWave_Classes_Set_Array() As Pridevex.ZWave.CommandClasses.Types()
        Set(ByVal value() As Pridevex.ZWave.CommandClasses.Types)
            Try
                If value Is Nothing Then
                    ZWave_Classes_Enum = Nothing
                    Exit Property
                End If
                If value.Length < 1 Then
                    ZWave_Classes_Enum = Nothing
                    Exit Property
                End If
                ' Building through a List and calling ToArray produces a separate array instead of
                ' keeping the caller's reference.
                Dim tempout As New List(Of Pridevex.ZWave.CommandClasses.Types)
                For i As Integer = 0 To value.Length - 1
                    If CByte(value(i)) >= 0 Then
                        Dim c_temp As Pridevex.ZWave.CommandClasses.Types = value(i)
                        tempout.Add(c_temp)
                    End If
                Next
                If tempout.Count > 0 Then
                    ZWave_Classes_Enum = tempout.ToArray
                Else
                    ZWave_Classes_Enum = Nothing
                    Exit Property
                End If
            Catch ex As Exception
                'log the error
                WriteMon("Error", "Could not load Z-Wave device class information (Classes_Set_Array): " & ex.Message)
            End Try
        End Set

    End Property


    ''' <summary>
    ''' Secure counterpart of ZWave_Classes_Set_Array. Any exception is logged, and the previous
    ''' secure list is kept.
    ''' </summary>
    Public WriteOnly Property ZWave_Classes_Set_Array_Secure() As Pridevex.ZWave.CommandClasses.Types()
        Set(ByVal value() As Pridevex.ZWave.CommandClasses.Types)
            Try
                If value Is Nothing Then
                    ZWave_Classes_Enum_Secure = Nothing
                    Exit Property
                End If
                If value.Length < 1 Then
                    ZWave_Classes_Enum_Secure = Nothing
                    Exit Property
                End If
                Dim tempout As New List(Of Pridevex.ZWave.CommandClasses.Types)
                For i As Integer = 0 To value.Length - 1
                    If CByte(value(i)) >= 0 Then
                        Dim c_temp As Pridevex.ZWave.CommandClasses.Types = value(i)
                        tempout.Add(c_temp)
                    End If
                Next
                If tempout.Count > 0 Then
                    ZWave_Classes_Enum_Secure = tempout.ToArray
                Else
                    ZWave_Classes_Enum_Secure = Nothing
                    Exit Property
                End If
            Catch ex As Exception
                'log the error
                WriteMon("Error", "Could not load Z-Wave secure device class information (Classes_Set_Array_Secure): " & ex.Message)
            End Try
        End Set

    End Property

    ''' <summary>
    ''' Searches the non-secure list first, then the secure list, and returns True on the first
    ''' match in either.
    ''' </summary>
    Public Function ZWave_CheckClass(ByVal Find As Pridevex.ZWave.CommandClasses.Types) As Boolean

        If ZWave_Classes_Enum Is Nothing AndAlso ZWave_Classes_Enum_Secure Is Nothing Then Return False
        ' Returns early when both lists are missing or empty. A list that is only empty is
        ' harmless in the loops below, because it has no elements.
        If (ZWave_Classes_Enum Is Nothing OrElse ZWave_Classes_Enum.Length = 0) AndAlso (ZWave_Classes_Enum_Secure Is Nothing OrElse ZWave_Classes_Enum_Secure.Length = 0) Then Return False
        If ZWave_Classes_Enum IsNot Nothing Then
            For i As Integer = 0 To ZWave_Classes_Enum.Length - 1
                If ZWave_Classes_Enum(i) = Find Then
                    Return True
                End If
            Next
        End If
        If ZWave_Classes_Enum_Secure IsNot Nothing Then
            For i As Integer = 0 To ZWave_Classes_Enum_Secure.Length - 1
                If ZWave_Classes_Enum_Secure(i) = Find Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Ignores the secure list, so a class reported only as secure gives False here.
    ''' </summary>
    Public Function ZWave_CheckClass_NonSecure(ByVal Find As Pridevex.ZWave.CommandClasses.Types) As Boolean

        If ZWave_Classes_Enum Is Nothing Then Return False
        If ZWave_Classes_Enum.Length = 0 Then Return False

        For i As Integer = 0 To ZWave_Classes_Enum.Length - 1
            If ZWave_Classes_Enum(i) = Find Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Looks only at the secure list.
    ''' </summary>
    Public Function ZWave_CheckClass_Secure(ByVal Find As Pridevex.ZWave.CommandClasses.Types) As Boolean

        If ZWave_Classes_Enum_Secure Is Nothing Then Return False
        If ZWave_Classes_Enum_Secure.Length = 0 Then Return False

        For i As Integer = 0 To ZWave_Classes_Enum_Secure.Length - 1
            If ZWave_Classes_Enum_Secure(i) = Find Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the internal array itself, not a copy, so writing to its elements changes this
    ''' device's class list directly.
    ''' </summary>
    Public ReadOnly Property ZWave_Class_Array() As Pridevex.ZWave.CommandClasses.Types()
        Get
            Return ZWave_Classes_Enum
        End Get
    End Property

    Public ReadOnly Property ZWave_Class_Array_Secure() As Pridevex.ZWave.CommandClasses.Types()
        Get
            Return ZWave_Classes_Enum_Secure
        End Get
    End Property

    ''' <summary>
    ''' Splits ZWave_Classes_String on commas and turns each field into a class value. For example,
    ''' "32, 37,x,-5" becomes 32, 37 and 0: "x" reads as 0 through Val, and -5 is skipped because
    ''' only values of zero or more are kept.
    ''' </summary>
    Private Sub Populate_Class_Array()
        If ZWave_Classes_String Is Nothing Then ZWave_Classes_String = ""
        If ZWave_Classes_String.Trim = "" Then
            ZWave_Classes_Enum = Nothing
            Exit Sub
        End If
        Dim tempint As Integer
        Dim tempconfigs() As String = Nothing
        ' Split on non-empty text always returns at least one field, so an empty array is only
        ' reached here in principle.
        tempconfigs = Split(ZWave_Classes_String, ",")
        If tempconfigs.Length < 1 Then
            ZWave_Classes_Enum = Nothing
            Exit Sub
        End If
        Dim tempout As New List(Of Pridevex.ZWave.CommandClasses.Types)

        For i As Integer = 0 To tempconfigs.Length - 1
            If tempconfigs(i) Is Nothing Then tempconfigs(i) = ""
            tempint = Val(tempconfigs(i).Trim)
            If tempint >= 0 Then
                ' The implicit conversion to Byte raises an overflow error for a field above 255,
                ' such as "300". There is no Try in this method, so the error goes back to whoever
                ' set ZWave_Classes_Set_String.
                Dim tempcast As Byte = tempint
                Dim c_temp As Pridevex.ZWave.CommandClasses.Types = tempcast
                tempout.Add(c_temp)
            End If
        Next
        If tempout.Count > 0 Then
            ZWave_Classes_Enum = tempout.ToArray
        Else
            ZWave_Classes_Enum = Nothing
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same parsing as Populate_Class_Array, applied to ZWave_Classes_String_Secure and filling
    ''' ZWave_Classes_Enum_Secure.
    ''' </summary>
    Private Sub Populate_Class_Array_Secure()
        If ZWave_Classes_String_Secure Is Nothing Then ZWave_Classes_String_Secure = ""
        If ZWave_Classes_String_Secure.Trim = "" Then
            ZWave_Classes_Enum_Secure = Nothing
            Exit Sub
        End If
        Dim tempint As Integer
        Dim tempconfigs() As String = Nothing
        tempconfigs = Split(ZWave_Classes_String_Secure, ",")
        If tempconfigs.Length < 1 Then
            ZWave_Classes_Enum_Secure = Nothing
            Exit Sub
        End If
        Dim tempout As New List(Of Pridevex.ZWave.CommandClasses.Types)

        For i As Integer = 0 To tempconfigs.Length - 1
            If tempconfigs(i) Is Nothing Then tempconfigs(i) = ""
            tempint = Val(tempconfigs(i).Trim)
            If tempint >= 0 Then
                Dim tempcast As Byte = tempint
                Dim c_temp As Pridevex.ZWave.CommandClasses.Types = tempcast
                tempout.Add(c_temp)
            End If
        Next
        If tempout.Count > 0 Then
            ZWave_Classes_Enum_Secure = tempout.ToArray
        Else
            ZWave_Classes_Enum_Secure = Nothing
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Comma list with no spaces, in array order. ZWave_Assoc_Groups_SET_String accepts this format
    ''' back.
    ''' </summary>
    Public ReadOnly Property ZWave_Assoc_Groups_String() As String
        Get
            If mvarZWave_Assoc_Groups Is Nothing Then Return ""
            If mvarZWave_Assoc_Groups.Length = 0 Then Return ""
            If mvarZWave_Assoc_Groups.Length = 1 Then Return mvarZWave_Assoc_Groups(0).ToString

            Dim tempstr As String = ""
            For i As Integer = 0 To mvarZWave_Assoc_Groups.Length - 1
                If i = 0 Then
                    tempstr = mvarZWave_Assoc_Groups(i).ToString
                Else
                    tempstr &= "," & mvarZWave_Assoc_Groups(i).ToString
                End If
            Next

            Return tempstr
        End Get
    End Property

    ''' <summary>
    ''' Only group numbers 1 to 255 can match. A number outside that range returns False without
    ''' searching.
    ''' </summary>
    Public Function ZWave_Assoc_Groups_Includes(ByVal GroupID As Integer) As Boolean
        If mvarZWave_Assoc_Groups Is Nothing Then Return False
        If mvarZWave_Assoc_Groups.Length = 0 Then Return False
        If GroupID < 1 Then Return False
        If GroupID > 255 Then Return False
        'check for the group contained within the array
        For i As Integer = 0 To mvarZWave_Assoc_Groups.Length - 1
            If mvarZWave_Assoc_Groups(i) = GroupID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Appends a group from 1 to 255 if it is not already present, so the array keeps insertion
    ''' order without duplicates. For example, adding 2 to [1,3] gives [1,3,2].
    ''' </summary>
    Friend Sub ZWave_Assoc_Groups_Add_Group(ByVal GroupID As Integer)
        If GroupID < 1 Then Exit Sub
        If GroupID > 255 Then Exit Sub
        If mvarZWave_Assoc_Groups Is Nothing Then
            ReDim mvarZWave_Assoc_Groups(0)
            mvarZWave_Assoc_Groups(0) = GroupID
            Exit Sub
        End If

        For i As Integer = 0 To mvarZWave_Assoc_Groups.Length - 1
            If mvarZWave_Assoc_Groups(i) = GroupID Then Exit Sub
        Next

        'grow the array
        ReDim Preserve mvarZWave_Assoc_Groups(mvarZWave_Assoc_Groups.Length)
        mvarZWave_Assoc_Groups(mvarZWave_Assoc_Groups.Length - 1) = GroupID
    End Sub

    ''' <summary>
    ''' Removes every copy of the group by rebuilding the array. An array that becomes empty is set
    ''' to Nothing, so ZWave_Assoc_Groups_Count reads 0.
    ''' </summary>
    Friend Sub ZWave_Assoc_Groups_Remove_Group(ByVal GroupID As Integer)
        'remove the specified value from the array
        If GroupID < 1 Then Exit Sub
        If GroupID > 255 Then Exit Sub
        If mvarZWave_Assoc_Groups Is Nothing Then Exit Sub
        Dim tmp_list As New List(Of Integer)
        For i As Integer = 0 To mvarZWave_Assoc_Groups.Length - 1
            'populate the new list
            If mvarZWave_Assoc_Groups(i) <> GroupID Then
                tmp_list.Add(mvarZWave_Assoc_Groups(i))
            End If

        Next
        If tmp_list.Count = 0 Then
            'no values left
            mvarZWave_Assoc_Groups = Nothing
            Exit Sub
        End If

        mvarZWave_Assoc_Groups = tmp_list.ToArray

    End Sub

    ''' <summary>
    ''' Exposes and replaces the internal array reference directly, with no range or duplicate
    ''' checks.
    ''' </summary>
    Public Property ZWave_Assoc_Groups_Integer() As Integer()
        Get
            Return mvarZWave_Assoc_Groups
        End Get
        Set(ByVal value() As Integer)
            mvarZWave_Assoc_Groups = value
        End Set
    End Property

    Public ReadOnly Property ZWave_Assoc_Groups_Count() As Integer
        Get
            If mvarZWave_Assoc_Groups Is Nothing Then Return 0
            Return mvarZWave_Assoc_Groups.Length
        End Get
    End Property

    ''' <summary>
    ''' Parses a comma list into the group array, skipping blank fields. For example, "1, 2,,3"
    ''' gives [1,2,3]. Unlike ZWave_Assoc_Groups_Add_Group, this does no range check and no
    ''' duplicate removal.
    ''' </summary>
    Public WriteOnly Property ZWave_Assoc_Groups_SET_String() As String
        Set(ByVal value As String)
            Try
                If value Is Nothing Then value = ""
                If value.Trim = "" Then
                    mvarZWave_Assoc_Groups = Nothing
                    Exit Property
                End If
                Dim tempAssocGroups() As String
                Try
                    tempAssocGroups = Split(value, ",")
                Catch ex As Exception
                    tempAssocGroups = Nothing
                End Try
                If tempAssocGroups.Length < 1 Then
                    mvarZWave_Assoc_Groups = Nothing
                    Exit Property
                End If
                Dim newgroups As New List(Of Integer)
                For i As Integer = 0 To tempAssocGroups.Length - 1
                    If tempAssocGroups(i) Is Nothing Then tempAssocGroups(i) = ""
                    If tempAssocGroups(i).Trim <> "" Then
                        ' Val turns a non-numeric field into 0, and that 0 is stored as a group.
                        newgroups.Add(Val(tempAssocGroups(i).Trim))

                    End If
                Next
                If newgroups.Count = 0 Then
                    mvarZWave_Assoc_Groups = Nothing
                    Exit Property
                End If
                mvarZWave_Assoc_Groups = newgroups.ToArray
            Catch ex As Exception
                WriteMon("Groups_Set Error", Erl().ToString & ":=" & ex.Message)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Flag with no logic of its own; it is stored so callers can record that the group limits were
    ''' already read from the device.
    ''' </summary>
    Public Property ZWave_Got_Assoc_Group_Limits() As Boolean
        Get
            Return mvarZWave_Got_Assoc_Group_Limits
        End Get
        Set(ByVal value As Boolean)
            mvarZWave_Got_Assoc_Group_Limits = value
        End Set
    End Property

    ''' <summary>
    ''' Pipe-separated decimal bytes, such as "32|37|114". ZWave_Support_Bytes shares the same
    ''' array.
    ''' </summary>
    Public Property ZWave_Support_String() As String
        Get
            If mvarZWave_Support Is Nothing Then Return ""
            Dim tempreturn As String = ""
            For i As Integer = 0 To mvarZWave_Support.Length - 1
                If tempreturn.Length < 1 Then
                    tempreturn &= mvarZWave_Support(i).ToString
                Else
                    tempreturn &= "|" & mvarZWave_Support(i).ToString
                End If
            Next
            Return tempreturn
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                mvarZWave_Support = Nothing
                Return
            End If
            Try
                ' Empty fields are skipped, so "1||2" gives [1,2].
                Dim values As String() = Split(value, "|")
                If values Is Nothing Then
                    mvarZWave_Support = Nothing
                    Return
                End If
                If values.Length < 1 Then
                    mvarZWave_Support = Nothing
                    Return
                End If
                Dim support_array As New List(Of Byte)
                For i As Integer = 0 To values.Length - 1
                    If Not String.IsNullOrEmpty(values(i)) Then
                        ' CByte throws on a non-numeric field or a value above 255. The Catch then
                        ' logs it, and the array keeps its previous contents, because it is
                        ' replaced only after the loop finishes.
                        support_array.Add(CByte(values(i)))
                    End If

                Next
                mvarZWave_Support = support_array.ToArray

            Catch ex As Exception
                If String.IsNullOrEmpty(mvarname) Then mvarname = ""
                WriteMon("Error", "Exception in the device class setting the ZWave Support string value for device " & mvarname & " : " & ex.Message)
            End Try
        End Set

    End Property

    Public Property ZWave_Support_Bytes() As Byte()
        Get
            Return mvarZWave_Support
        End Get
        Set(ByVal value As Byte())
            mvarZWave_Support = value
        End Set
    End Property

    ''' <summary>
    ''' Same pipe-separated byte format and error handling as ZWave_Support_String, but backed by
    ''' the GRI array.
    ''' </summary>
    Public Property ZWave_GRI_String() As String
        Get
            If mvarZWave_GRI Is Nothing Then Return ""
            Dim tempreturn As String = ""
            For i As Integer = 0 To mvarZWave_GRI.Length - 1
                If tempreturn.Length < 1 Then
                    tempreturn &= mvarZWave_GRI(i).ToString
                Else
                    tempreturn &= "|" & mvarZWave_GRI(i).ToString
                End If
            Next
            Return tempreturn
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                mvarZWave_GRI = Nothing
                Return
            End If
            Try
                Dim values As String() = Split(value, "|")
                If values Is Nothing Then
                    mvarZWave_GRI = Nothing
                    Return
                End If
                If values.Length < 1 Then
                    mvarZWave_GRI = Nothing
                    Return
                End If
                Dim GRI_array As New List(Of Byte)
                For i As Integer = 0 To values.Length - 1
                    If Not String.IsNullOrEmpty(values(i)) Then
                        GRI_array.Add(CByte(values(i)))
                    End If

                Next
                mvarZWave_GRI = GRI_array.ToArray

            Catch ex As Exception
                If String.IsNullOrEmpty(mvarname) Then mvarname = ""

                WriteMon("Error", "Exception in the device class setting the GRI string value for device " & mvarname & " : " & ex.Message)
            End Try
        End Set

    End Property

    Public Property ZWave_GRI_Bytes() As Byte()
        Get
            Return mvarZWave_GRI
        End Get
        Set(ByVal value As Byte())
            mvarZWave_GRI = value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns a null field into "" and the setter ignores Nothing, so readers always get
    ''' a string.
    ''' </summary>
    Public Property ZWave_Node_Version() As String
        Get
            If mvarZWave_Node_Version Is Nothing Then
                mvarZWave_Node_Version = ""
            End If
            Return mvarZWave_Node_Version
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Return
            mvarZWave_Node_Version = Value
        End Set
    End Property

    Public Property zwave_max_groups() As Integer
        Get
            zwave_max_groups = mvarzwave_max_groups
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            Else
                mvarzwave_max_groups = value
            End If
        End Set
    End Property


    Public Property zwave_scene_button() As Integer
        Get
            Return mvarzwave_scene_button
        End Get
        Set(ByVal value As Integer)
            mvarzwave_scene_button = value
        End Set
    End Property

    Public Property ZWave_Scene_Manual() As String
        Get
            Return mvarzwave_scene_manual
        End Get
        Set(ByVal value As String)
            mvarzwave_scene_manual = value
        End Set
    End Property

    Public Property ZWave_Scene_Named() As String
        Get
            Return mvarzwave_scene_name
        End Get
        Set(ByVal value As String)
            mvarzwave_scene_name = value
        End Set
    End Property

    Public Property ZWave_Scene_Is_Manual() As Boolean
        Get
            Return mvarzwave_scene_is_manual
        End Get
        Set(ByVal value As Boolean)
            mvarzwave_scene_is_manual = value
        End Set
    End Property

    Public Property ZWave_Scene_Number() As Integer
        Get
            Return mvarzwave_scene_number
        End Get
        Set(ByVal value As Integer)
            mvarzwave_scene_number = value
        End Set
    End Property


    Public Property zwave_MFG_ID() As Integer
        Get
            Return mvarMFG_ID
        End Get
        Set(ByVal value As Integer)
            mvarMFG_ID = value
        End Set
    End Property

    Public Property zwave_MFG_Prod_Type() As Integer
        Get
            Return mvarMFG_Prod_Type
        End Get
        Set(ByVal value As Integer)
            mvarMFG_Prod_Type = value
        End Set
    End Property

    Public Property zwave_MFG_Prod_ID() As Integer
        Get
            Return mvarMFG_Prod_ID
        End Get
        Set(ByVal value As Integer)
            mvarMFG_Prod_ID = value
        End Set
    End Property

    Public Property Poll_Failures() As Short
        Get
            Return mvarPoll_Failures
        End Get
        Set(ByVal value As Short)
            mvarPoll_Failures = value
        End Set
    End Property

    Public Property SortTime() As String
        Get
            Return mvarSortTime
        End Get
        Set(ByVal value As String)
            mvarSortTime = value
        End Set
    End Property

    Public Property SortString() As String
        Get
            Return mvarSortString
        End Get
        Set(ByVal value As String)
            mvarSortString = value
        End Set
    End Property

    Public Property SortCode() As String
        Get
            Return mvarSortCode
        End Get
        Set(ByVal value As String)
            mvarSortCode = value
        End Set
    End Property

    Public Property graphics() As String
        Get
            Return mvargraphics
        End Get
        Set(ByVal value As String)
            mvargraphics = value
        End Set
    End Property

    Public Property UserNote() As String
        Get
            Return mvarUserNote
        End Get
        Set(ByVal value As String)
            mvarUserNote = value
        End Set
    End Property

    Public Property zwave_polltimer() As Integer
        Get
            zwave_polltimer = mvarzwave_polltimer
        End Get
        Set(ByVal Value As Integer)
            mvarzwave_polltimer = Value
        End Set
    End Property

    ''' <summary>
    ''' Negative poll rates are clamped to 0 before being stored.
    ''' </summary>
    Public Property zwave_pollrate() As Integer
        Get
            zwave_pollrate = mvarzwave_pollrate
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                value = 0
            End If
            mvarzwave_pollrate = value
        End Set
    End Property

    Public Property zwave_nodetype() As ZW_Constants.ZW_GENERIC_DEVICE_CLASS
        Get
            zwave_nodetype = mvarzwave_nodetype
        End Get
        Set(ByVal Value As ZW_Constants.ZW_GENERIC_DEVICE_CLASS)
            mvarzwave_nodetype = Value
        End Set
    End Property

    Public Property zwave_nodeid() As Short
        Get
            zwave_nodeid = mvarzwave_nodeid
        End Get
        Set(ByVal Value As Short)
            mvarzwave_nodeid = Value
        End Set
    End Property

    Public Property CustomStatus() As CustomStatus
        Get
            CustomStatus = mvarCustomStatus
        End Get
        Set(ByVal Value As CustomStatus)
            mvarCustomStatus = Value
        End Set
    End Property

    Public Property supports_cool_setpoint() As Boolean
        Get
            supports_cool_setpoint = mvarsupports_cool_setpoint
        End Get
        Set(ByVal Value As Boolean)
            mvarsupports_cool_setpoint = Value
        End Set
    End Property

    Public Property values() As String
        Get
            values = mvarvalues
        End Get
        Set(ByVal Value As String)
            mvarvalues = Value
        End Set
    End Property

    Public Property buttons() As String
        Get
            buttons = mvarbuttons
        End Get
        Set(ByVal Value As String)
            mvarbuttons = Value
        End Set
    End Property

    Public Property ui_action() As String
        Get
            ui_action = mvarui_action
        End Get
        Set(ByVal Value As String)
            mvarui_action = Value
        End Set
    End Property

    Public Property iomisc() As String
        Get
            iomisc = mvariomisc
        End Get
        Set(ByVal Value As String)
            mvariomisc = Value
        End Set
    End Property

    Public Property iotype() As Short
        Get
            iotype = mvariotype
        End Get
        Set(ByVal Value As Short)
            mvariotype = Value
        End Set
    End Property

    Public Property [interface]() As String
        Get
            [interface] = mvarinterface
        End Get
        Set(ByVal Value As String)
            mvarinterface = Value
        End Set
    End Property

    Public Property tag1() As Short
        Get
            tag1 = mvartag1
        End Get
        Set(ByVal Value As Short)
            mvartag1 = Value
        End Set
    End Property

    Public Property tag() As Short
        Get
            tag = mvartag
        End Get
        Set(ByVal Value As Short)
            mvartag = Value
        End Set
    End Property

    Public Property time_off() As Integer
        Get
            time_off = mvartime_off
        End Get
        Set(ByVal Value As Integer)
            mvartime_off = Value
        End Set
    End Property

    Public Property time_on() As Integer
        Get
            time_on = mvartime_on
        End Get
        Set(ByVal Value As Integer)
            mvartime_on = Value
        End Set
    End Property

    Public Property sldim() As Short
        Get
            sldim = mvarsldim
        End Get
        Set(ByVal Value As Short)
            mvarsldim = Value
        End Set
    End Property

    Public Property dev_type_string() As String
        Get
            dev_type_string = mvardev_type_string
        End Get
        Set(ByVal Value As String)
            mvardev_type_string = Value
        End Set
    End Property

    ''' <summary>
    ''' Raw bit field that MISC_Check tests against single flags.
    ''' </summary>
    Public Property misc() As Integer
        Get
            misc = mvarmisc
        End Get
        Set(ByVal Value As Integer)
            mvarmisc = Value
        End Set
    End Property

    Public Property ref() As Integer
        Get
            ref = mvarref
        End Get
        Set(ByVal Value As Integer)
            mvarref = Value
        End Set
    End Property

    ''' <summary>
    ''' Both the getter and the setter log a deprecation warning when gAPIWarning is set, then read
    ''' or write the stored value as normal.
    ''' </summary>
    Public Property status() As Integer
        Get
            Try
                If String.IsNullOrEmpty(mvarname) Then
                    ' With no name, the warning names the device by house code and device code,
                    ' and a null code is replaced with "" first. Any exception while logging is
                    ' swallowed so the value is still returned.
                    If String.IsNullOrEmpty(mvarhc) Then mvarhc = ""
                    If String.IsNullOrEmpty(mvardc) Then mvardc = ""
                    If gAPIWarning Then WriteMon("Warning", "'status' property on device at address " & mvarhc & mvardc & " was accessed - this property has been deprecated and should not be used.")
                Else
                    If gAPIWarning Then WriteMon("Warning", "'status' property on device " & DeviceName(Me) & " was accessed - this property has been deprecated and should not be used.")
                End If
            Catch

            End Try
            Return mvarstatus
        End Get
        Set(ByVal Value As Integer)
            ' Same warning logic as the getter. The assignment below runs even if logging fails.
            Try
                If String.IsNullOrEmpty(mvarname) Then
                    If String.IsNullOrEmpty(mvarhc) Then mvarhc = ""
                    If String.IsNullOrEmpty(mvardc) Then mvardc = ""
                    If gAPIWarning Then WriteMon("Warning", "'status' property on device at address " & mvarhc & mvardc & " was accessed - this property has been deprecated and should not be used.")
                Else
                    If gAPIWarning Then WriteMon("Warning", "'status' property on device " & DeviceName(Me) & " was accessed - this property has been deprecated and should not be used.")
                End If
            Catch

            End Try
            mvarstatus = Value
        End Set
    End Property

    Public Property status_support() As Boolean
        Get
            status_support = mvarstatus_support
        End Get
        Set(ByVal Value As Boolean)
            mvarstatus_support = Value
        End Set
    End Property

    Public Property can_dim() As Boolean
        Get
            can_dim = mvarcan_dim
        End Get
        Set(ByVal Value As Boolean)
            mvarcan_dim = Value
        End Set
    End Property

    Public Property location() As String
        Get
            If IsReference(mvarlocation) Then
                Return mvarlocation
            Else
                Return mvarlocation
            End If
        End Get
        Set(ByVal Value As String)
            'Get the original value
            Dim original_value As String = ""
            ' The old value is captured uppercased and trimmed, so a change that differs only in
            ' letter case or outer spaces fires no callback, even though the new text is stored.
            original_value = mvarlocation.ToUpper.Trim
            If IsReference(Value) And Not TypeOf Value Is String Then
                'just assign the value
                mvarlocation = Value
            Else
                'strip the value of any HTML
                mvarlocation = StripHTML(Value, False).Replace("'", "").Replace("""", "")
            End If
            ' The stored value has already been updated before this check, so suppression skips
            ' only the notification and not the change.
            If suppress_change_callbacks = True Then Exit Property
            'if the property has changed and we have the reference number and a pointer to the homeseer class
            'then fire the change callback
            If original_value = mvarlocation.ToUpper.Trim Then Exit Property
            'call the update method and update the ref if there is a reflist
            If hsobj Is Nothing Then Exit Property
            ' Any exception from the late-bound callback is swallowed, so a failed notification
            ' never undoes the new location.
            Try

                hsobj.Set_HSEvent_CG_Callback(0, mvarref, 3)
            Catch

            End Try
        End Set
    End Property

    Public Property location2() As String
        Get

            If mvarlocation2 Is Nothing Then Return ""
            Return mvarlocation2
        End Get
        Set(ByVal Value As String)

            Dim original_value As String = ""
            'Get the original value
            original_value = mvarlocation2.ToUpper.Trim
            ' The value is passed through StripHTML, and then every single and double quote is
            ' removed. For example, Hall "A" is stored as Hall A.
            mvarlocation2 = StripHTML(Value, False).Replace("'", "").Replace("""", "")
            If suppress_change_callbacks = True Then Exit Property
            'if the property has changed and we have the reference number and a pointer to the homeseer class
            'then fire the change callback
            If original_value = mvarlocation2.ToUpper.Trim Then Exit Property

            ' The callback is skipped when no host object is set, and its exceptions are swallowed
            ' as in location.
            If hsobj Is Nothing Then Exit Property
            Try

                hsobj.Set_HSEvent_CG_Callback(0, mvarref, 3)
            Catch

            End Try
            'call the update method and update the ref if there is a reflist

        End Set
    End Property

    Public Property Name() As String
        Get
            If mvarname Is Nothing Then Return ""
            Return mvarname
        End Get
        Set(ByVal Value As String)

            Dim original_value As String = ""
            'Get the original value
            original_value = mvarname.ToUpper.Trim
            ' Same processing as location2: StripHTML first, then quotes removed. The old and new
            ' values are compared without regard to case or outer spaces.
            mvarname = StripHTML(Value, False).Replace("'", "").Replace("""", "")
            If suppress_change_callbacks = True Then Exit Property
            'if the property has changed and we have the reference number and a pointer to the homeseer class
            'then fire the change callback
            If original_value = mvarname.ToUpper.Trim Then Exit Property
            If hsobj Is Nothing Then Exit Property
            Try

                hsobj.Set_HSEvent_CG_Callback(0, Me.mvarref, 3)
            Catch

            End Try
            'call the update method and update the ref if there is a reflist

        End Set
    End Property

    Public Property dc() As String
        Get
            dc = mvardc
        End Get
        Set(ByVal Value As String)
            ' Null, empty and out-of-range codes are rejected. An error is written to the host log
            ' if it is present, and the previous device code is kept.
            Dim original_value As String
            original_value = mvardc
            If Value Is Nothing Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", cannot have a null or empty device code. Returning to " & mvardc)
                End If
                Exit Property
            End If
            If Value = "" Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", cannot have a null or empty device code. Returning to " & mvardc)

                End If
                Exit Property
            End If

            ' ValidDC uses Val, so "5x" passes and is stored as "5x", because the raw Value, not
            ' the parsed number, is assigned below.
            If ValidDC(Value) = False Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", device code is outside of the range 1 - " & 99.ToString & ".")
                End If
                Exit Property
            End If
            'just assign the value
            mvardc = Value
            ' This runs only for a real change and with hsobj present. Set_MR_X10Codes is called
            ' when a house code is set, and it is called before the change callback.
            Try
                'Call the update method
                If original_value <> Value Then
                    If Not hsobj Is Nothing Then
                        ' Here the callback is nested inside the house code check, so a device
                        ' with an empty house code gets no notification at all.
                        If mvarhc <> "" Then
                            'Update housecodes for X10 devices
                            hsobj.Set_MR_X10Codes()

                            If suppress_change_callbacks = False Then
                                Try
                                    hsobj.Set_HSEvent_CG_Callback(0, mvarref, 3)
                                Catch ex As Exception
                                    'do nothing
                                End Try
                            End If
                        End If
                    End If
                End If
            Catch

            End Try
        End Set
    End Property

    ''' <summary>
    ''' The value is checked by ValidHC and stored trimmed and uppercased. Rejected input is logged
    ''' through hsobj, if it is present, and the old code stays.
    ''' </summary>
    Public Property hc() As String
        Get
            hc = mvarhc
        End Get
        Set(ByVal Value As String)

            Dim original_value As String
            original_value = mvarhc
            If Value Is Nothing Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", cannot have a null or empty house code. Returning to " & mvarhc)
                End If
                Exit Property
            End If
            If Value = "" Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", cannot have a null or empty house code. Returning to " & mvarhc)
                End If
                Exit Property
            End If
            If ValidHC(Value) = False Then
                If hsobj IsNot Nothing Then
                    hsobj.WriteLog("Error", "DeviceClass error for " & mvarname & ", invalid housecode.  Reverting to the previous value.")
                End If
                Exit Property
            End If
            'just assign the value
            mvarhc = Value.Trim.ToUpper

            'Call the update method
            Try
                ' Both sides are compared in upper case, so changing "a" to "A" is no change and
                ' triggers nothing.
                If mvarhc <> original_value.ToUpper Then
                    If IsNothing(hsobj) Then Exit Property
                    ' Set_MR_X10Codes runs only when a device code exists. The callback below,
                    ' unlike in dc, fires whether or not a device code is set.
                    If mvardc <> "" Then
                        'Update housecodes for X10 devices
                        hsobj.Set_MR_X10Codes()

                    End If
                    ' Suppression blocks only the callback here. Set_MR_X10Codes above has already
                    ' run regardless of suppress_change_callbacks.
                    If suppress_change_callbacks = False Then
                        Try
                            hsobj.Set_HSEvent_CG_Callback(0, mvarref, 3)
                        Catch ex As Exception
                            'do nothing
                        End Try
                    End If

                End If
            Catch

            End Try

        End Set
    End Property


End Class
End Namespace
