/*
 * The serial API's values. Function ids, device classes and callback statuses are the ones 001's
 * ZW_Constants.vb lists (FUNC_ID, the MD_/CB_/ST_ enums, ZW_TRANSMIT_STATUS). The programming-mode
 * function ids of CommandTypes are not listed there; they take ids of their own in the range
 * above 0xE0 that the serial API leaves to the vendor.
 */
using System;

namespace Pridevex.ZWave.Enums
{
	/// <summary>
	/// One byte wide, so the function byte of a frame casts straight to this type. Names that share
	/// a value cannot sit in separate case labels of one switch.
	/// </summary>
	public enum CommandTypes : byte
	{
		SerialApiInit = 0x02,
		ApplicationNodeInfo = 0x03,
		/// <summary>
		/// Same value as ApplicationNodeInfo, so Enum.GetName and ToString give one of the two
		/// names for 0x03, with no fixed choice.
		/// </summary>
		SERIAL_API_NODE_INFO = 0x03,
		ApplicationCommand = 0x04,
		SerialApiSetTimeouts = 0x06,
		GetCapabilities = 0x07,
		SetRFReceiveMode = 0x10,
		SetSleepMode = 0x11,
		SendNodeInformation = 0x12,
		SendData = 0x13,
		SendDataMulti = 0x14,
		GetVersion = 0x15,
		RFPowerLevelSet = 0x17,
		SendDataMeta = 0x18,
		GetRandomWord = 0x1C,
		SendDataMR = 0x1D,
		ApplicationUpdateRequest = 0x49,
		RequestNetworkUpdate = 0x53,
		RediscoveryNeeded = 0x59,
		ApplicationSlaveCommand = 0xA1,
		ApplicationCommandHandler_BridgeEvent = 0xA8,
		SERIAL_API_SET_ID = 0xE0,
		BeginProgramming = 0xE1,
		EndProgramming = 0xE2,
		ChipInspection = 0xE3,
		ReadLockBit = 0xE4,
		WriteLockBit = 0xE5,
		SetWriteTime = 0xE6,
		SetProtocolWorkMode = 0xE7,
		SetLibraryWorkMode = 0xE8,
		SetModemBit = 0xE9,
		ControlMessage = 0xEA,
		SetSerialMode = 0xEB,
		GetCurrentFwVersion = 0xEC,
		GENERIC_LED_SWITCH = 0xED,
	}

	/// <summary>
	/// SessionLayer writes every request and non-request frame with REQUEST.
	/// </summary>
	public enum FrameTypes : byte { REQUEST = 0x00, RESPONSE = 0x01 }

	/// <summary>
	/// SerialAPIConstants gives these same values as byte constants.
	/// </summary>
	public enum HeaderTypes : byte { SOF = 0x01, ACK = 0x06, NAK = 0x15, CAN = 0x18 }

	public enum TransmitStatuses : byte
	{
		/// <summary>
		/// NoAck, TransmitOptionNotAck and TransmitErrorNoAck are all 0x01, so a test against any
		/// one of them matches the same status byte.
		/// </summary>
		CompleteOk = 0x00,
		NoAck = 0x01,
		TransmitOptionNotAck = 0x01,
		TransmitErrorNoAck = 0x01,
		CompleteFail = 0x02,
		RoutingNotIdle = 0x03,
		CompleteNoRoute = 0x04,
	}

	/// <summary>
	/// Bits combine, for example Acknowledge | AutoRoute is 0x05; bit 0x08 has no name.
	/// </summary>
	[Flags]
	public enum TransmitOptions : byte { None = 0x00, Acknowledge = 0x01, LowPower = 0x02, AutoRoute = 0x04, NoRoute = 0x10 }

	/// <summary>
	/// DeviceFactory sets Opened on the device it returns.
	/// </summary>
	public enum ConnectionStatuses { Closed = 0, Opened = 1 }

	/// <summary>The library type byte that GetVersion reports.</summary>
	public enum Libraries : byte
	{
		NoLibrary = 0,
		StaticController = 1,
		Controller = 2,
		EnhancedSlave = 3,
		Slave = 4,
		Installer = 5,
		RoutingSlave = 6,
		BridgeController = 7,
		DeviceUnderTest = 8,
		ZensorNetRoutingSlave = 9,
	}

	/// <summary>
	/// Two names each for 0 and 1; Deleted at 0x80 sits apart from the small values.
	/// </summary>
	public enum LearnMode : byte { Disable = 0, LearnModeDisable = 0, Enable = 1, Started = 1, Done = 6, Failed = 7, Deleted = 0x80 }

	public enum SlaveLearnMode : byte
	{
		SlaveLearnModeDisable = 0,
		SlaveLearnModeEnable = 1,
		SlaveLearnModeAssignIds = 2,
		SlaveLearnModeAssignReturnRoute = 3,
	}

	/// <summary>
	/// Add and remove share values, 1 and 5. AddNodeAnyWide is AddNodeAny with bit 0x80 set: 0x01 |
	/// 0x80 = 0x81.
	/// </summary>
	public enum Mode : byte
	{
		AddNodeAny = 1,
		RemoveNodeAny = 1,
		StopAddNode = 5,
		StopRemoveNode = 5,
		StopAddFailed = 6,
		AddNodeAnyWide = 0x81,
	}

	/// <summary>
	/// Int-based flags with one bit each, for example 0x08 | 0x10 = 0x18 holds IsRealPrimary
	/// together with IsSucEnabled.
	/// </summary>
	[Flags]
	public enum ControllerRoles
	{
		IsSecondary = 0x01,
		IsOnOtherNetwork = 0x02,
		IsSisPresent = 0x04,
		IsRealPrimary = 0x08,
		IsSucEnabled = 0x10,
		IsSis = 0x20,
		IsInclusionController = 0x40,
	}

	public enum ControllerChangeMode : byte { Start = 2, Stop = 5, StopFailed = 6 }

	public enum CreateNewPrimaryControllerMode : byte { Start = 2, Stop = 5, StopFailed = 6 }

	/// <summary>
	/// Only Normal has an explicit value; the rest count up by one, so Minus9dB is 9.
	/// </summary>
	public enum PowerLevels : byte { Normal = 0, Minus1dB, Minus2dB, Minus3dB, Minus4dB, Minus5dB, Minus6dB, Minus7dB, Minus8dB, Minus9dB }

	public enum SleepMode : byte { Sleep = 0, PowerDown = 1 }

	public enum LedTypes : byte { Green = 0, Red = 1 }

	public enum RequestNetworkUpdateStatuses : byte { Done = 0, Abort = 1, Wait = 2, Disabled = 3, Overflow = 4 }

	public enum FailedNodeStatus : byte { NodeOk = 0, Failed = 1, NotRemoved = 2, FailReplace = 3, FailReplaceDone = 4, FailReplaceFailed = 5 }

	/// <summary>
	/// Starts at 0x21, so a zero status byte matches no member.
	/// </summary>
	public enum RequestNeighborUpdateStatuses : byte { Started = 0x21, Done = 0x22, Failed = 0x23 }

	public enum NodeStatuses : byte
	{
		NodeLearnReady = 1,
		NodeFound = 2,
		NodeSlaveDone = 3,
		NodeControllerDone = 4,
		NodeProtocolDone = 5,
		NodeDone = 6,
		NodeAddFailed = 7,
	}

	/// <summary>The status byte of an application (controller) update, function 0x49.</summary>
	public enum ApplicationControllerUpdateStatuses : byte
	{
		TransmitCompleted = 0x00,
		TransmitFailed = 0x01,
		ActionDone = 0x10,
		NodeDeleted = 0x20,
		NodeAdded = 0x40,
		ActionAborted = 0x81,
		RequestedNodeInfoReceived = 0x82,
		NodeInfoReceived = 0x84,
	}

	public enum SetSucReturnValue : byte { Failed = 0, Success = 1, SucSelfCalled = 2 }

	public enum SpiCommandRetrunValues : byte { Ok = 0x00, OkLockBitDetected = 0x01, Failed = 0xFF }

	public enum WorkingModes : byte { Protocol = 0, Library = 1 }

	public enum RediscoveryNeededReturnValues : byte { Done = 0, Failed = 1 }

	/// <summary>
	/// Only the top two bits have names. Test one with (capability &amp;
	/// (byte)Capabilities.IsListening) != 0.
	/// </summary>
	[Flags]
	public enum Capabilities : byte { IsListening = 0x80, Routing = 0x40 }
}
