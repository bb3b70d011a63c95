/*
 * The layer contracts of the library and its small shared types.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.Logging;

namespace Pridevex.ZWave
{
	/// <summary>Requests, responses and callbacks over a frame layer.</summary>
	public interface ISessionLayer
	{
		/// <summary>Raised for every frame the device sends.</summary>
		event ResponseReceivedEventHandler ResponseReceived;
		void Open(string portName);
		void Close();
		/// <summary>While false, SequenceNumber gives the same callback id on every read.</summary>
		bool IsAutoIncrementSequenceNumber { get; set; }
		byte SequenceNumber { get; }
		TimeSpan RequestTimeout { get; }
		/// <summary>Sends a request and returns the payload of its response, or null on timeout.</summary>
		byte[] ExecuteRequest(byte commandType, params byte[] parameters);
		/// <summary>Returns the response and the callbacks of the same function that follow it, at most frames of them.</summary>
		List<byte[]> ExecuteRequest(byte commandType, int frames, int timeoutMs, params byte[] parameters);
		void ExecuteNonRequest(byte commandType, params byte[] parameters);
	}

	public interface ITransportLayer
	{
		event DataReceivedEventHandler DataReceived;
		void Open(string portName);
		void Close();
		int Write(byte[] data);
	}

	public interface IFrameLayer
	{
		event FrameReceivedEventHandler FrameReceived;
		event FrameReceivedEventHandler AcknowledgeReceived;
		event ExceptionReceivedEventHandler ExceptionReceived;
		void Init(ITransportLayer transportLayer, BindingList<LogPacket> logDataSource);
		void Open(string portName);
		void Close();
		int Write(byte[] data);
		int Write(IDataFrame frame);
		IDataFrame CreateDataFrame(FrameTypes frameType, byte commandType, params byte[] parameters);
		bool RetransmissionQueueLocked { get; set; }
	}

	public interface IDataFrame
	{
		byte[] GetPayload();
		FrameTypes Type { get; }
		byte Command { get; }
	}

	public static class SerialAPIConstants
	{
		public const byte SOF = (byte)HeaderTypes.SOF;
		public const byte ACK = (byte)HeaderTypes.ACK;
		public const byte NAK = (byte)HeaderTypes.NAK;
		public const byte CAN = (byte)HeaderTypes.CAN;
	}

	public static class FunctionClasses
	{
		public const byte FUNC_ID_ZW_SEND_SLAVE_NODE_INFO = 0xA2;
		public const byte FUNC_ID_ZW_SEND_SLAVE_DATA = 0xA3;
		public const byte FUNC_ID_ZW_GET_VIRTUAL_NODES = 0xA5;
	}

	/// <summary>The flash geometry of the chip, set by Device.ReadSignatureBits.</summary>
	public static class Constants
	{
		public static byte BLANK_VALUE = 0xFF;
		public static int FLASH_SIZE = 0x8000;
		public static int PAGES_IN_FLASH = 0x0080;
		public static int BYTES_IN_PAGE = 0x0100;
	}

	public class VersionInfo
	{
		public string Version { get; set; }
		public byte ZWaveProtocolVersion { get; set; }
		public byte ZWaveProtocolSubVersion { get; set; }
		public byte ZWaveApplicationVersion { get; set; }
		public byte ZWaveApplicationSubVersion { get; set; }
		public Libraries Library { get; set; }
	}

	/// <summary>A bitmask whose bit n-1 stands for id n, as the device reports its supported functions.</summary>
	public class NodeBitmask
	{
		private byte[] mask = new byte[0];

		public void Store(byte[] bitmask)
		{
			mask = (byte[])bitmask.Clone();
		}

		public bool ZWaveNodeMaskNodeIn(byte id)
		{
			int bit = id - 1;
			return id > 0 && bit / 8 < mask.Length && (mask[bit / 8] & (1 << (bit % 8))) != 0;
		}

		public int Length
		{
			get { return mask.Length; }
		}
	}

	/// <summary>A set of node ids, given as the bitmask the device sends (bit n-1 for node n).</summary>
	public class NodeMask
	{
		private readonly NodeBitmask mask = new NodeBitmask();

		public NodeMask()
		{
		}

		public NodeMask(byte[] bitmask)
		{
			if (bitmask != null)
			{
				mask.Store(bitmask);
			}
		}

		public bool Get(byte nodeId)
		{
			return mask.ZWaveNodeMaskNodeIn(nodeId);
		}
	}

	public static class Tools
	{
		public static DateTime CurrentDateTime
		{
			get { return DateTime.Now; }
		}

		public static string ToHexString(byte value)
		{
			return value.ToString("X2");
		}

		public static string ToHexString(byte[] values)
		{
			return values == null ? "" : BitConverter.ToString(values).Replace('-', ' ');
		}

		public static void _writeDebugDiagnosticMessage(string message, bool withThreadId, bool withTime)
		{
			_writeDebugDiagnosticMessage(message, withThreadId, withTime, 0);
		}

		public static void _writeDebugDiagnosticMessage(string message, bool withThreadId, bool withTime, int level)
		{
			System.Diagnostics.Debug.WriteLine((withTime ? CurrentDateTime.ToString("HH:mm:ss.fff ") : "")
				+ (withThreadId ? "[" + System.Threading.Thread.CurrentThread.ManagedThreadId + "] " : "")
				+ new string(' ', level * 2) + message);
		}
	}
}
