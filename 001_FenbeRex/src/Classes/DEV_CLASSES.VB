Option Strict On
Option Explicit On
Imports System


Namespace Classes
<ComClass("1387B7D0-F60B-4B7C-8B7A-5E38E946F276","AB03D026-A91D-468D-9303-EF43C5988274","D7D2B803-6243-4411-8024-492E79883217")> Public Class devfunc
    Inherits System.MarshalByRefObject

    Public Const ClassId As String = "1387B7D0-F60B-4B7C-8B7A-5E38E946F276"
    Public Const InterfaceId As String = "AB03D026-A91D-468D-9303-EF43C5988274"
    Public Const EventsId As String = "D7D2B803-6243-4411-8024-492E79883217"

    Private mvardevid As Single
    Private mvarfunc As Short
    Private mvardim_percent As Short
    Private mvardimto As Short
    Private mvarsecs_delay As Integer
    Private mvartag As String
    Private mvareprom_address As Short
    Private mvarnew_string As String

    Public setpoint_action As setpoint_values

    Enum setpoint_values
        heat
        cool
    End Enum

    Public Property new_string() As String
        Get

            new_string = mvarnew_string

        End Get

        Set(ByVal Value As String)

            mvarnew_string = Value

        End Set

    End Property

    Public Property eprom_address() As Short
        Get

            eprom_address = mvareprom_address

        End Get

        Set(ByVal Value As Short)

            mvareprom_address = Value

        End Set

    End Property



    Public Property tag() As String
        Get
            If IsReference(mvartag) Then
                tag = CType(mvartag, String)
            Else
                tag = mvartag
            End If
        End Get
        Set(ByVal Value As String)
            If IsReference(Value) And Not TypeOf Value Is String Then
                mvartag = CType(Value, String)
            Else
                mvartag = Value
            End If
        End Set
    End Property

    Public Property secs_delay() As Integer
        Get
            secs_delay = mvarsecs_delay
        End Get
        Set(ByVal Value As Integer)
            mvarsecs_delay = Value
        End Set
    End Property

    Public Property dimto() As Short
        Get

            dimto = mvardimto

        End Get

        Set(ByVal Value As Short)

            mvardimto = Value

        End Set

    End Property

    Public Property dim_percent() As Short
        Get

            dim_percent = mvardim_percent

        End Get

        Set(ByVal Value As Short)

            mvardim_percent = Value

        End Set

    End Property

    Public Property func() As Short
        Get

            func = mvarfunc

        End Get

        Set(ByVal Value As Short)

            mvarfunc = Value

        End Set

    End Property

    Public Property devid() As Single
        Get

            devid = mvardevid

        End Get

        Set(ByVal Value As Single)

            mvardevid = Value

        End Set

    End Property


End Class
Public Class DeviceType
    Private mvardev_type As String
    Private mvarattributes As Integer
    Private mvarref As Integer
    Private mvarscript As String


    Public Property script() As String
        Get

            script = mvarscript

        End Get

        Set(ByVal Value As String)

            mvarscript = Value

        End Set

    End Property

    Public Property [ref]() As Integer
        Get

            [ref] = mvarref

        End Get

        Set(ByVal Value As Integer)

            mvarref = Value

        End Set

    End Property

    Public Property Attributes() As Integer
        Get

            Attributes = mvarattributes

        End Get

        Set(ByVal Value As Integer)

            mvarattributes = Value

        End Set

    End Property

    Public Property dev_type() As String
        Get
            dev_type = mvardev_type

        End Get
        Set(ByVal Value As String)
            mvardev_type = Value

        End Set


    End Property

End Class


<ComClass("B4EBE171-74FC-439A-9567-7AAB7D87A4EA","F3FA0708-9635-4A80-BD5E-5BFB161FD486","506C955B-C545-469C-88BC-549CEF3C2089")> Public Class CustomStatus
    Inherits System.MarshalByRefObject

    Public Const ClassId As String = "B4EBE171-74FC-439A-9567-7AAB7D87A4EA"
    Public Const InterfaceId As String = "F3FA0708-9635-4A80-BD5E-5BFB161FD486"
    Public Const EventsId As String = "506C955B-C545-469C-88BC-549CEF3C2089"


    Private mvarstatus As Integer
    Private mvarItemStatus As Collection
    Public Property ItemStatus() As Collection
        Get

            ItemStatus = mvarItemStatus

        End Get

        Set(ByVal Value As Collection)

            mvarItemStatus = Value

        End Set

    End Property

    Public Property status() As Integer
        Get

            status = mvarstatus

        End Get

        Set(ByVal Value As Integer)

            mvarstatus = Value

        End Set

    End Property

End Class
Public Class EventClass

    Public zwave_scene_id As Integer
    Public Triggered As Boolean
    Public LastX10Q As System.Collections.Queue = New Queue
    Public EmailTriggerQ As System.Collections.Queue = New Queue
    Public action_index As Integer
    Public action_plugin_index As String = ""
    Public mail_trigger_index As Integer


    Public Property dev_value_time() As Integer
        Get
            Return mvardev_value_time
        End Get
        Set(ByVal Value As Integer)
            mvardev_value_time = Value
        End Set
    End Property
    Public Property evref() As Integer
        Get

            evref = mvar_evref

        End Get

        Set(ByVal Value As Integer)

            mvar_evref = Value

        End Set

    End Property

    Public Property UserNote() As String
        Get

            UserNote = mvarusernote

        End Get

        Set(ByVal Value As String)

            mvarusernote = Value

        End Set

    End Property

    Public Property IOMisc() As String
        Get

            IOMisc = mvariomisc

        End Get

        Set(ByVal Value As String)

            mvariomisc = Value

        End Set

    End Property


    Public Property retrigger_delay() As Integer
        Get

            retrigger_delay = mvarretrigger_delay

        End Get

        Set(ByVal Value As Integer)

            mvarretrigger_delay = Value

        End Set

    End Property


    Public Property Speak_Hosts() As String
        Get

            Speak_Hosts = mvarSpeak_Hosts

        End Get

        Set(ByVal Value As String)

            mvarSpeak_Hosts = Value

        End Set

    End Property


    Public Property last_trigger_time_valid() As Boolean
        Get

            last_trigger_time_valid = mvarlast_trigger_time_valid

        End Get

        Set(ByVal Value As Boolean)

            mvarlast_trigger_time_valid = Value

        End Set

    End Property
    Public Property last_trigger_time() As Date
        Get

            last_trigger_time = mvarlast_trigger_time

        End Get

        Set(ByVal Value As Date)

            mvarlast_trigger_time = Value

        End Set

    End Property


    Public Property source_line() As Short
        Get

            source_line = mvarsource_line

        End Get

        Set(ByVal Value As Short)

            mvarsource_line = Value

        End Set

    End Property


    Public Property pi_actions() As String
        Get

            pi_actions = mvarpi_actions

        End Get

        Set(ByVal Value As String)

            mvarpi_actions = Value

        End Set

    End Property


    Public Property pi_trigger() As String
        Get

            pi_trigger = mvarpi_trigger

        End Get

        Set(ByVal Value As String)

            mvarpi_trigger = Value

        End Set

    End Property


    Public Property pi_trig_name() As String
        Get

            pi_trig_name = mvarpi_trig_name

        End Get

        Set(ByVal Value As String)

            mvarpi_trig_name = Value

        End Set

    End Property


    Public Property rec_last() As Date
        Get

            rec_last = mvarrec_last

        End Get

        Set(ByVal Value As Date)

            mvarrec_last = Value

        End Set

    End Property

    Public Property rec_mins() As Short
        Get

            rec_mins = mvarrec_mins

        End Get

        Set(ByVal Value As Short)

            mvarrec_mins = Value

        End Set

    End Property


    Public Property time_handled() As Boolean
        Get

            time_handled = mvartime_handled

        End Get

        Set(ByVal Value As Boolean)

            mvartime_handled = Value

        End Set

    End Property


    Public Property delete() As Boolean
        Get

            delete = mvardelete

        End Get

        Set(ByVal Value As Boolean)

            mvardelete = Value

        End Set

    End Property


    Public Property dtmf() As String
        Get

            dtmf = mvardtmf

        End Get

        Set(ByVal Value As String)

            mvardtmf = Value

        End Set

    End Property


    Public Property misc2() As Integer
        Get

            misc2 = mvarmisc2

        End Get

        Set(ByVal Value As Integer)

            mvarmisc2 = Value

        End Set

    End Property

    Public Property phone_line() As Short
        Get

            phone_line = mvarphone_line

        End Get

        Set(ByVal Value As Short)

            mvarphone_line = Value

        End Set

    End Property

    Public Property phone_event() As Short
        Get

            phone_event = mvarphone_event

        End Get

        Set(ByVal Value As Short)

            mvarphone_event = Value

        End Set

    End Property

    Public Property group() As String
        Get
            group = mvargroup

        End Get
        Set(ByVal Value As String)

            mvargroup = FenbeRex.Module1.StripHTML(Value, False).Replace("'", "").Replace(Chr(34), "")
        End Set

    End Property

    Public Property irmatch() As Short
        Get

            irmatch = mvarirmatch

        End Get

        Set(ByVal Value As Short)

            mvarirmatch = Value

        End Set

    End Property

    Public Property security_offset() As Short
        Get

            security_offset = mvarsecurity_offset

        End Get

        Set(ByVal Value As Short)

            mvarsecurity_offset = Value

        End Set

    End Property

    Public Property vcmd() As String
        Get

            vcmd = mvarvcmd

        End Get

        Set(ByVal Value As String)

            mvarvcmd = Value

        End Set

    End Property

    Public Property order() As Short
        Get

            order = mvarorder

        End Get

        Set(ByVal Value As Short)

            mvarorder = Value

        End Set

    End Property


    Public Property rec_secs_tmp() As Short
        Get
            rec_secs_tmp = mvarrec_secs_tmp

        End Get

        Set(ByVal Value As Short)
            mvarrec_secs_tmp = Value
        End Set

    End Property

    Public Property rec_secs() As Short
        Get

            rec_secs = mvarrec_secs

        End Get

        Set(ByVal Value As Short)

            mvarrec_secs = Value

        End Set

    End Property


    Public Property popfrom() As String
        Get

            popfrom = mvarpopfrom

        End Get

        Set(ByVal Value As String)

            mvarpopfrom = Value

        End Set


    End Property

    Public Property ev_offset_before() As Boolean
        Get

            ev_offset_before = mvarev_offset_before

        End Get

        Set(ByVal Value As Boolean)

            mvarev_offset_before = Value

        End Set

    End Property

    Public Property ev_conditions() As ArrayListSync
        Get

            ev_conditions = mvarev_conditions

        End Get

        Set(ByVal Value As ArrayListSync)

            mvarev_conditions = Value

        End Set

    End Property


    Public Property actions() As Collection
        Get

            actions = mvar_actions

        End Get

        Set(ByVal Value As Collection)

            mvar_actions = Value

        End Set

    End Property


    Public Property ev_trig_func() As Short
        Get

            ev_trig_func = mvarev_trig_func

        End Get

        Set(ByVal Value As Short)

            mvarev_trig_func = Value

        End Set

    End Property


    Public Property ev_days() As Short
        Get

            ev_days = mvarev_days

        End Get

        Set(ByVal Value As Short)

            mvarev_days = Value

        End Set

    End Property


    Public Property ev_offset() As String
        Get

            ev_offset = mvarev_offset

        End Get

        Set(ByVal Value As String)

            mvarev_offset = Value

        End Set

    End Property


    Public Property ev_abs_time() As trigger_type_values
        Get

            ev_abs_time = CType(mvarev_abs_time, trigger_type_values)

        End Get

        Set(ByVal Value As trigger_type_values)

            mvarev_abs_time = CType(Value, Short)

        End Set

    End Property


    Public Property Name() As String

        Get

            Name = Me.mvarname

        End Get

        Set(ByVal Value As String)
            mvarname = FenbeRex.Module1.StripHTML(Value, False).Replace("'", "").Replace(Chr(34), "")
        End Set

    End Property


    Public Property misc() As Integer
        Get

            misc = mvarmisc

        End Get

        Set(ByVal Value As Integer)

            mvarmisc = Value

        End Set

    End Property


    Public Property ev_trig_dc() As String

        Get

            ev_trig_dc = mvarev_trig_dc

        End Get

        Set(ByVal Value As String)

            mvarev_trig_dc = Value

        End Set

    End Property


    Public Property ev_trig_hc() As String
        Get

            ev_trig_hc = mvarev_trig_hc

        End Get

        Set(ByVal Value As String)

            mvarev_trig_hc = Value

        End Set

    End Property


    Public Property ev_time() As String
        Get
            If IsReference(mvarev_time) Then
                ev_time = mvarev_time

            Else
                ev_time = mvarev_time

            End If

        End Get

        Set(ByVal Value As String)

            mvarev_time = Value

        End Set

    End Property
    Public Property ev_date() As String
        Get

            ev_date = mvarev_date

        End Get

        Set(ByVal Value As String)
            mvarev_date = Value
        End Set

    End Property


    Private mvar_evref As Integer
    Private mvar_actions As Collection = New Collection
    Private mvarev_conditions As ArrayListSync = New ArrayListSync
    Private mvarev_date As String = ""
    Private mvarev_time As String = ""
    Private mvarev_trig_hc As String = ""
    Private mvarev_trig_dc As String = ""
    Private mvarmisc As Integer
    Private mvarname As String = ""
    Private mvarev_abs_time As Short
    Private mvarev_offset As String = ""
    Private mvarev_days As Short
    Private mvarev_trig_func As Short
    Private mvarev_offset_before As Boolean
    Private mvarpopfrom As String = ""
    Private mvarrec_secs As Short
    Private mvarrec_secs_tmp As Short
    Private mvarorder As Short
    Private mvarvcmd As String = ""
    Private mvarsecurity_offset As Short
    Private mvarirmatch As Short
    Private mvargroup As String = ""
    Private mvarphone_event As Short
    Private mvarphone_line As Short
    Private mvarmisc2 As Integer
    Private mvardtmf As String = ""
    Private mvardelete As Boolean
    Private mvartime_handled As Boolean
    Private mvarSpeak_Hosts As String = ""
    Private mvarrec_mins As Short
    Private mvarrec_last As Date
    Private mvarpi_trig_name As String = ""
    Private mvarpi_trigger As String = ""
    Private mvarpi_actions As String = ""
    Private mvarsource_line As Short
    Private mvarlast_trigger_time As Date
    Private mvarlast_trigger_time_valid As Boolean
    Private mvarretrigger_delay As Integer
    Private mvarusernote As String = ""
    Private mvariomisc As String = ""
    Private mvardev_value_time As Integer = 0
End Class
<ComClass("06108F17-A2B3-410F-BE7E-0313073DD975","7239E8F9-B861-4162-B0CC-13DB4A9F6EF4","7B262672-DDA5-4C2C-85AF-C0601751500C")> Public Class EventConditionClass
    Inherits System.MarshalByRefObject

    Public Const ClassId As String = "06108F17-A2B3-410F-BE7E-0313073DD975"
    Public Const InterfaceId As String = "7239E8F9-B861-4162-B0CC-13DB4A9F6EF4"
    Public Const EventsId As String = "7B262672-DDA5-4C2C-85AF-C0601751500C"
    Private mvar_evref As Integer
    Private mvar_cond_order As Short

    Private mvar_cond_type As Short
    Private mvarcondition As Short
    Private mvartime As String = ""
    Private mvardev_ref As Single
    Private mvarorindex As Short
    Private mvarplugin As String = ""
    Private mvar_cond_parm1 As Integer
    Private mvar_cond_parm2 As Integer
    Private mvar_cond_parm3 As Integer
    Private mvar_cond_parm4 As Integer
    Private mvar_cond_value1 As String = ""
    Private mvar_cond_value2 As String = ""
    Private mvar_save_str As String = ""
    Private mvar_Temp_Flag As Boolean

    Public Property Temp_Flag() As Boolean
        Get

            Temp_Flag = mvar_Temp_Flag

        End Get

        Set(ByVal Value As Boolean)

            mvar_Temp_Flag = Value

        End Set

    End Property
    Public Property Save_String() As String
        Get

            Save_String = mvar_save_str

        End Get

        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            mvar_save_str = Value

        End Set

    End Property

    Public Property cond_parm1() As Integer
        Get

            cond_parm1 = mvar_cond_parm1

        End Get

        Set(ByVal Value As Integer)

            mvar_cond_parm1 = Value

        End Set

    End Property


    Public Property cond_parm2() As Integer
        Get

            cond_parm2 = mvar_cond_parm2

        End Get

        Set(ByVal Value As Integer)

            mvar_cond_parm2 = Value

        End Set

    End Property


    Public Property cond_parm3() As Integer
        Get

            cond_parm3 = mvar_cond_parm3

        End Get

        Set(ByVal Value As Integer)

            mvar_cond_parm3 = Value

        End Set

    End Property


    Public Property cond_parm4() As Integer
        Get

            cond_parm4 = mvar_cond_parm4

        End Get

        Set(ByVal Value As Integer)

            mvar_cond_parm4 = Value

        End Set

    End Property


    Public Property cond_value1() As String
        Get

            cond_value1 = mvar_cond_value1

        End Get

        Set(ByVal Value As String)

            mvar_cond_value1 = Value

        End Set

    End Property


    Public Property cond_value2() As String
        Get

            cond_value2 = mvar_cond_value2

        End Get

        Set(ByVal Value As String)

            mvar_cond_value2 = Value

        End Set

    End Property

    Public Property evref() As Integer
        Get

            evref = mvar_evref

        End Get

        Set(ByVal Value As Integer)

            mvar_evref = Value

        End Set

    End Property


    Public Property cond_order() As Short
        Get

            cond_order = mvar_cond_order

        End Get

        Set(ByVal Value As Short)

            mvar_cond_order = Value

        End Set

    End Property



    Public Property plugin() As String
        Get

            plugin = mvarplugin

        End Get

        Set(ByVal Value As String)

            mvarplugin = Value

        End Set

    End Property


    Public Property orindex() As Short
        Get

            orindex = mvarorindex

        End Get

        Set(ByVal Value As Short)

            mvarorindex = Value

        End Set

    End Property


    Public Property dev_ref() As Single
        Get

            dev_ref = mvardev_ref

        End Get

        Set(ByVal Value As Single)

            mvardev_ref = Value

        End Set

    End Property


    Public Property time() As String
        Get

            time = mvartime

        End Get

        Set(ByVal Value As String)

            mvartime = Value

        End Set

    End Property


    Public Property condition() As Short
        Get

            condition = mvarcondition

        End Get

        Set(ByVal Value As Short)

            mvarcondition = Value

        End Set

    End Property

    Public Property cond_type() As Short
        Get

            cond_type = mvar_cond_type

        End Get

        Set(ByVal Value As Short)

            mvar_cond_type = Value

        End Set

    End Property


End Class
<ComClass("50A8A534-D1E7-4D90-BEA4-72A7C4CE3844","B87B655A-45CF-4A4D-BDC4-314CA6987B78","E08B38E4-EFA1-4BF5-BFA3-B19D2BE8541B")> Public Class EventActionClass
    Inherits System.MarshalByRefObject

    Public Const ClassId As String = "50A8A534-D1E7-4D90-BEA4-72A7C4CE3844"
    Public Const InterfaceId As String = "B87B655A-45CF-4A4D-BDC4-314CA6987B78"
    Public Const EventsId As String = "E08B38E4-EFA1-4BF5-BFA3-B19D2BE8541B"

    Public Sub New()

        device_refs = ""
        device_string = ""
        speak_string = ""
        wave_file = ""
        audio_host = ""
        launch_application = ""
        launch_application_params = ""

        email_subject = ""
        email_body = ""
        email_from = ""
        email_attachment = ""
        email_to = ""
        infrared = ""
        script = ""
        dial_connection_name = ""
        pi_actions = ""
        cancel_event_name = ""
        run_event_ref_temp = ""
        speaker_message = ""
        speak_to_phone = True
        phone_greeting = ""
        phone_dial_number = ""
        phone_dial_speak = ""
        phone_ring_speak = ""
        device_command = 2



    End Sub

    Public evref As Integer
    Public action_order As Integer
    Public action_type As action_type_value
    Public device_refs As String
    Public device_dimval As Integer
    Public device_dimto As device_dimto_value

    Public device_string As String
    Public device_value As Integer
    Public device_secs_delay As Integer
    Public device_command As Integer
    Public speak_string As String
    Public wave_file As String
    Public audio_host As String
    Public audio_wait As Boolean
    Public therm_heat_setpoint As Integer
    Public therm_cool_setpoint As Integer
    Public therm_mode As Integer
    Public therm_action As action_thermostat_value
    Public launch_application As String
    Public launch_application_params As String
    Public email_subject As String
    Public email_body As String
    Public email_from As String
    Public email_attachment As String
    Public email_to As String
    Public infrared As String
    Public script As String
    Public dial_connection_name As String
    Public pi_actions As String
    Public wait_minutes As Integer
    Public wait_seconds As Integer
    Public wait_ms As Integer
    Public cancel_event_name As String
    Public delay_hours As Integer
    Public delay_minutes As Integer
    Public delay_seconds As Integer
    Public run_event_ref As Integer
    Public run_event_ref_temp As String


    Public script_wait As Boolean
    Public speaker_message As String
    Public script_single_instance As Boolean
    Public zwave_action_subtype As Integer
    Public zwave_action_ref As Integer
    Public zwave_action_int As Integer
    Public zwave_action_string As String

    Public phone_action As phone_action_values
    Public speak_to_phone As Boolean
    Public phone_ring_count As Integer
    Public phone_greeting As String
    Public phone_dial_number As String
    Public phone_dial_speak As String
    Public phone_ring_timeout As Integer
    Public phone_ring_speak As String
    Public phone_ring_on_time As Integer
    Public phone_ring_off_time As Integer
    Public phone_line_number As Integer
    Public Property prop_device_dimval() As Integer
        Get

            prop_device_dimval = device_dimval

        End Get

        Set(ByVal Value As Integer)

            device_dimval = Value

        End Set

    End Property

    Public Property prop_script() As String
        Get

            prop_script = script

        End Get

        Set(ByVal Value As String)

            script = Value

        End Set

    End Property

    Public Property prop_evref() As Integer
        Get

            prop_evref = evref

        End Get

        Set(ByVal Value As Integer)

            evref = Value

        End Set

    End Property

    Public Property prop_action_type() As Integer
        Get

            prop_action_type = CType(action_type, Integer)

        End Get

        Set(ByVal Value As Integer)

            action_type = CType(Value, action_type_value)

        End Set

    End Property
    Public Property prop_device_command() As Integer
        Get

            prop_device_command = device_command

        End Get

        Set(ByVal Value As Integer)

            device_command = Value

        End Set

    End Property
    Public Property prop_device_refs() As String
        Get

            prop_device_refs = device_refs

        End Get

        Set(ByVal Value As String)

            device_refs = Value

        End Set

    End Property
    Public Property prop_action_order() As Integer
        Get

            prop_action_order = action_order

        End Get

        Set(ByVal Value As Integer)

            action_order = Value

        End Set

    End Property

End Class
End Namespace
