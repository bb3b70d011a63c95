' Declares named integer codes for device limits, device commands, dim modes, trigger kinds,
' action kinds, thermostat actions and phone actions. No logic is here; each enum only fixes the
' numbers behind its names.
Namespace Classes
    ''' <summary>
    ''' Without an access modifier this enum is Friend, visible only inside this assembly. Its
    ''' values are not declared in ascending order and do not form a sequence.
    ''' </summary>
    Enum Device_Constants
        FIRST_HC = 35
        MAX_IO_CODES = 36
        MAX_DEVICE_CODES = 99
        FIRST_IO_CODE = 91
        IO_WRAP = 97
        MAX_HOUSE_CODES = 62
    End Enum

    ''' <summary>
    ''' The values have gaps (5 to 16, 16 to 19, 20 to 24), so they cannot be used as a contiguous
    ''' index or looped over by incrementing.
    ''' </summary>
    Enum device_command_value
        COMMAND_ALL_UNITS_OFF = 0
        COMMAND_ALL_LIGHTS_ON = 1
        COMMAND_ON = 2
        COMMAND_OFF = 3
        COMMAND_DIM = 4
        COMMAND_BRIGHT = 5
        COMMAND_DIM_TO_OFF = 16
        COMMAND_VALUE_SET = 19
        COMMAND_VALUE_INCREMENT = 20
        COMMAND_VALUE_DECREMENT = 24
    End Enum
    ''' <summary>
    ''' DIMTO_RELATIVE is 0, so an unset variable of this type reads as relative.
    ''' </summary>
    Public Enum device_dimto_value
        DIMTO_RELATIVE = 0
        DIMTO_ABSOLUTE = 1
        DIMTO_ABSOLUTE_BRIGHT = 2
    End Enum


    ''' <summary>
    ''' The values run without gaps from 0 to 14, and TYPE_TIME is the default.
    ''' </summary>
    Public Enum trigger_type_values
        TYPE_TIME = 0
        TYPE_SUNRISE = 1
        TYPE_SUNSET = 2
        TYPE_X10 = 3
        TYPE_CONDITION = 4
        TYPE_POP_MAIL = 5
        TYPE_RECURRING = 6
        TYPE_MANUAL = 7
        TYPE_IRMATCH = 8
        TYPE_SECURITY = 9
        TYPE_PHONE = 10
        TYPE_STATUS_CHANGE = 11
        TYPE_VALUE_CHANGE = 12
        TYPE_PLUGIN = 13
        TYPE_MANUAL_WCOND = 14
    End Enum

    ''' <summary>
    ''' No member is 0, so an unset variable of this type has a value that matches no name. After 22
    ''' the next value jumps to 99.
    ''' </summary>
    Public Enum action_type_value
        ACTION_DEVICE = 1
        ACTION_RUN_EVENT = 2
        ACTION_SPEAK = 3
        ACTION_WAVE_FILE = 4
        ACTION_SCRIPT = 5
        ACTION_INFRARED = 6
        ACTION_SEND_EMAIL = 7
        ACTION_THERMOSTAT = 8
        ACTION_DIAL_CONNECT = 9
        ACTION_DIAL_DISCONNECT = 10
        ACTION_WAIT = 11
        ACTION_CANCEL_EVENT = 12
        ACTION_REMOVE_DELAYED_DV = 13
        ACTION_REMOVE_DELAYED_EV = 14
        ACTION_SEND_MESSAGE = 15
        ACTION_LAUNCH_APP = 16
        ACTION_PAUSE_AUDIO = 17
        ACTION_UNPAUSE_AUDIO = 18
        ACTION_MUTE_AUDIO = 19
        ACTION_UNMUTE_AUDIO = 20
        ACTION_PHONE = 21
        ACTION_ZWAVE = 22
        ACTION_PLUGIN = 99
    End Enum

    ''' <summary>
    ''' This enum also starts at 1, so its default value of 0 matches no name.
    ''' </summary>
    Enum action_device
        ACTION_DEVICE_ON = 1
        ACTION_DEVICE_OFF = 2
        ACTION_DEVICE_DIM_TO_OFF = 3
        ACTION_DEVICE_DIM = 4
        ACTION_DEVICE_BRIGHTEN = 5
        ACTION_DEVICE_ABSOLUTE_LEVEL = 6
        ACTION_DEVICE_ALL_LIGHTS_ON = 7
        ACTION_DEVICE_ALL_LIGHTS_OFF = 8
        ACTION_DEVICE_ALL_UNITS_OFF = 9
        ACTION_DEVICE_SET_DISPLAY_STRING = 10
        ACTION_DEVICE_SET_VALUE = 11
    End Enum

    ''' <summary>
    ''' The values are implicit, running 0 to 11 in declaration order. Inserting or reordering
    ''' members shifts every later value.
    ''' </summary>
    Public Enum action_thermostat_value
        ACTION_THERM_SETMODE_OFF
        ACTION_THERM_SETMODE_HEAT
        ACTION_THERM_SETMODE_COOL
        ACTION_THERM_SETMODE_AUTO
        ACTION_THERM_SETPOINT_HEAT
        ACTION_THERM_SETPOINT_COOL
        ACTION_THERM_SETFAN_ON
        ACTION_THERM_SETFAN_AUTO
        ACTION_THERM_RAISE_HEAT_SETPOINT
        ACTION_THERM_LOWER_HEAT_SETPOINT
        ACTION_THERM_RAISE_COOL_SETPOINT
        ACTION_THERM_LOWER_COOL_SETPOINT
    End Enum

    ''' <summary>
    ''' NO_ACTION is 0, so it is the value of an unset variable.
    ''' </summary>
    Public Enum phone_action_values
        NO_ACTION = 0
        SET_RINGS_TO_ANSWER = 1
        SET_DEFAULT_GREETING = 2
        DIAL_NUMBER = 3
        RING_INTERNAL_PHONES = 4
    End Enum

End Namespace
