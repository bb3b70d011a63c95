Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System
Imports System.IO.Ports
Imports System.Timers.Timer


''' <summary>
''' Because this is a Module, every constant, enum and function in it can be used without
''' qualification anywhere in the FenbeRex namespace.
''' </summary>
Public Module ZW_Constants

    ''' <summary>
    ''' The two listening modes are separate bits, &amp;H20 and &amp;H40.
    ''' </summary>
    Public Const ZW_NODEINFO_FREQ_LISTENING_MODE_250ms As Byte = &H20
    Public Const ZW_NODEINFO_FREQ_LISTENING_MODE_1000ms As Byte = &H40
    ''' <summary>
    ''' SOF, ACK, NAK and CAN have the values of the ASCII control codes SOH, ACK, NAK and CAN.
    ''' </summary>
    Public Const SOF As Byte = &H1
    Public Const ACK As Byte = &H6
    Public Const NAK As Byte = &H15
    Public Const CAN As Byte = &H18
    Public Const REQUEST As Byte = &H0
    Public Const RESPONSE As Byte = &H1
    ''' <summary>
    ''' These are bit flags tested with And. CONTROLLER_STATUS and SECONDARY_CTRL are both &amp;H4,
    ''' so testing either name checks the same bit.
    ''' </summary>
    Public Const GET_INIT_DATA_FLAG_SLAVE_API As Byte = &H1
    Public Const GET_INIT_DATA_FLAG_TIMER_SUPPORT As Byte = &H2
    Public Const GET_INIT_DATA_FLAG_CONTROLLER_STATUS As Byte = &H4
    Public Const GET_INIT_DATA_FLAG_SECONDARY_CTRL As Byte = &H4
    Public Const GET_INIT_DATA_FLAG_IS_SUC As Byte = &H8
    Public Const SWITCHED_ON As Byte = &HFF
    Public Const SWITCHED_OFF As Byte = &H0

    ''' <summary>
    ''' Node IDs 1 to 232 inclusive are valid; 0 and anything above 232 are not. InvalidNode below
    ''' is its exact negation, so a range change must be made in both.
    ''' </summary>
    Public Function ValidNode(ByVal NodeID As Integer) As Boolean
        If NodeID < 1 Or NodeID > 232 Then Return False
        Return True
    End Function

    Public Function InvalidNode(ByVal NodeID As Integer) As Boolean
        If NodeID < 1 Or NodeID > 232 Then Return True
        Return False
    End Function
#Region "Zwave Device: OPCODES"
    ''' <summary>
    ''' After normalPower = 0 the members count up without explicit values, so minus1dB is 1,
    ''' minus9dB is 9 and minPower is 10. Inserting a member shifts every later value.
    ''' </summary>
    Public Enum ZW_Powerlevel
        normalPower = 0             '/* Normal RF Tx Powerlevel */
        minus1dB
        minus2dB
        minus3dB
        minus4dB
        minus5dB
        minus6dB
        minus7dB
        minus8dB
        minus9dB
        minPower
    End Enum

    <Serializable()>
    Public Enum new_controller_values
        NEW_CTRL_STATE_SEND = 1                ' Send NEW_CTRL command to a new secondary controller to offer associate to NEW_CTRL network
        NEW_CTRL_STATE_RECEIVE = 2    '/* Receive NEW_CTRL comand from a secondary and associate to NEW_CTRL network */
        NEW_CTRL_STATE_STOP_OK = 3        '/* No primary controller found. Halt NEW_CTRL state to allow this new secondary controller to assume another role */
        NEW_CTRL_STATE_STOP_FAIL = 4    '/* The primary controller failed to receive Home ID. Halt NEW_CTRL state to allow this new secondary controller to assume another role */
        NEW_CTRL_STATE_ABORT = 5    '/* Used to abort NEW_CTRL state in the protocol. */
        NEW_CTRL_STATE_CHANGE = 6
        NEW_CTRL_STATE_DELETE = 7
        NEW_CTRL_STATE_MAKE_NEW = 8
    End Enum

    ''' <summary>
    ''' Enumeration Values for the Remove Node command.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum remove_node_status_values
        ''' <summary>
        ''' Besides the codes in CB_RemoveNodeFromNetwork, this enum has STARTING (0), PROTOCOL_DONE
        ''' (5) and ABORTED (8). The codes the two share use the same numbers.
        ''' </summary>
        REMOVE_NODE_STATUS_STARTING = 0
        'The current status of the adding or removing of nodes to the Z-Wave network
        '/* Listening controller is ready to learn, use LEDs to inform user */
        REMOVE_NODE_STATUS_LEARN_READY = 1
        '/* Node has been found, ready for add/remove/replicate operation. User should stop button  */
        REMOVE_NODE_STATUS_NODE_FOUND = 2
        '/* Slave node is adding/removing - user should keep the button pressed until adding/removing stops */
        REMOVE_NODE_STATUS_REMOVING_SLAVE = 3
        '/* Controller is adding/removing - user should keep the button pressed until adding/removing stops */
        REMOVE_NODE_STATUS_REMOVING_CONTROLLER = 4
        '/* Protocol is done - remove node status is done*/
        REMOVE_NODE_STATUS_PROTOCOL_DONE = 5
        '/*  Operation is done, button can be released, write out error, ZW_REMOVE_NODE_STATUS_DONE == ZW_REMOVE_NODE_STATUS_PROTOCOL_DONE */
        REMOVE_NODE_STATUS_DONE = 6
        '/* Adding/removing has failed, write out an error */
        REMOVE_NODE_STATUS_FAILED = 7
        '/* The stop learn mode successfully aborted the process of including/excluding a node. */
        REMOVE_NODE_STATUS_ABORTED = 8
    End Enum
    ''' <summary>
    ''' The values of Adding a node to the network.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum new_node_status_values
        ''' <summary>
        ''' The numbers match CB_AddNodeToNetwork. ADD_NODE_STATUS_ADDING_NODE here and
        ''' ADD_NODE_STATUS_ADDING_SLAVE there are both 3.
        ''' </summary>
        ADD_NODE_STATUS_STARTING = 0
        'The current status of the adding or removing of nodes to the Z-Wave network
        '/* Listening controller is ready to learn, use LEDs to inform user */
        ADD_NODE_STATUS_LEARN_READY = 1
        '/* Node has been found, ready for add/remove/replicate operation. User should stop button  */
        ADD_NODE_STATUS_NODE_FOUND = 2
        '/* Slave node is adding/removing - user should keep the button pressed until adding/removing stops */
        ADD_NODE_STATUS_ADDING_NODE = 3
        '/* Controller is adding/removing - user should keep the button pressed until adding/removing stops */
        ADD_NODE_STATUS_ADDING_CONTROLLER = 4
        '/* Protocol is done - add node status is done*/
        ADD_NODE_STATUS_PROTOCOL_DONE = 5
        '/*  Operation is done, button can be released, write out error, ADD_NODE_STATUS_DONE == ADD_NODE_STATUS_PROTOCOL_DONE */
        ADD_NODE_STATUS_DONE = 6
        '/* Adding/removing has failed, write out an error */
        ADD_NODE_STATUS_FAILED = 7
        ADD_NODE_STATUS_ABORTED = 8
    End Enum
    ''' <summary>
    ''' Same values 1-6 as MD_AddNodeToNetwork, without the mode mask and the high-power option.
    ''' </summary>
    <Serializable()>
    Public Enum new_node_values
        ADD_NODE_ANY = 1
        ADD_NODE_CONTROLLER = 2
        ADD_NODE_SLAVE = 3
        ADD_NODE_EXISTING = 4
        ADD_NODE_STOP = 5
        ADD_NODE_STOP_FAILED = 6
    End Enum
#Region "Ripped from Pridevex core ZWLib.H"
    ''' <summary>
    ''' Every function ID has an explicit value, so member order has no effect; the &amp;H60 block
    ''' sits before the &amp;H50 block. A new member needs its own explicit value.
    ''' </summary>
    <Serializable()>
    Public Enum FUNC_ID As Integer
        ' Serial API Commands
        FUNC_ID_SERIAL_API_GET_INIT_DATA = (&H2)
        FUNC_ID_SERIAL_API_APPL_NODE_INFORMATION = (&H3)
        FUNC_ID_APPLICATION_COMMAND_HANDLER = (&H4)
        FUNC_ID_ZW_GET_CONTROLLER_CAPABILITIES = (&H5)
        FUNC_ID_SERIAL_API_SET_TIMEOUTS = (&H6)
        FUNC_ID_SERIAL_API_GET_CAPABILITIES = (&H7)
        FUNC_ID_SERIAL_API_SOFT_RESET = (&H8)

        ' Z-Wave API Commands in alphabetical order
        FUNC_ID_ZW_SET_RF_RECEIVE_MODE = (&H10)
        FUNC_ID_ZW_SET_SLEEP_MODE = (&H11)
        FUNC_ID_ZW_SEND_NODE_INFORMATION = (&H12)
        FUNC_ID_ZW_SEND_DATA = (&H13)
        FUNC_ID_ZW_SEND_DATA_MULTI = (&H14)
        FUNC_ID_ZW_GET_VERSION = (&H15)
        FUNC_ID_ZW_SEND_DATA_ABORT = (&H16)
        FUNC_ID_ZW_RF_POWER_LEVEL_SET = (&H17)
        FUNC_ID_ZW_SEND_DATA_META = (&H18)
        FUNC_ID_ZW_RESERVED_SD = (&H19)
        FUNC_ID_ZW_RESERVED_SDM = (&H1A)
        FUNC_ID_ZW_RESERVED_SRI = (&H1B)
        FUNC_ID_ZW_GET_RANDOM = (&H1C)

        ' Memory commands
        FUNC_ID_MEMORY_GET_ID = (&H20)
        FUNC_ID_MEMORY_GET_BYTE = (&H21)
        FUNC_ID_MEMORY_PUT_BYTE = (&H22)
        FUNC_ID_MEMORY_GET_BUFFER = (&H23)
        FUNC_ID_MEMORY_PUT_BUFFER = (&H24)
        FUNC_ID_SERIAL_API_GET_APPL_HOST_MEMORY_OFFSET = (&H25)

        FUNC_ID_CLOCK_SET = (&H30)
        FUNC_ID_CLOCK_GET = (&H31)
        FUNC_ID_CLOCK_CMP = (&H32)
        FUNC_ID_RTC_TIMER_CREATE = (&H33)
        FUNC_ID_RTC_TIMER_READ = (&H34)
        FUNC_ID_RTC_TIMER_DELETE = (&H35)
        FUNC_ID_RTC_TIMER_CALL = (&H36)

        ' Network Management Commands in alphabetical order
        FUNC_ID_ZW_SET_LEARN_NODE_STATE = (&H40)
        FUNC_ID_ZW_GET_NODE_PROTOCOL_INFO = (&H41)
        FUNC_ID_ZW_SET_DEFAULT = (&H42)
        FUNC_ID_ZW_NEW_CONTROLLER = (&H43)
        FUNC_ID_ZW_REPLICATION_COMMAND_COMPLETE = (&H44)
        FUNC_ID_ZW_REPLICATION_SEND_DATA = (&H45)
        FUNC_ID_ZW_ASSIGN_RETURN_ROUTE = (&H46)
        FUNC_ID_ZW_DELETE_RETURN_ROUTE = (&H47)
        FUNC_ID_ZW_REQUEST_NODE_NEIGHBOR_UPDATE = (&H48)
        ''' <summary>
        ''' APPLICATION_UPDATE and APPLICATION_CONTROLLER_UPDATE share &amp;H49. Either name matches
        ''' the same incoming byte, and Enum.ToString or GetName for &amp;H49 may return either one.
        ''' </summary>
        FUNC_ID_ZW_APPLICATION_UPDATE = (&H49)
        FUNC_ID_ZW_APPLICATION_CONTROLLER_UPDATE = (&H49)
        FUNC_ID_ZW_ADD_NODE_TO_NETWORK = (&H4A)
        FUNC_ID_ZW_REMOVE_NODE_FROM_NETWORK = (&H4B)
        FUNC_ID_ZW_CREATE_NEW_PRIMARY = (&H4C)
        FUNC_ID_ZW_CONTROLLER_CHANGE = (&H4D)
        FUNC_ID_ZW_RESERVED_FN = (&H4E)
        FUNC_ID_ZW_RESERVED_AR = (&H4F)

        FUNC_ID_ZW_REQUEST_NODE_INFO = (&H60)
        FUNC_ID_ZW_REMOVE_FAILED_NODE_ID = (&H61)
        FUNC_ID_ZW_IS_FAILED_NODE_ID = (&H62)
        FUNC_ID_ZW_REPLACE_FAILED_NODE = (&H63)

        FUNC_ID_ZW_SET_LEARN_MODE = (&H50)
        FUNC_ID_ZW_ASSIGN_SUC_RETURN_ROUTE = (&H51)
        FUNC_ID_ZW_ENABLE_SUC = (&H52)
        FUNC_ID_ZW_REQUEST_NETWORK_UPDATE = (&H53)
        FUNC_ID_ZW_SET_SUC_NODE_ID = (&H54)
        FUNC_ID_ZW_DELETE_SUC_RETURN_ROUTE = (&H55)
        FUNC_ID_ZW_GET_SUC_NODE_ID = (&H56)
        FUNC_ID_ZW_SEND_SUC_ID = (&H57)
        FUNC_ID_ZW_RESERVED_ASR = (&H58)
        FUNC_ID_ZW_REDISCOVERY_NEEDED = (&H59)


        ' Timer commands
        FUNC_ID_TIMER_START = (&H70)
        FUNC_ID_TIMER_RESTART = (&H71)
        FUNC_ID_TIMER_CANCEL = (&H72)
        FUNC_ID_TIMER_CALL = (&H73)

        ' Routing and priority based calls
        FUNC_ID_GET_ROUTING_TABLE_LINE = (&H80)
        FUNC_ID_GET_TX_COUNTER = (&H81)
        FUNC_ID_RESET_TX_COUNTER = (&H82)
        FUNC_ID_STORE_NODEINFO = (&H83)
        FUNC_ID_STORE_HOMEID = (&H84)
        FUNC_ID_LOCK_ROUTE_RESPONSE = (&H90)

        ' Serial API Commands
        FUNC_ID_SERIAL_API_APPL_SLAVE_NODE_INFORMATION = (&HA0)
        FUNC_ID_APPLICATION_SLAVE_COMMAND_HANDLER = (&HA1)
        FUNC_ID_ZW_SEND_SLAVE_NODE_INFORMATION = (&HA2)
        FUNC_ID_ZW_SEND_SLAVE_DATA = (&HA3)
        FUNC_ID_ZW_SET_SLAVE_LEARN_MODE = (&HA4)
        FUNC_ID_ZW_GET_VIRTUAL_NODES = (&HA5)
        FUNC_ID_ZW_IS_VIRTUAL_NODE = (&HA6)
        FUNC_ID_ZW_RESERVED_SSD = (&HA7)

        ' Other functions
        FUNC_ID_PWR_SETSTOPMODE = (&HB0)
        FUNC_ID_PWR_CLK_PD = (&HB1)
        FUNC_ID_PWR_CLK_PUP = (&HB2)
        FUNC_ID_PWR_SELECT_CLK = (&HB3)
        FUNC_ID_ZW_SET_WUT_TIMEOUT = (&HB4)
        FUNC_ID_ZW_IS_WUT_KICKED = (&HB5)
        FUNC_ID_ZW_WATCHDOG_ENABLE = (&HB6)
        FUNC_ID_ZW_WATCHDOG_DISABLE = (&HB7)
        FUNC_ID_ZW_WATCHDOG_KICK = (&HB8)
        FUNC_ID_ZW_SET_EXT_INT_LEVEL = (&HB9)
        FUNC_ID_ZW_RF_POWER_LEVEL_GET = (&HBA)
        FUNC_ID_ZW_GET_NEIGHBOR_COUNT = (&HBB)
        FUNC_ID_ZW_ARE_NODES_NEIGHBOURS = (&HBC)
        FUNC_ID_ZW_TYPE_LIBRARY = (&HBD)
        FUNC_ID_ZW_SEND_TEST_FRAME = (&HBE)
        FUNC_ID_ZW_GET_PROTOCOL_STATUS = (&HBF)

        'RF testing mode
        FUNC_ID_ZW_SET_PROMISCUOUS_MODE = &HD0

        ' Proprietary functions
        FUNC_ID_PROPRIETARY_0 = &HF0
        FUNC_ID_PROPRIETARY_1 = &HF1
        FUNC_ID_PROPRIETARY_2 = &HF2
        FUNC_ID_PROPRIETARY_3 = &HF3
        FUNC_ID_PROPRIETARY_4 = &HF4
        FUNC_ID_PROPRIETARY_5 = &HF5
        FUNC_ID_PROPRIETARY_6 = &HF6
        FUNC_ID_PROPRIETARY_7 = &HF7
        FUNC_ID_PROPRIETARY_8 = &HF8
        FUNC_ID_PROPRIETARY_9 = &HF9
        FUNC_ID_PROPRIETARY_A = &HFA
        FUNC_ID_PROPRIETARY_B = &HFB
        FUNC_ID_PROPRIETARY_C = &HFC
        FUNC_ID_PROPRIETARY_D = &HFD
        FUNC_ID_PROPRIETARY_E = &HFE

        ' Unused
        FUNC_ID_UNKNOWN = &HFF
    End Enum
    Public Enum MD_SUC
        ZW_SUC_FUNC_BASIC_SUC = 0
        ZW_SUC_FUNC_NODEID_SERVER = 1
    End Enum

    ' Add node to network modes
    Public Enum MD_AddNodeToNetwork
        ADD_NODE_ANY = 1
        ADD_NODE_CONTROLLER = 2
        ADD_NODE_SLAVE = 3
        ADD_NODE_EXISTING = 4
        ADD_NODE_STOP = 5
        ADD_NODE_STOP_FAILED = 6
        ''' <summary>
        ''' Mode and option share one byte. The low nibble holds one of the modes 1-6, and
        ''' ADD_NODE_OPTION_HIGH_POWER is bit 7. Example: ADD_NODE_ANY Or ADD_NODE_OPTION_HIGH_POWER
        ''' = &amp;H81, and &amp;H81 And ADD_NODE_MODE_MASK gives back 1.
        ''' </summary>
        ADD_NODE_MODE_MASK = &HF
        ADD_NODE_OPTION_HIGH_POWER = &H80
    End Enum

    ' Remove node from network modes
    Public Enum MD_RemoveNodeFromNetwork
        ''' <summary>
        ''' No member takes 4. REMOVE_NODE_STOP is 5, the same as ADD_NODE_STOP.
        ''' </summary>
        REMOVE_NODE_ANY = 1          ' Remove any slave or controller node from the network)
        REMOVE_NODE_CONTROLLER = 2   ' Remove any controller from the network)
        REMOVE_NODE_SLAVE = 3        ' Remove specified slave node from the network)
        REMOVE_NODE_STOP = 5     ' Exit learn mode
    End Enum
    Public Enum CB_RemoveFailedNode
        ZW_NODE_OK = 0                        ' The failed node ID was not found in the routing table
        ZW_FAILED_NODE_REMOVED = 1             ' Failed node ID removed and added to the routing table empty list
        ZW_FAILED_NODE_NOT_REMOVED = 2    ' Failed node ID was not removed
        ZW_FAILED_NODE_REPLACE = 3    ' NOTE: NOT used: Failed node could not be removed and requires replacement by using ZW_ReplaceFailedNode
        ZW_FAILED_NODE_REPLACE_DONE = 4       ' NOTE: NOT used: Failed node is removed for eventual replacement by ZW_ReplaceFailedNode
        ZW_FAILED_NODE_REPLACE_FAILED = 5         ' NOTE: NOT used: Not used: Failed node could not be removed and cannot be replaced
    End Enum
    ' Return values of the remove failed node function
    Public Enum RT_RemoveFailedNode
        ''' <summary>
        ''' Two numbering schemes share this enum: 1-5 counting up, and &amp;H0-&amp;H20 as single
        ''' bits. They overlap in value. 2 is both NO_CALLBACK_FUNCTION and
        ''' ZW_NOT_PRIMARY_CONTROLLER, and 4 is both FAILED_NODE_REMOVE_PROCESS_BUSY and
        ''' ZW_NO_CALLBACK_FUNCTION. A raw code therefore maps to a name only when it is known which
        ''' scheme produced it.
        ''' </summary>
        NOT_PRIMARY_CONTROLLER = 1
        NO_CALLBACK_FUNCTION = 2
        FAILED_NODE_NOT_FOUND = 3
        FAILED_NODE_REMOVE_PROCESS_BUSY = 4
        FAILED_NODE_REMOVE_FAIL = 5
        ZW_FAILED_NODE_REMOVE_STARTED = &H0
        ZW_NOT_PRIMARY_CONTROLLER = &H2
        ZW_NO_CALLBACK_FUNCTION = &H4
        ZW_FAILED_NODE_NOT_FOUND = &H8
        ZW_FAILED_NODE_REMOVE_PROCESS_BUSY = &H10
        ZW_FAILED_NODE_REMOVE_FAIL = &H20
    End Enum
    ' Return values of the get neighbor count function
    Public Enum RT_GetNeighborCount
        NEIGHBORS_ID_INVALID = &HFE
        NEIGHBORS_COUNT_FAILED = &HFF
    End Enum
    ''' <summary>
    ''' START 2, STOP 5 and STOP_FAILED 6 have the same numbers as ADD_NODE_CONTROLLER,
    ''' ADD_NODE_STOP and ADD_NODE_STOP_FAILED. MD_ControllerChange below uses the same three.
    ''' </summary>
    Public Enum MD_CreateNewPrimary
        CREATE_PRIMARY_START = 2
        CREATE_PRIMARY_STOP = 5
        CREATE_PRIMARY_STOP_FAILED = 6
    End Enum
    ' Controller change modes
    Public Enum MD_ControllerChange
        CONTROLLER_CHANGE_START = 2
        CONTROLLER_CHANGE_STOP = 5
        CONTROLLER_CHANGE_STOP_FAILED = 6
    End Enum
    ''' <summary>
    ''' DONE 6 and FAILED 7 match the add and remove DONE and FAILED status numbers. DELETED is 128,
    ''' which is bit 7.
    ''' </summary>
    Public Enum CB_SetLearnMode
        LEARN_MODE_STARTED = 1
        LEARN_MODE_DONE = 6
        LEARN_MODE_FAILED = 7
        LEARN_MODE_DELETED = 128
    End Enum

    ''' <summary>
    ''' Four values are single bits (&amp;H10 to &amp;H80). &amp;H81, &amp;H82 and &amp;H84 have bit
    ''' 7 set as well, so a bit test on &amp;H80 also matches the NODE_INFO codes; these codes are
    ''' told apart only by equality.
    ''' </summary>
    Public Enum ST_ApplicationControllerUpdate
        UPDATE_STATE_NODE_INFO_RECEIVED = &H84
        UPDATE_STATE_NODE_INFO_REQ_DONE = &H82
        UPDATE_STATE_NODE_INFO_REQ_FAILED = &H81
        ' Device has moved to another network
        UPDATE_STATE_ROUTING_PENDING = &H80
        UPDATE_STATE_NEW_ID_ASSIGNED = &H40
        UPDATE_STATE_DELETE_DONE = &H20
        UPDATE_STATE_SUC_ID = &H10
    End Enum

    ''' <summary>
    ''' Single-bit flags that combine with Or without clashing; &amp;H5 sets both REMOVE_BAD and
    ''' REMOVE_9600.
    ''' </summary>
    Public Enum MD_GetRoutingInfo
        GET_ROUTING_INFO_REMOVE_BAD = &H1
        GET_ROUTING_INFO_REMOVE_NON_REPS = &H2
        GET_ROUTING_INFO_REMOVE_9600 = &H4
    End Enum

    ''' <summary>
    ''' List of Replicate Mode values
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum Replicate_Mode_Values
        LEARN_MODE_OFF = 0 '/* Turn "Learn Mode" Off */
        LEARN_MODE_ON = 1   '/* Turn "Learn Mode" On */
    End Enum
#End Region
#Region "Callbacks"
    Public Enum CB_AddNodeToNetwork
        ADD_NODE_STATUS_LEARN_READY                                   = 1
        '/* Node has been found, ready for add/remove/replicate operation. User should stop button  */
        ADD_NODE_STATUS_NODE_FOUND                                    = 2
        '/* Slave node is adding/removing - user should keep the button pressed until adding/removing stops */
        ADD_NODE_STATUS_ADDING_SLAVE                                  = 3
        '/* Controller is adding/removing - user should keep the button pressed until adding/removing stops */
        ADD_NODE_STATUS_ADDING_CONTROLLER                             = 4
        '/* Protocol is done - add node status is done*/
        ADD_NODE_STATUS_PROTOCOL_DONE                                 = 5
        '/*  Operation is done, button can be released, write out error, ZW_ADD_NODE_STATUS_DONE == ZW_ADD_NODE_STATUS_PROTOCOL_DONE */
        ADD_NODE_STATUS_DONE                                          = 6
        '/* Adding/removing has failed, write out an error */
        ADD_NODE_STATUS_FAILED                                        = 7
    End Enum
    Public Enum CB_RemoveNodeFromNetwork
        REMOVE_NODE_STATUS_LEARN_READY                                = 1
        '/* Node has been found, ready for add/remove/replicate operation. User should stop button  */
        REMOVE_NODE_STATUS_NODE_FOUND                                 = 2
        '/* Slave node is adding/removing - user should keep the button pressed until adding/removing stops */
        REMOVE_NODE_STATUS_REMOVING_SLAVE                             = 3
        '/* Controller is adding/removing - user should keep the button pressed until adding/removing stops */
        REMOVE_NODE_STATUS_REMOVING_CONTROLLER                        = 4
        '/* Protocol is done - remove node status is done*/
        REMOVE_NODE_STATUS_DONE                                       = 6
        '/* Adding/removing has failed, write out an error */
        REMOVE_NODE_STATUS_FAILED                                     = 7
    End Enum
    Public Enum CB_RequestNetworkUpdate
        ZW_SUC_UPDATE_DONE                                          = (&H0)
        '*< SUC report successful update. */
        ZW_SUC_UPDATE_ABORT                                         = (&H1)
        '*< SUC update request is aborted. This can happen if the node originating the request does not get a reply from the SUC or the SUC is unable
        ' ** to process the request or is not present.

        ZW_SUC_UPDATE_WAIT                                          = (&H2)
        '*< SUC is busy handling another update request. The node originating the update request should wait awhile before trying again. */
        ZW_SUC_UPDATE_DISABLED                                      = (&H3)
        '*< SUC is disabled. A node requested a network update. SUC is not present on the network and the calling node is historically aware of said SUC.
        ' ** The network update failed. The SUC should have been present, but the calling node received no response from it. */
        ZW_SUC_UPDATE_OVERFLOW                                      = (&H4)
        '*< SUC update request failed. The NetworkUpdate request returned information it had overwritten information to the calling node.
        ' ** As a result, the network part of the routing cache may have been overwritten (the return routes to SUC are typically
        ' ** stored in these positions). Calling node should request a return route to SUC. */
        '/* SUC / SIS control */
        ZW_SUC_SET_SUCCEEDED                                        = (&H5)
        '*< ZW_SetSUCNodeID succeeded */
        ZW_SUC_SET_FAILED                                           = (&H6)
    End Enum
    ''' <summary>
    ''' Callbacks for requesting a node neighbor update
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CB_Request_Node_Neighbor_Update
        REQUEST_NEIGHBOR_UPDATE_STARTED = 33 '/* Neighbor update has started */
        REQUEST_NEIGHBOR_UPDATE_DONE = 34    '/* Neighbor update has finished */
        REQUEST_NEIGHBOR_UPDATE_FAILED = 35 '/* Neighbor update has failed */
    End Enum
#End Region

    ''' <summary>
    ''' The values run from 1 to 31 with no gaps. CType of a raw byte to this enum does not validate
    ''' it, so an out-of-range type needs a [Enum].IsDefined check like the one Populate uses for
    ''' meter types.
    ''' </summary>
    Public Enum ZW_Multilevel_Sensor_Type ' def v3
        Air_Temperature = 1
        General_Purpose = 2
        Luminance = 3
        Power = 4
        Relative_Humidity = 5
        Velocity = 6
        Direction = 7
        Atmospheric_Pressure = 8
        Barometric_Pressure = 9
        Solar_Radiation = 10
        Dew_Point = 11
        Rain_Rate = 12
        Tide_Level = 13
        Weight = 14
        Voltage = 15
        Current = 16
        CO2_Level = 17
        Air_Flow = 18
        Tank_Capacity = 19
        Distance = 20
        Angle_Position = 21
        Rotation = 22
        Water_Temperature = 23
        Soil_Temperature = 24
        Seismic_Intensity = 25
        Seismic_Magnitude = 26
        Ultraviolet = 27
        Electrical_Resistivity = 28
        Electrical_Conductivity = 29
        Loudness = 30
        Moisture = 31
    End Enum
#End Region

    ''' <summary>
    ''' Sensor Data - Store the precision, scale and size of a sensor value.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class ZWSensor_PrecisionScaleSize
        Inherits MarshalByRefObject
        ''' <summary>
        ''' Precision fits in 3 bits (0-7), Scale in 2 (0-3) and Size in 3 (0-7). Those widths are
        ''' all SetpointConfigByte keeps.
        ''' </summary>
        Public Precision As Byte
        Public Scale As Byte
        Public Size As Byte
        Public HasBeenSet As Boolean

        ''' <summary>
        ''' Given the precision, scale and size return the device setpoint byte
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SetpointConfigByte() As Byte
            Get
                ' This is used when setting the setpoint of a Thermostat Setpoint class
                ' Precision is bits 5-7, scale is bits 3-4, size is bits 0-2
                Dim newValue As Byte
                ' The shift stays in Byte, so bits pushed past bit 7 are discarded. Precision 9
                ' packs the same as 1, and only 0-7 survive.
                newValue = Precision << 5
                ' Scale keeps 2 bits and Size keeps 3, so larger values are cut down rather than
                ' rejected. Example: Precision 2, Scale 1, Size 2 gives &H40 Or &H08 Or &H02 =
                ' &H4A.
                Dim newbyte As Byte = (Scale And &H3) << 3
                newValue = (newValue Or newbyte)
                newbyte = (Size And &H7)
                newValue = (newValue Or newbyte)
                Return newValue
            End Get
        End Property

        ''' <summary>
        ''' Inverse of SetpointConfigByte for fields that were in range: &amp;H4A decodes to Size 2,
        ''' Scale 1, Precision 2. It leaves HasBeenSet as it is.
        ''' </summary>
        Public WriteOnly Property Decode() As Byte
            Set(ByVal value As Byte)
                ' This could come from a Thermostat Setpoint Class report
                ' Precision = bits 5-7, Scale = bits 3-4, Size = bits 0-2 
                Size = value And &H7
                Scale = (value And &H18) >> 3
                Precision = (value And &HE0) >> 5
            End Set
        End Property

        ''' <summary>
        ''' HasBeenSet starts False, and neither property of this class changes it.
        ''' </summary>
        Public Sub New()
            HasBeenSet = False
        End Sub
    End Class

    ''' <summary>
    ''' The values are implicit 0, 1 and 2, so inserting a member renumbers the ones after it.
    ''' </summary>
    Public Enum ZW_Char_Presentation
        ASCII
        ExtASCII
        UTF16
    End Enum
#Region "Window Coverings"
    ''' <summary>
    ''' Window Covering Commands
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum ZW_CLASS_MTP_WINDOW_COVERING
        MOVE_TO_POSITION_SET = &H1 ' v1
        MOVE_TO_POSITION_GET = &H2 ' v1
        MOVE_TO_POSITION_REPORT = &H3 ' v1
    End Enum
    ''' <summary>
    ''' Window Covering Command Class
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum ZW_CLASS_WINDOW_COVERING
        ''' <summary>
        ''' BASIC_WINDOW_COVERING_START_LEVEL_CHANGE and MOVE_TO_POSITION_WINDOW_COVERING_SET are
        ''' both &amp;H1, so the command class of the frame decides which one applies.
        ''' </summary>
        BASIC_WINDOW_COVERING_START_LEVEL_CHANGE = &H1 ' v1
        MOVE_TO_POSITION_WINDOW_COVERING_SET = &H1 ' WINDOW_COVERING_SET_V1 or v2
        MOVE_TO_POSITION_WINDOW_COVERING_GET = &H2 ' // v2
        MOVE_TO_POSITION_WINDOW_COVERING_REPORT = &H3 ' v2

    End Enum

#End Region


    ''' <summary>
    ''' 0 is UNLOCKED and &amp;HFF is LOCKED. The other modes put &amp;H10 or &amp;H20 in the high
    ''' nibble and bit 0 for the timeout, so &amp;H21 = &amp;H20 Or &amp;H1.
    ''' </summary>
    <Serializable>
    Public Enum ZW_DOOR_LOCK_MODE
        Door_UNLOCKED_WITH_TIMEOUT = &H1 ' v3, Reserved in earlier versions
        Door_UNLOCKED_INSIDE = &H10 ' inside the premises without timeout
        Door_UNLOCKED_INSIDE_WITH_TIMEOUT = &H11 ' inside the premises with timeout
        Door_UNLOCKED_OUTSIDE = &H20 ' outside the premises without timeout
        Door_UNLOCKED_OUTSIDE_WITH_TIMEOUT = &H21 ' outside the premises with timeout
        Door_UNLOCKED = &H0
        Door_LOCKED = &HFF
    End Enum
    ''' <summary>
    ''' Command Classes Removed from within the Pridevex Library.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_Command_Classes_OLD
        ''' <summary>
        ''' Several names share a value: V2 and V3 aliases, MULTI_INSTANCE and MULTI_CHANNEL_V2 at
        ''' &amp;H60, and ASSOCIATION with ASSOCIATION_V2 at &amp;H85. Converting a received byte
        ''' back to a name can return any one of them.
        ''' </summary>
        COMMAND_CLASS_ALARM = (&H71)
        COMMAND_CLASS_APPLICATION_STATUS = (&H22)
        COMMAND_CLASS_ASSOCIATION_COMMAND_CONFIGURATION = (&H9B)
        COMMAND_CLASS_ASSOCIATION = (&H85)
        COMMAND_CLASS_ASSOCIATION_V2 = (&H85)
        COMMAND_CLASS_AV_CONTENT_DIRECTORY_MD = (&H95)
        COMMAND_CLASS_AV_CONTENT_SEARCH_MD = (&H97)
        COMMAND_CLASS_AV_RENDERER_STATUS = (&H96)
        COMMAND_CLASS_AV_TAGGING_MD = (&H99)
        COMMAND_CLASS_BASIC_TARIFF_INFO = (&H36)
        COMMAND_CLASS_BASIC_WINDOW_COVERING = (&H50)
        COMMAND_CLASS_BASIC = (&H20)
        COMMAND_CLASS_BATTERY = (&H80)
        COMMAND_CLASS_CHIMNEY_FAN = (&H2A)
        COMMAND_CLASS_CLIMATE_CONTROL_SCHEDULE = (&H46)
        COMMAND_CLASS_CLOCK = (&H81)
        COMMAND_CLASS_CONFIGURATION = (&H70)
        COMMAND_CLASS_CONFIGURATION_V2 = (&H70)
        COMMAND_CLASS_CONTROLLER_REPLICATION = (&H21)
        COMMAND_CLASS_DOOR_LOCK = (&H62)
        COMMAND_CLASS_ENERGY_PRODUCTION = (&H90)
        COMMAND_CLASS_FIRMWARE_UPDATE_MD = (&H7A)
        COMMAND_CLASS_FIRMWARE_UPDATE_MD_V2 = (&H7A)
        COMMAND_CLASS_GEOGRAPHIC_LOCATION = (&H8C)
        COMMAND_CLASS_GROUPING_NAME = (&H7B)
        COMMAND_CLASS_HAIL = (&H82)
        COMMAND_CLASS_INDICATOR = (&H87)
        COMMAND_CLASS_IP_CONFIGURATION = (&H9A)
        COMMAND_CLASS_LANGUAGE = (&H89)
        COMMAND_CLASS_LOCK = (&H76)
        COMMAND_CLASS_MANUFACTURER_PROPRIETARY = (&H91)
        COMMAND_CLASS_MANUFACTURER_SPECIFIC = (&H72)
        COMMAND_CLASS_MARK = (&HEF)
        COMMAND_CLASS_METER_PULSE = (&H35)
        COMMAND_CLASS_METER = (&H32)
        COMMAND_CLASS_MTP_WINDOW_COVERING = (&H51)
        COMMAND_CLASS_MULTI_CHANNEL_ASSOCIATION_V2 = (&H8E)
        COMMAND_CLASS_MULTI_CHANNEL_V2 = (&H60)
        COMMAND_CLASS_MULTI_CMD = (&H8F)
        COMMAND_CLASS_MULTI_INSTANCE_ASSOCIATION = (&H8E)
        COMMAND_CLASS_MULTI_INSTANCE = (&H60)
        COMMAND_CLASS_NO_OPERATION = (&H0)
        COMMAND_CLASS_NODE_NAMING = (&H77)
        COMMAND_CLASS_NON_INTEROPERABLE = (&HF0)
        COMMAND_CLASS_POWERLEVEL = (&H73)
        COMMAND_CLASS_PROPRIETARY = (&H88)
        COMMAND_CLASS_PROTECTION = (&H75)
        COMMAND_CLASS_PROTECTION_V2 = (&H75)
        COMMAND_CLASS_REMOTE_ASSOCIATION_ACTIVATE = (&H7C)
        COMMAND_CLASS_REMOTE_ASSOCIATION = (&H7D)
        COMMAND_CLASS_SCENE_ACTIVATION = (&H2B)
        COMMAND_CLASS_SCENE_ACTUATOR_CONF = (&H2C)
        COMMAND_CLASS_SCENE_CONTROLLER_CONF = (&H2D)
        COMMAND_CLASS_SCREEN_ATTRIBUTES = (&H93)
        COMMAND_CLASS_SCREEN_ATTRIBUTES_V2 = (&H93)
        COMMAND_CLASS_SCREEN_MD = (&H92)
        COMMAND_CLASS_SCREEN_MD_V2 = (&H92)
        COMMAND_CLASS_SECURITY = (&H98)
        COMMAND_CLASS_SENSOR_ALARM = (&H9C)
        COMMAND_CLASS_SENSOR_BINARY = (&H30)
        COMMAND_CLASS_SENSOR_CONFIGURATION = (&H9E)
        COMMAND_CLASS_SENSOR_MULTILEVEL = (&H31)
        COMMAND_CLASS_SENSOR_MULTILEVEL_V2 = (&H31)
        COMMAND_CLASS_SENSOR_MULTILEVEL_V3 = (&H31)
        COMMAND_CLASS_SILENCE_ALARM = (&H9D)
        COMMAND_CLASS_SIMPLE_AV_CONTROL = (&H94)
        COMMAND_CLASS_SWITCH_ALL = (&H27)
        COMMAND_CLASS_SWITCH_BINARY = (&H25)
        COMMAND_CLASS_SWITCH_MULTILEVEL = (&H26)
        COMMAND_CLASS_SWITCH_MULTILEVEL_V2 = (&H26)
        COMMAND_CLASS_SWITCH_TOGGLE_BINARY = (&H28)
        COMMAND_CLASS_SWITCH_TOGGLE_MULTILEVEL = (&H29)
        COMMAND_CLASS_THERMOSTAT_FAN_MODE = (&H44)
        COMMAND_CLASS_THERMOSTAT_FAN_STATE = (&H45)
        COMMAND_CLASS_THERMOSTAT_HEATING = (&H38)
        COMMAND_CLASS_THERMOSTAT_MODE = (&H40)
        COMMAND_CLASS_THERMOSTAT_MODE_V2 = (&H40)
        COMMAND_CLASS_THERMOSTAT_OPERATING_STATE = (&H42)
        COMMAND_CLASS_THERMOSTAT_SETBACK = (&H47)
        COMMAND_CLASS_THERMOSTAT_SETPOINT = (&H43)
        COMMAND_CLASS_THERMOSTAT_SETPOINT_V2 = (&H43)
        COMMAND_CLASS_TIME_PARAMETERS = (&H8B)
        COMMAND_CLASS_TIME = (&H8A)
        COMMAND_CLASS_TIME_V2 = (&H8A)
        COMMAND_CLASS_USER_CODE = (&H63)
        COMMAND_CLASS_VERSION = (&H86)
        COMMAND_CLASS_WAKE_UP = (&H84)
        COMMAND_CLASS_WAKE_UP_V2 = (&H84)
        COMMAND_CLASS_ZIP_ADV_CLIENT = (&H34)
        COMMAND_CLASS_ZIP_ADV_SERVER = (&H33)
        COMMAND_CLASS_ZIP_ADV_SERVICES = (&H2F)
        COMMAND_CLASS_ZIP_CLIENT = (&H2E)
        COMMAND_CLASS_ZIP_SERVER = (&H24)
        COMMAND_CLASS_ZIP_SERVICES = (&H23)
        ''' <summary>
        ''' &amp;HFFF is outside 0-255, so it never equals a one-byte command class read from a
        ''' frame.
        ''' </summary>
        COMMAND_CLASS_UNKNOWN = (&HFFF)
    End Enum
#Region "Meters"
    ''' <summary>
    ''' This value is used to define the rate type values for the poll meter command.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_RATES
        IMPORT_CONSUMED = 1
        EXPORT_PRODUCED = 2
        UNKNOWN = 0
    End Enum
    ''' <summary>
    ''' This value indicates which values the specific meter type is able to return.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_SCALE_SUPPORTED_VALUES
        NOT_SUPPORTED = 0
        ACCUMULATED = 1
        INSTANT = 2
    End Enum
    ''' <summary>
    ''' This value represents whether or not the unit are capable of proceeding a reset command.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_RESET_SUPPORTED
        YES = 1
        NO = 0
        ''' <summary>
        ''' 9 marks a value not yet known. It is what Reset_Supported returns before a populate
        ''' succeeds.
        ''' </summary>
        UNKNOWN = 9
    End Enum
    ''' <summary>
    ''' This is the different types of meters available to the zwave library.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_TYPE
        ''' <summary>
        ''' GAS and WATER take 2 and 3 implicitly. Populate keeps only values defined here, so
        ''' adding or reordering members changes which type bytes are recognised.
        ''' </summary>
        ELECTRIC = 1                    ' # 3f IMPORTANT, values must be 1,2,3
        GAS
        WATER
        UNKNOWN = 0
    End Enum
    ''' <summary>
    '''  * Possible scales for meter type = value V1
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_SCALE    ' Scale in v1
        ''' <summary>
        ''' In v1 all three types use scale value 0, so names sharing a value can't be told apart
        ''' without the meter type.
        ''' </summary>
        ELECTRIC_KwH = &H0
        GAS_cuM = &H0
        WATER_cuM = &H0
        WATER_cuF = &H1
        WATER_USGal = &H2
        UNKNOWN = &HF
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_METER_V2_SCALE       '' Scale in v2
        ELECTRIC_kWh = &H0
        ELECTRIC_kVAh = &H1
        ELECTRIC_W = &H2
        ELECTRIC_Pulse = &H3
        GAS_cuM = &H0
        GAS_cuF = &H1
        GAS_Reserved = &H2
        GAS_Pulse = &H3
        WATER_cuM = &H0
        WATER_cuF = &H1
        WATER_USGal = &H2
        WATER_Pulse = &H3
        UNKNOWN = &HF
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_METER_SCALE_SUPPORTED        ' Supported scale bits
        ''' <summary>
        ''' Bit n stands for V2 scale value n (1 &lt;&lt; n): scale 0 gives &amp;H1, scale 1 gives
        ''' &amp;H2, scale 2 gives &amp;H4 and scale 3 (Pulse) gives &amp;H8. Scale_Supported tests
        ''' these same bits with literal masks.
        ''' </summary>
        ELECTRIC_kWh = &H1
        GAS_cuM = &H1
        WATER_cuM = &H1
        ELECTRIC_kVAh = &H2
        GAS_cuF = &H2
        WATER_cuF = &H2
        ELECTRIC_W = &H4
        GAS_Reserved = &H4
        WATER_USGal = &H4
        ELECTRIC_Pulse = &H8
        GAS_Pulse = &H8
        WATER_Pulse = &H8
    End Enum
    ''' <summary>
    ''' Meter Command Classes
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER
        ''' <summary>
        ''' Members are not in numeric order: RESET is 5 and comes after SUPPORTED_GET 3 and
        ''' SUPPORTED_REPORT 4.
        ''' </summary>
        METER_GET = &H1
        METER_REPORT = &H2
        METER_RESET = &H5
        METER_SUPPORTED_GET = &H3
        METER_SUPPORTED_REPORT = &H4
    End Enum
    ''' <summary>
    ''' Meter Pulse Command Classes
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_METER_PULSE
        ''' <summary>
        ''' Pulse opcodes 4 and 5 are the same numbers as METER_SUPPORTED_REPORT and METER_RESET, so
        ''' they are distinct only together with the command class.
        ''' </summary>
        METER_PULSE_GET = &H4           ' There is no set for Meter Pulse
        METER_PULSE_REPORT = &H5
    End Enum
    ''' <summary>
    ''' Used to manage the Supported Status Frames from the PridevexAPI.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Class ZW_CLASS_METER_SUPPORTED
        ''' <summary>
        ''' Stays False until a populate finishes without error.
        ''' </summary>
        Private _populated As Boolean
        Sub New()
            _populated = False
        End Sub
        ''' <summary>
        ''' Only a populate that completes without error sets this; a rejected or failing populate
        ''' leaves it as it was.
        ''' </summary>
        Public ReadOnly Property Populated() As Boolean
            Get
                Return _populated
            End Get
        End Property
        ''' <summary>
        ''' MSB-LSB 
        ''' </summary>
        ''' <remarks></remarks>
        Private _frame2(1) As Byte
        Private _Scale_Supported As Integer = 0
        Private _Reset_Supported As ZW_CLASS_METER_RESET_SUPPORTED = ZW_CLASS_METER_RESET_SUPPORTED.UNKNOWN
        Private _Meter_Type As ZW_CLASS_METER_TYPE = ZW_CLASS_METER_TYPE.UNKNOWN
        ''' <summary>
        ''' Accepts either the two significant bytes alone or a longer frame whose bytes 2 and 3
        ''' hold them. In that pair, byte 0 carries the meter type in bits 0-4 and the reset flag in
        ''' bit 7, and byte 1 carries the supported-scale bits in bits 0-3. Example: {&amp;H81,
        ''' &amp;H05} gives an electric meter that supports reset, with the kWh and W scales.
        ''' </summary>
        WriteOnly Property Populate As Byte()
            Set(value As Byte())
                ' A null or too short input returns before any field is touched, so an instance
                ' that was populated earlier keeps its old type, reset and scale values.
                If value Is Nothing Then
                    fDEBUG_ZW("METER SUPPORTED class populate was passed an empty array.")
                    Return
                End If

                If value.Length < 2 Then
                    fDEBUG_ZW("METER SUPPORTED class populate was passed an invalid length (" & value.Length.ToString & ") array.")
                    Return
                End If
                ' A three-byte array makes Array.Copy throw, because offset 2 leaves only one byte
                ' to copy. The catch below takes that exception, and since the copy is the first
                ' step, every field and Populated keep their previous values.
                Try
                    ' With exactly two bytes the pair is used as given. Any longer array is read
                    ' from offset 2, and whatever follows byte 3 is ignored.
                    If value.Length = 2 Then
                        Array.Copy(value, 0, _frame2, 0, 2)
                    Else
                        ' METER REPORT Command frames
                        ' Frame:   Frame 1      Frame 2 (If more than 4 indicators are supported)
                        ' Byte      0   1       0           1   2   3       4
                        Array.Copy(value, 2, _frame2, 0, 2)
                    End If

                    ' Validate the meter type is defined. If not, mark unknown.
                    _Meter_Type = CType(_frame2(0) And &H1F, ZW_CLASS_METER_TYPE)
                    ' Only the masked type values 0-3 are defined, so anything from 4 to 31
                    ' becomes UNKNOWN. Bits 5 and 6 of the type byte are not read at all.
                    If Not [Enum].IsDefined(GetType(ZW_CLASS_METER_TYPE), _Meter_Type) Then
                        _Meter_Type = ZW_CLASS_METER_TYPE.UNKNOWN
                    End If
                    ' Bit 7 alone decides reset support, whatever the meter type, so an UNKNOWN
                    ' type can still store YES.
                    If (_frame2(0) And &H80) <> 0 Then
                        _Reset_Supported = ZW_CLASS_METER_RESET_SUPPORTED.YES
                    Else
                        _Reset_Supported = ZW_CLASS_METER_RESET_SUPPORTED.NO
                    End If
                    ' Bits 4-7 of the scale byte are dropped. When bit n is set, V2 scale value n
                    ' is supported, so 5 means scales 0 and 2.
                    _Scale_Supported = _frame2(1) And &HF
                    ' Set last, so Populated only becomes True after every field above was
                    ' assigned without an exception. Once True it never returns to False.
                    _populated = True
                Catch ex As Exception
                    ' Failures are reported and swallowed here, so this setter never throws to its
                    ' caller.
                    WriteMon("Z-Wave Error", "Exception populating METER SUPPORTED class: " & ex.Message)
                    fDEBUG_ZW("Exception populating METER SUPPORTED class: " & ex.Message)
                End Try
            End Set
        End Property

        ReadOnly Property Reset_Supported As ZW_CLASS_METER_RESET_SUPPORTED
            Get
                ' Until a populate succeeds, this reports UNKNOWN (9) instead of the stored field.
                If Not _populated Then Return ZW_CLASS_METER_RESET_SUPPORTED.UNKNOWN
                Return _Reset_Supported
            End Get
        End Property
        ReadOnly Property Meter_Type As ZW_CLASS_METER_TYPE
            Get
                ' Until a populate succeeds, this reports UNKNOWN (0). The stored field already
                ' starts as UNKNOWN, so the two agree.
                If Not _populated Then Return ZW_CLASS_METER_TYPE.UNKNOWN
                Return _Meter_Type
            End Get
        End Property
        ''' <summary>
        ''' Indexer: meter(scale) answers for one V2 scale. It does not test Populated. Before any
        ''' populate, _Meter_Type is UNKNOWN, so every scale returns NOT_SUPPORTED.
        ''' </summary>
        Default ReadOnly Property Scale_Supported(ByVal Scale As ZW_CLASS_METER_V2_SCALE) As ZW_CLASS_METER_SCALE_SUPPORTED_VALUES
            Get
                ' Values other than 0-3 and &HF are rejected here. &HF (UNKNOWN) passes this check
                ' and ends in the Case Else of each meter type.
                If Not [Enum].IsDefined(GetType(ZW_CLASS_METER_V2_SCALE), Scale) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                ' The case labels use the ELECTRIC_* names for every meter type. They match by
                ' number only, because the gas and water scales share the values 0-3; for example
                ' ELECTRIC_kVAh, GAS_cuF and WATER_cuF are all 1.
                Select Case _Meter_Type
                    Case ZW_CLASS_METER_TYPE.ELECTRIC
                        Select Case Scale
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kVAh
                                If (_Scale_Supported And &H2) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kWh
                                If (_Scale_Supported And &H1) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_Pulse
                                If (_Scale_Supported And &H8) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_W
                                ' W is the only scale reported as INSTANT, and only for electric
                                ' meters.
                                If (_Scale_Supported And &H4) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.INSTANT
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case Else
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                        End Select
                    Case ZW_CLASS_METER_TYPE.GAS
                        Select Case Scale
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kVAh
                                If (_Scale_Supported And &H2) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kWh
                                If (_Scale_Supported And &H1) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_Pulse
                                If (_Scale_Supported And &H8) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            ' For gas, scale value 2 lands here in the GAS_Reserved slot, so gas
                            ' never reports it, whatever bit 2 holds.
                            Case Else ' GAS_Reserved
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                        End Select
                    Case ZW_CLASS_METER_TYPE.WATER
                        Select Case Scale
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kVAh
                                If (_Scale_Supported And &H2) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_kWh
                                If (_Scale_Supported And &H1) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_Pulse
                                If (_Scale_Supported And &H8) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            ' For water, value 2 is WATER_USGal, and it is reported as ACCUMULATED
                            ' even though the label reads ELECTRIC_W. Example: scale bits 4 on a
                            ' water meter give ACCUMULATED for US gallons and NOT_SUPPORTED for
                            ' every other scale.
                            Case ZW_CLASS_METER_V2_SCALE.ELECTRIC_W
                                If (_Scale_Supported And &H4) Then Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.ACCUMULATED
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                            Case Else
                                Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                        End Select
                    Case Else
                        Return ZW_CLASS_METER_SCALE_SUPPORTED_VALUES.NOT_SUPPORTED
                End Select
            End Get
        End Property
    End Class

#End Region
#Region "Application Constants"

    <Serializable>
    Public Enum ZW_BASIC_DEVICE_CLASS
        BASIC_TYPE_CONTROLLER = &H1
        '*< Static Controller */
        BASIC_TYPE_STATIC_CONTROLLER = &H2
        '*< Controller */
        BASIC_TYPE_SLAVE = &H3
        '*< Enhanced Slave */
        BASIC_TYPE_ROUTING_SLAVE = &H4  '*< Slave (Sensor) */
    End Enum

    ''' <summary>
    ''' GENERIC_TYPE_SPECIFIC_TYPE_NOT_USED (0) sits here beside the generic classes and has the
    ''' same value as SPECIFIC_TYPE_NOT_USED.
    ''' </summary>
    <Serializable>
    Public Enum ZW_GENERIC_DEVICE_CLASS
        GENERIC_TYPE_GENERIC_CONTROLLER = &H1
        '*< Ex: Primary controller */
        GENERIC_TYPE_STATIC_CONTROLLER = &H2
        '*< Ex: Static PC Controller or bridge controllers */
        GENERIC_TYPE_AV_CONTROL_POINT = &H3
        GENERIC_TYPE_DISPLAY = &H4
        GENERIC_TYPE_THERMOSTAT = &H8
        GENERIC_TYPE_WINDOW_COVERING = &H9
        GENERIC_TYPE_REPEATER_SLAVE = &HF
        GENERIC_TYPE_SWITCH_BINARY = &H10
        '*< Ex: On/Off Power Switch */
        GENERIC_TYPE_SWITCH_MULTILEVEL = &H11
        '*< Ex: Variable power switch */
        GENERIC_TYPE_REMOTE_SWITCH = &H12
        '*< Ex: Bothway and one way switches */
        GENERIC_TYPE_SWITCH_TOGGLE = &H13
        '*< Ex: Bothway and one-way toggle switches */
        GENERIC_TYPE_ZIP_GATEWAY = &H14
        GENERIC_TYPE_ZIP_NODE = &H15
        GENERIC_TYPE_SENSOR_BINARY = &H20
        '*< Ex: Motion Sensor */
        GENERIC_TYPE_SENSOR_MULTILEVEL = &H21
        '*< Ex: Temperature, Humidity, Barometric, Orientation etc. */
        GENERIC_TYPE_METER_PULSE = &H30
        GENERIC_TYPE_METER = &H31
        GENERIC_TYPE_ENTRY_CONTROL = &H40
        '*< Ex Door lock */
        GENERIC_TYPE_SEMI_INTEROPERABLE = &H50
        GENERIC_TYPE_SENSOR_ALARM = &HA1
        GENERIC_TYPE_NON_INTEROPERABLE = &HFF
        GENERIC_TYPE_SPECIFIC_TYPE_NOT_USED = &H0
    End Enum

    ''' <summary>
    ''' Specific values only mean something together with a generic class. The same number, such as
    ''' 1, names a different device under each generic class, so a name looked up from the raw value
    ''' alone may be any of them.
    ''' </summary>
    <Serializable>
    Public Enum ZW_SPECIFIC_DEVICE_CLASS
        SPECIFIC_TYPE_NOT_USED = &H0
        '*< Specific class not used */
        SPECIFIC_TYPE_PORTABLE_INSTALLER_TOOL = &H3
        '*< Generic/Specific class portable installer tool */
        SPECIFIC_TYPE_PORTABLE_REMOTE_CONTROLLER = &H1
        '*< Generic/Specific class portable CONTROLLER */
        SPECIFIC_TYPE_PORTABLE_SCENE_CONTROLLER = &H2
        '*< Generic/Specific class portable scene controller */
        SPECIFIC_TYPE_PC_CONTROLLER = &H1
        '*< Generic/Specific class PC CONTROLLER */
        SPECIFIC_TYPE_SCENE_CONTROLLER = &H2
        '*< Generic/Specific class scene controller */
        SPECIFIC_TYPE_STATIC_INSTALLER_TOOL = &H3
        'Generic/Specific class static installer tool
        SPECIFIC_TYPE_SATELLITE_RECEIVER = &H4
        SPECIFIC_TYPE_SATELLITE_RECEIVER_V2 = &H11
        SPECIFIC_TYPE_SIMPLE_DISPLAY = &H1
        SPECIFIC_TYPE_SETBACK_SCHEDULE_THERMOSTAT = &H3
        SPECIFIC_TYPE_SETBACK_THERMOSTAT = &H5
        SPECIFIC_TYPE_SETPOINT_THERMOSTAT = &H4
        SPECIFIC_TYPE_THERMOSTAT_GENERAL = &H2
        SPECIFIC_TYPE_THERMOSTAT_GENERAL_V2 = &H6
        SPECIFIC_TYPE_THERMOSTAT_HEATING = &H1
        SPECIFIC_TYPE_SIMPLE_WINDOW_COVERING = &H1
        SPECIFIC_TYPE_REPEATER_SLAVE = &H1
        SPECIFIC_TYPE_POWER_SWITCH_BINARY = &H1
        '*< Generic/Specific class ON/OFF power switch */
        SPECIFIC_TYPE_SCENE_SWITCH_BINARY = &H3
        '*< Generic/Specific class scene ON/OFF power switch */
        SPECIFIC_TYPE_MOTOR_MULTIPOSITION = &H3
        SPECIFIC_TYPE_POWER_SWITCH_MULTILEVEL = &H1
        '*< Generic/Specific class variable power switch */
        SPECIFIC_TYPE_SCENE_SWITCH_MULTILEVEL = &H4
        '*< Generic/Specific class scene variable power switch */
        SPECIFIC_TYPE_SWITCH_REMOTE_BINARY = &H1
        SPECIFIC_TYPE_SWITCH_REMOTE_MULTILEVEL = &H2
        SPECIFIC_TYPE_SWITCH_REMOTE_TOGGLE_BINARY = &H3
        SPECIFIC_TYPE_SWITCH_REMOTE_TOGGLE_MULTILEVEL = &H4
        SPECIFIC_TYPE_SWITCH_TOGGLE_BINARY = &H1
        SPECIFIC_TYPE_SWITCH_TOGGLE_MULTILEVEL = &H2
        '***************************************************************************/
        '* Reserved specific device classes for ZIP gateway and ZIP Nodes
        SPECIFIC_TYPE_ZIP_ADV_GATEWAY = &H2
        SPECIFIC_TYPE_ZIP_GATEWAY = &H1

        SPECIFIC_TYPE_ZIP_ADV_NODE = &H2
        '*< Generic/Specific class ZIP NODE   advanced support */
        SPECIFIC_TYPE_ZIP_NODE = &H1 ''*< Generic/Specific class ZIP NODE basic service */
        '***************************************************************************/
        SPECIFIC_TYPE_ROUTING_SENSOR_BINARY = &H1
        '*< Generic/Specific class Routing Sensor Binary */
        SPECIFIC_TYPE_CHIMNEY_FAN = &H2
        '*< Generic/Specific class chimney fan */
        SPECIFIC_TYPE_ROUTING_SENSOR_MULTILEVEL = &H1
        '*< Generic/Specific class Routing Multilevel Sensor */
        SPECIFIC_TYPE_SIMPLE_METER = &H1
        '*< Generic/Specific class simple power meter */
        SPECIFIC_TYPE_ADVANCED_DOOR_LOCK = &H2
        '*< Generic/Specific Advanced Door Lock */
        SPECIFIC_TYPE_DOOR_LOCK = &H1
        '*< Generic/Specific Door Lock */
        SPECIFIC_TYPE_ENERGY_PRODUCTION = &H1
        '*< Generic/Specific Energy Production */
        SPECIFIC_TYPE_ADV_ZENSOR_NET_ALARM_SENSOR = &H5
        '*< Generic/Specific Zensor Net Alarm Sensor */
        '/* Z-Wave Alarm sensor specific classes */
        SPECIFIC_TYPE_ADV_ZENSOR_NET_SMOKE_SENSOR = &HA
        '*< Generic/Specific Zensor Net Smoke Sensor */
        SPECIFIC_TYPE_BASIC_ROUTING_ALARM_SENSOR = &H1
        '*< Generic/Specific Routing Alarm Sensor */
        SPECIFIC_TYPE_BASIC_ROUTING_SMOKE_SENSOR = &H6
        '*< Generic/Specific Routing Smoke Sensor */
        SPECIFIC_TYPE_BASIC_ZENSOR_NET_ALARM_SENSOR = &H3
        '*< Generic/Specific Zensor Net Alarm Sensor */
        SPECIFIC_TYPE_BASIC_ZENSOR_NET_SMOKE_SENSOR = &H8
        '*< Generic/Specific Zensor Net Smoke Sensor */
        SPECIFIC_TYPE_ROUTING_ALARM_SENSOR = &H2
        '*< Generic/Specific Routing Alarm Sensor */
        SPECIFIC_TYPE_ROUTING_SMOKE_SENSOR = &H7
        '*< Generic/Specific Routing Smoke Sensor */
        SPECIFIC_TYPE_ZENSOR_NET_ALARM_SENSOR = &H4
        '*< Generic/Specific Zensor Net Alarm Sensor */
        SPECIFIC_TYPE_ZENSOR_NET_SMOKE_SENSOR = &H9
    End Enum

#End Region
    ''' <summary>
    ''' These numbers are not the basic device class values: 1 is ZW_LIB_CONTROLLER_STATIC here,
    ''' while BASIC_TYPE_CONTROLLER is 1 in ZW_BASIC_DEVICE_CLASS.
    ''' </summary>
    Public Enum ZW_Controller_Types
        ZW_LIB_CONTROLLER_STATIC = 1 '0x01 Static Controller 
        ZW_LIB_CONTROLLER = 2 '0x02
        ZW_LIB_SLAVE_ENHANCED = 3 '0x03
        ZW_LIB_SLAVE = 4 '0x04
        ZW_LIB_INSTALLER = 5 '0x05
        ZW_LIB_SLAVE_ROUTING = 6 '0x06
        ZW_LIB_CONTROLLER_BRIDGE = 7 '0x07
        ZW_LIB_DUT = 8 '0x08
    End Enum

    ''' <summary>
    ''' Z-Wave give the status of the information sent back to the PrideVexAPI.  These are the possible errors the 
    ''' command can give you back.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_TRANSMIT_STATUS
        TRANSMIT_COMPLETE_OK = &H0 '//transmission complete and ACK received 
        TRANSMIT_COMPLETE_NO_ACK = &H1 '//transmission complete, no ACK received
        TRANSMIT_COMPLETE_FAIL = &H2 '//transmission failed
        TRANSMIT_ROUTING_NOT_IDLE = &H3 '//transmission failed, network busy
        TRANSMIT_COMPLETE_NOROUTE = &H4 '//transmission complete, no return route
        ''' <summary>
        ''' HOP_n_FAIL is 5 + n for n = 0 to 4.
        ''' </summary>
        TRANSMIT_COMPLETE_HOP_0_FAIL = &H5
        TRANSMIT_COMPLETE_HOP_1_FAIL = &H6
        TRANSMIT_COMPLETE_HOP_2_FAIL = &H7
        TRANSMIT_COMPLETE_HOP_3_FAIL = &H8
        TRANSMIT_COMPLETE_HOP_4_FAIL = &H9

    End Enum
    ''' <summary>
    ''' Single-bit flags that may be set together; &amp;H11 means both IS_SECONDARY and IS_SUC.
    ''' </summary>
    Public Enum MD_GetControllerCapabilities
        CONTROLLER_IS_SECONDARY = 1   '/* Set if the controller is a secondary controller */
       '                         0: Controller is a primary controller
       '                         1: Controller is a secondary controller
       CONTROLLER_ON_OTHER_NETWORK = 2  '/* Set if the controller is connected to another network than other controllers in the network */
       '                         0: Controller connected to the same network as other controllers
       '                         1: Controller connected to another network as other controllers
       CONTROLLER_NODEID_SERVER_PRESENT = 4 '/* Set if the node ID of the SUC/SIS is not set to 1, 0 - SUC/SIS has ID 1, 1- The SUC ID is different from 1 */
       '                         0: The SUC or SIS has its default node ID (ID = 1)
       '                         1: The SUC or SIS has not its default node ID (ID != 1)
       CONTROLLER_IS_REAL_PRIMARY = 8   '/* Set if the controller is a real primary - this flag is set on all controllers which ever was primary on the network. The flag is also set on all primary moved to other secondary controllers and the newly installed primary */
       CONTROLLER_IS_SUC = 16 ''/* Set if the controller is a static update controller(SUC) */
    End Enum
#Region "Association Data"
    ''' <summary>
    ''' ZW_ADD_ASSOCIATION Commands
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ZW_CLASS_ASSOCIATION

        ' association command class
        ASSOCIATION_SET = &H1
        ASSOCIATION_GET = &H2
        ASSOCIATION_REPORT = &H3
        ASSOCIATION_REMOVE = &H4 ' Remove v2
        ' v2
        ASSOCIATION_GROUPINGS_GET = &H5 ' v2
        ASSOCIATION_GROUPINGS_REPORT = &H6 ' v2
    End Enum
    ''' <summary>
    ''' ZW_ADD_ASSOCIATION Commands for Multi-Channel (MC)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ZW_CLASS_MULTI_ASSOCIATION           ' MC version
        ' association command class
        ASSOCIATION_SET = &H1
        ASSOCIATION_GET = &H2
        ASSOCIATION_REPORT = &H3
        ASSOCIATION_REMOVE = &H4 ' Remove v2
        ' v2
        ASSOCIATION_GROUPINGS_GET = &H5 ' v2
        ASSOCIATION_GROUPINGS_REPORT = &H6 ' v2

        ' Marker End
        ASSOCIATION_MARKER = &H0
    End Enum

#End Region
    ''' <summary>
    ''' This is the values that are returned using the Add, Update, Remove, Replace, and other commands dealing
    ''' with the PridevexNetwork.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ARR_Returns
        ''' <summary>
        ''' There is no 6 or 7 here. The values 8, 9 and 99 share their names with RNNU_ARR_Returns,
        ''' so those three compare equal across the two enums.
        ''' </summary>
        Successful = 1
        ARR_Error = 2
        ARR_NoRoute = 3
        ARR_Not_Done = 4
        ARR_Not_Applicable = 5
        Invalid_Environment = 8
        Controller_No_Function = 9
        Unknown = 99
    End Enum

    <Serializable>
    Public Enum RNNU_ARR_Returns
        Successful = 1
        RNNU_Success_ARR_Error = 2
        RNNU_Success_ARR_NoRoute = 3
        RNNU_Success_ARR_Not_Applicable = 5
        ''' <summary>
        ''' Listed between 5 and 6, but its value is 4. Member order does not affect values.
        ''' </summary>
        RNNU_NoStart_ARR_Not_Done = 4
        RNNU_Error_ARR_Not_Done = 6
        RNNU_Success_ARR_Not_Done = 7
        Invalid_Environment = 8
        Controller_No_Function = 9
        Unknown = 99
    End Enum

    ''' <summary>
    ''' Because this is a Structure, an unset State is No_Setback (0) and an unset Setback is
    ''' Nothing, not an empty string.
    ''' </summary>
    <Serializable>
    Public Structure ZW_CLIMATE_CONTROL_SCHEDULE_SETBACK_REPORT
        Public State As ZW_CLASS_CLIMATE_CONTROL_SCHEDULE_State ' must be populated
        Public Setback As String ' may be empty
    End Structure

    ''' <summary>
    ''' Turns a one-byte setback value into display text. The byte is a signed offset in tenths of a
    ''' degree, except the special codes 0 and 121-127. The result does not say whether the unit is
    ''' C or F.
    ''' </summary>
    Public Function Get_Climate_Control_Setback_State(ByVal State As Byte) As String
        ' The arithmetic below runs on this Short copy. / returns a Double, so odd tenths keep
        ' their fraction.
        Dim LongState As Short = State
        Select Case State
            Case 0 ' 0x00 No Setback - Set to "off"
                Return "Setback Off"
            Case 1 To 120 ' 0x01 to 0x78 Setback is off value x 0.1 ï¿½C or ï¿½F. Value range is -12.7 to 12.0
                ' Example: 25 gives "Setback 2.5 Degrees" and 120 gives "Setback 12 Degrees".
                ' Double.ToString follows the current culture, so the decimal separator may be a
                ' comma.
                Return "Setback " & (LongState / 10).ToString & " Degrees"
            Case 121 ' 0x79 Frost protection - Report the current status as "Frost Protection"
                Return "Frost Protection"
            Case 122 ' 0x7A Energy Saving Mode - 
                Return "Energy Saving Mode"
            Case 123 To 126 ' 0x7B to 0x7E Reserved - Report that it's 'Off' 
                Return "Reserved State Value"
            Case 127 ' 0x7F Unused - Report that it's 'Off'
                Return "Unused State Value"
            Case 128 To 255 ' 0x80 to 0xFF Setback size is negative value, "Off" value x 0.1 ï¿½C or ï¿½F Value range is -12.7 to 12.0
                ' The byte is read as two's complement by subtracting 256. &HFB (251) gives -0.5,
                ' &HFF gives -0.1 and &H80 gives -12.8.
                Return "Setback " & ((LongState - 256) / 10).ToString & " Degrees"
            Case Else
                Return "Unknown - Error"
        End Select

    End Function
    ''' <summary>
    ''' The values 0-3 fit in two bits.
    ''' </summary>
    <Serializable>
    Public Enum ZW_CLASS_CLIMATE_CONTROL_SCHEDULE_State
        No_Setback = &H0
        Temp_Setback = &H1
        Perm_Setback = &H2
        Reserved = &H3
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_CLIMATE_CONTROL_SCHEDULE
        SCHEDULE_CHANGED_GET = &H4                 '/*!<This command is used to request a report about any changes done on a schedule. */
        SCHEDULE_CHANGED_REPORT = &H5                 '/*!<This command is used to report whether any changes has been done on the schedules. This command MUST be supported if the Schedule Configuration Command Class is also supported. */
        SCHEDULE_GET = &H2                 '/*!<This command is used to request a Schedule reports. */
        SCHEDULE_OVERRIDE_GET = &H7                 '/*!<This command is used to request the thermostatï¿½s current override state */
        SCHEDULE_OVERRIDE_REPORT = &H8                 '/*!<This command is used to report the thermostatï¿½s current override state. This command SHALL be supported if the schedule override functionality is implemented. */
        SCHEDULE_OVERRIDE_SET = &H6                 '/*!<This command is used to override the Schedule temporary or permanently. Temporary overrides will occur until next time a Schedule starts.This command MAY be supported if the Schedule Command Class is supported */
        SCHEDULE_REPORT = &H3                 '/*!<This command is used to report a Schedule.This command SHALL be supported if the Schedule Command Class is supported. */
        SCHEDULE_SET = &H1                  '/*!<This command is used to program the Schedule. If a Schedule consists of an active transition the value will be ignored. If no active transition is active the value SHALL determine the state of the device.This command is mandatory and SHALL be implemented if the Climate Control Schedule Command Class is supported. */
    End Enum
#Region "Screen Meta Data"
    ''' <summary>
    ''' ZW_SCREEN_META_DATA Commands
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_SCREEN_META_DATA
        ''' <summary>
        ''' VERSION and GET are both 1, so a lookup of 1 may return either name.
        ''' </summary>
        SCREEN_ATTRIBUTES_VERSION = &H1
        SCREEN_ATTRIBUTES_GET = &H1
        SCREEN_ATTRIBUTES_REPORT = &H2
    End Enum
#End Region
    ''' <summary>
    ''' Controller replication commands
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_CONTROLLER_REPLICATION
        CTRL_REPLICATION_TRANSFER_GROUP = &H31
        CTRL_REPLICATION_TRANSFER_GROUP_NAME = &H32
        CTRL_REPLICATION_TRANSFER_SCENE = &H33
        CTRL_REPLICATION_TRANSFER_SCENE_NAME = &H34
        ''' <summary>
        ''' 12 is a name length kept in this enum. It is not an opcode, although it sits among them.
        ''' </summary>
        CTRL_REPLICATION_NAME_MAX_TXT_LEN = &HC
    End Enum

#Region "Protection Data"
    ''' <summary>
    ''' ZW_PROTECTION_SET, ZW_PROTECTION_REPORT Commands
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Enum ZW_CLASS_PROTECTION
        ''' <summary>
        ''' Opcodes and protection states reuse 1 and 2. Only the byte's place in the frame says
        ''' which is meant, and ToString on 1 or 2 may give either name.
        ''' </summary>
        PROTECTION_SET = &H1
        PROTECTION_GET = &H2
        PROTECTION_REPORT = &H3
        PROTECTION_OFF = &H0
        PROTECTION_CHILDPROTECT = &H1
        PROTECTION_NO_OPERATION = &H2
    End Enum
#End Region

#Region "Alarm Data"
    ''' <summary>
    ''' The underlying type is Byte, so every member must be 0-255; First takes &amp;HFF. Types
    ''' 1-&amp;HB and &amp;HFF have the same numbers as ZW_CLASS_ALARM_TYPES.
    ''' </summary>
    <Serializable>
    Public Enum ALARM_REPORT_ZWAVE_ALARM_TYPE As Byte
        Reserved = &H0
        Smoke = &H1
        CO = &H2
        CO2 = &H3
        Heat = &H4
        Water = &H5
        Access_Control = &H6
        Burglar = &H7
        Power_Management = &H8
        System = &H9
        Emergency = &HA
        Alarm_Clock = &HB
        First = &HFF
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_ALARM
        ALARM_VERSION = &H1
        ALARM_VERSION_V2 = &H2
        ALARM_GET = &H4
        ALARM_REPORT = &H5
        ALARM_SET_V2 = &H6
        ALARM_TYPE_SUPPORTED_GET_V2 = &H7
        ALARM_TYPE_SUPPORTED_REPORT_V2 = &H8
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_ALARM_SUPPORTED_REPORT_PROPERTIES
        ''' <summary>
        ''' The low 5 bits count the bitmask bytes (0-31), bits 5-6 are reserved (mask &amp;H60,
        ''' shift 5), and bit 7 is a separate flag. Example: &amp;H82 means two bitmask bytes with
        ''' bit 7 set.
        ''' </summary>
        ALARM_TYPE_SUPPORTED_REPORT_PROPERTIES1_NUMBER_OF_BIT_MASKS_MASK_V2 = &H1F
        ALARM_TYPE_SUPPORTED_REPORT_PROPERTIES1_RESERVED_MASK_V2 = &H60
        ALARM_TYPE_SUPPORTED_REPORT_PROPERTIES1_RESERVED_SHIFT_V2 = &H5
        ALARM_TYPE_SUPPORTED_REPORT_PROPERTIES1_V1_ALARM_BIT_MASK_V2 = &H80
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_ALARM_TYPES
        ALARM_SMOKE_V2 = &H1
        ALARM_CO_V2 = &H2
        ALARM_CO2_V2 = &H3
        ALARM_HEAT_V2 = &H4
        ALARM_WATER_V2 = &H5
        ALARM_ACCESS_CONTROL_V2 = &H6
        ALARM_BURGLAR_V2 = &H7
        ALARM_POWER_MANAGEMENT_V2 = &H8
        ALARM_SYSTEM_V2 = &H9
        ALARM_EMERGENCY_V2 = &HA
        ALARM_CLOCK_V2 = &HB
        ALARM_FIRST_V2 = &HFF
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_ALARM
        SENSOR_ALARM_GET = &H1
        SENSOR_ALARM_REPORT = &H2
        SENSOR_ALARM_SUPPORTED_GET = &H3
        SENSOR_ALARM_SUPPORTED_REPORT = &H4
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_ALARM_MASKS
        NO_ALARM = &H0
        ALL_ALARMS = &HFF
        ''' <summary>
        ''' Each mask is 1 &lt;&lt; the matching type in ZW_CLASS_SENSOR_ALARM_TYPES:
        ''' GENERAL_PURPOSE_ALARM 0 gives &amp;H1 and WATER_LEAK_ALARM 5 gives &amp;H20. ALL_ALARMS
        ''' sets every bit.
        ''' </summary>
        MASK_GENERAL_PURPOSE_ALARM = &H1
        MASK_SMOKE_ALARM = &H2
        MASK_CO_ALARM = &H4
        MASK_CO2_ALARM = &H8
        MASK_HEAT_ALARM = &H10
        MASK_WATER_LEAK_ALARM = &H20
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_ALARM_MODE
        DISABLE_ALL_ALARMS = 0
        DISABLE_IN_ALARM = 1
        DISABLE_BY_BITMASK = 2
        DISABLE_BY_BITMASK_IN_ALARM = 3
    End Enum
    ''' <summary>
    ''' RETURN_FIRST_ALARM_SUPPORTED (&amp;HFF) is outside the 0-5 type range. Each type n has the
    ''' mask 1 &lt;&lt; n in ZW_CLASS_SENSOR_ALARM_MASKS.
    ''' </summary>
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_ALARM_TYPES
        GENERAL_PURPOSE_ALARM = &H0
        SMOKE_ALARM = &H1
        CO_ALARM = &H2
        CO2_ALARM = &H3
        HEAT_ALARM = &H4
        WATER_LEAK_ALARM = &H5
        RETURN_FIRST_ALARM_SUPPORTED = &HFF
    End Enum
#End Region

#Region "Command Class Data"
    ''' <summary>
    ''' 255 sits apart from the sequential 0-2.
    ''' </summary>
    <Serializable>
    Public Enum ALL_SWITCH_MODES
        EXCLUDE_FROM_OFF = 0
        EXCLUDE_FROM_ON = 1
        EXCLUDE_FROM_ALL = 2
        INCLUDE_ALL = 255
    End Enum
    <Serializable>
    Public Enum USER_CODE_ID_STATUS
        AVAILABLE = &H0
        OCCUPIED = &H1
        RESERVED_ADMIN = &H2
        STATUS_NOT_AVAILABLE = &HFF
    End Enum
    ''' <summary>
    ''' Opcodes and status bytes share this enum. APPLICATION_BUSY and
    ''' APPLICATION_BUSY_STATUS_TRY_TIME are both 1, and APPLICATION_REJECTED_REQUEST and
    ''' APPLICATION_BUSY_STATUS_REQUEST_QUEUED are both 2.
    ''' </summary>
    <Serializable>
    Public Enum ZW_CLASS_APPLICATION_STATUS
        APPLICATION_BUSY = &H1
        APPLICATION_BUSY_STATUS_TRY_LATER = &H0
        APPLICATION_BUSY_STATUS_TRY_TIME = &H1
        APPLICATION_BUSY_STATUS_REQUEST_QUEUED = &H2
        APPLICATION_REJECTED_REQUEST = &H2
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_BASIC
        BASIC_SET = &H1
        BASIC_GET = &H2
        BASIC_REPORT = &H3
        ''' <summary>
        ''' BASIC_ON and BASIC_OFF match SWITCHED_ON and SWITCHED_OFF in value. They are level
        ''' bytes, not opcodes.
        ''' </summary>
        BASIC_ON = &HFF
        BASIC_OFF = &H0
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_BATTERY
        BATTERY_GET = &H2
        BATTERY_REPORT = &H3
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_CLOCK
        CLOCK_SET = &H4
        CLOCK_GET = &H5
        CLOCK_REPORT = &H6
        ''' <summary>
        ''' Weekday and hour share one byte. Example: &amp;H6E And CLOCK_WEEKDAY_MASK, shifted right
        ''' by CLOCK_WEEKDAY_SHIFT, gives weekday 3, and &amp;H6E And CLOCK_HOUR_MASK gives hour 14.
        ''' </summary>
        CLOCK_WEEKDAY_MASK = &HE0
        CLOCK_WEEKDAY_SHIFT = &H5
        CLOCK_HOUR_MASK = &H1F
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_CONFIGURATION
        CONFIGURATION_SET = &H4
        CONFIGURATION_GET = &H5
        CONFIGURATION_REPORT = &H6
        ''' <summary>
        ''' The size field is the low 3 bits of its byte.
        ''' </summary>
        CONFIGURATION_SIZE_MASK = &H7
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_LOCK
        LOCK_SET = &H1
        LOCK_GET = &H2
        LOCK_REPORT = &H3
        ''' <summary>
        ''' LOCK_ON has the same value as LOCK_SET, and LOCK_OFF is 0. These are data bytes kept
        ''' beside the opcodes.
        ''' </summary>
        LOCK_ON = &H1
        LOCK_OFF = &H0
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_MANUFACTURER_SPECIFIC
        MANUFACTURER_SPECIFIC_GET = &H4
        MANUFACTURER_SPECIFIC_REPORT = &H5
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_MULTI_CHANNEL
        CAPABILITY_GET = &H9
        CAPABILITY_REPORT = &HA
        CMD_ENCAP = &HD
        END_POINT_FIND = &HB
        END_POINT_FIND_REPORT = &HC
        END_POINT_GET = &H7
        END_POINT_REPORT = &H8
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_MULTI_INSTANCE
        MULTI_INSTANCE_GET = &H4
        MULTI_INSTANCE_REPORT = &H5
        MULTI_INSTANCE_CMD_ENCAP = &H6
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_POWERLEVEL
        POWERLEVEL_SET = &H1
        POWERLEVEL_GET = &H2
        POWERLEVEL_REPORT = &H3
        POWERLEVEL_TEST_NODE_SET = &H4
        POWERLEVEL_TEST_NODE_GET = &H5
        POWERLEVEL_TEST_NODE_REPORT = &H6
        ''' <summary>
        ''' ZW_TEST_FAILED and ZW_TEST_NOT_A_NODEID are both 0, and ZW_TEST_SUCCES equals
        ''' POWERLEVEL_SET. Result bytes and opcodes share these numbers.
        ''' </summary>
        ZW_TEST_FAILED = &H0
        ZW_TEST_SUCCES = &H1
        ZW_TEST_INPROGRESS = &H2
        ZW_TEST_NOT_A_NODEID = &H0
    End Enum
    Public Enum ZW_CLASS_SECURITY
        SECURITY_NONCE_GET = &H40
        SECURITY_NONCE_REPORT = &H80
        SECURITY_SCHEME_GET = &H4
        SECURITY_SCHEME_INHERIT = &H8
        SECURITY_SCHEME_REPORT = &H5
        SECURITY_MESSAGE_ENCAP = &H81
        ''' <summary>
        ''' In value, &amp;HC1 equals SECURITY_MESSAGE_ENCAP (&amp;H81) Or SECURITY_NONCE_GET
        ''' (&amp;H40).
        ''' </summary>
        SECURITY_MESSAGE_ENCAP_NONCE_GET = &HC1
        SECURITY_COMMANDS_SUPPORTED_GET = &H2
        SECURITY_COMMANDS_SUPPORTED_REPORT = &H3
        SECURITY_NETWORK_KEY_SET = &H6
        SECURITY_NETWORK_KEY_VERIFY = &H7
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_BINARY
        SENSOR_BINARY_GET = &H2
        SENSOR_BINARY_REPORT = &H3
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SENSOR_MULTILEVEL
        SENSOR_MULTILEVEL_SUPPORTED_GET_SENSOR = &H1
        SENSOR_MULTILEVEL_SUPPORTED_SENSOR_REPORT = &H2
        SENSOR_MULTILEVEL_SUPPORTED_GET_SCALE = &H3
        SENSOR_MULTILEVEL_SUPPORTED_SCALE_REPORT = &H6
        SENSOR_MULTILEVEL_GET = &H4
        SENSOR_MULTILEVEL_REPORT = &H5
        ''' <summary>
        ''' These masks and shifts describe the same layout that ZWSensor_PrecisionScaleSize packs:
        ''' precision in bits 5-7, scale in bits 3-4, size in bits 0-2.
        ''' </summary>
        SENSOR_MULTILEVEL_PRECISION_MASK = &HE0
        SENSOR_MULTILEVEL_SCALE_MASK = &H18
        SENSOR_MULTILEVEL_SIZE_MASK = &H7
        SENSOR_MULTILEVEL_PRECISION_SHIFT = &H5
        SENSOR_MULTILEVEL_SCALE_SHIFT = &H3
        SENSOR_TYPE_TEMPERATURE_SCALE_C = &H0
        SENSOR_TYPE_TEMPERATURE_SCALE_F = &H1
        SENSOR_TYPE_TEMPERATURE = &H1
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SIMPLE_AV_CONTROL
        SIMPLE_AV_CONTROL_VERSION = &H1
        SIMPLE_AV_CONTROL_SET = &H1
        SIMPLE_AV_CONTROL_GET = &H2
        SIMPLE_AV_CONTROL_REPORT = &H3
        SIMPLE_AV_CONTROL_SUPPORTED_GET = &H4
        SIMPLE_AV_CONTROL_SUPPORTED_REPORT = &H5
        ''' <summary>
        ''' Key states 0-2 overlap opcode values; AV_KEY_UP has the same value as
        ''' SIMPLE_AV_CONTROL_SET and SIMPLE_AV_CONTROL_VERSION.
        ''' </summary>
        AV_KEY_DOWN = 0
        AV_KEY_UP = 1
        AV_KEEP_ALIVE = 2
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SWITCH_ALL
        SWITCH_ALL_SET = &H1
        SWITCH_ALL_GET = &H2
        SWITCH_ALL_REPORT = &H3
        SWITCH_ALL_ON = &H4
        SWITCH_ALL_OFF = &H5
        ALL_ON_PROTECT_OFF = &HFF
        ALL_ON_PROTECT_ON = &H0
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SWITCH_BINARY
        SWITCH_BINARY_SET = &H1
        SWITCH_BINARY_GET = &H2
        SWITCH_BINARY_REPORT = &H3
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_SWITCH_MULTILEVEL
        SWITCH_MULTILEVEL_SET = &H1
        SWITCH_MULTILEVEL_GET = &H2
        SWITCH_MULTILEVEL_REPORT = &H3
        SWITCH_MULTILEVEL_START_LEVEL_CHANGE = &H4
        SWITCH_MULTILEVEL_STOP_LEVEL_CHANGE = &H5
        ''' <summary>
        ''' These are bits 7 and 6 of the level-change byte. LEVEL_CHANGE_MASK equals ROLL_OVER_BIT
        ''' Or DOWN_BIT (&amp;H80 Or &amp;H40).
        ''' </summary>
        SWITCH_MULTILEVEL_ROLL_OVER_BIT = &H80
        SWITCH_MULTILEVEL_DOWN_BIT = &H40
        SWITCH_MULTILEVEL_LEVEL_CHANGE_MASK = &HC0
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_USER_CODE
        USER_CODE_SET = &H1
        USER_CODE_GET = &H2
        USER_CODE_REPORT = &H3
        USER_CODE_USERS_NUMBER_GET = &H4
        USER_CODE_USERS_NUMBER_REPORT = &H5
    End Enum
    <Serializable>
    Public Enum ZW_CLASS_WAKE_UP
        WAKE_UP_INTERVAL_SET = &H4
        WAKE_UP_INTERVAL_GET = &H5
        WAKE_UP_INTERVAL_REPORT = &H6
        WAKE_UP_NOTIFICATION = &H7
        WAKE_UP_NO_MORE_INFORMATION = &H8
        WAKE_UP_CAPABILITIES_GET = &H9
        WAKE_UP_CAPABILITIES_REPORT = &HA
    End Enum
#End Region

End Module
