/*
 * The device contracts of the library.
 */
using System.Collections.Generic;

namespace Pridevex.ZWave.Devices
{
	/// <summary>
	/// The smallest device contract: an id and a generic class byte, both read-only here.
	/// </summary>
	public interface IDevice
	{
		byte Id { get; }
		byte Generic { get; }
	}

	/// <summary>A node as the controller describes it.</summary>
	public interface IDeviceInfo : IDevice
	{
		/// <summary>
		/// The new modifier hides IDevice's read-only Id with a settable one. One public get/set
		/// property satisfies both, and callers holding either interface then see the same value.
		/// </summary>
		new byte Id { get; set; }
		byte[] HomeId { get; set; }
		byte Capability { get; set; }
		byte Security { get; set; }
		byte Reserved { get; set; }
		byte Basic { get; set; }
		/// <summary>
		/// Hidden the same way as Id, here for the generic class byte.
		/// </summary>
		new byte Generic { get; set; }
		byte Specific { get; set; }
		bool IsSlaveApi { get; set; }
		bool IsVirtual { get; set; }
		byte[] SupportedCommandClasses { get; set; }
		/// <summary>
		/// The only member of IDeviceInfo without a setter, so an implementer must derive or store
		/// the value itself.
		/// </summary>
		bool IsListening { get; }
		string Type { get; set; }
	}

	public interface IDeviceTimer { }

	public interface IDeviceLed { }

	public interface IFlashPage { }

	public interface IDeviceFlash
	{
		/// <summary>
		/// Write-only: the device is handed in after construction and cannot be read back through
		/// this interface.
		/// </summary>
		IDevice Device { set; }
		List<IFlashPage> Pages { set; }
		void Erase(bool isAsic);
	}

	public interface IDeviceMemory
	{
		IDevice Device { set; }
		byte GetId();
	}

	/// <summary>
	/// These interfaces have no members, so code can only test an object's type against them.
	/// </summary>
	public interface IController { }
	public interface IBridgeController { }
	public interface ISlave { }
	public interface IRoutingSlave { }
	public interface IEnhancedSlave { }
	public interface IInstallerController { }
	public interface IStaticUpdateController { }
	public interface IZensorNetRoutingSlave { }
}

namespace Pridevex.ZWave.Exceptions
{
	/// <summary>
	/// Carries a fixed message and no inner exception.
	/// </summary>
	public class InvalidResponseSerialApiException : System.Exception
	{
		public InvalidResponseSerialApiException() : base("The device gave an invalid response.") { }
	}

	public class NotSupportedCommandSerialApiException : System.Exception
	{
		public NotSupportedCommandSerialApiException() : base("The device does not support this serial API command.") { }
	}

	public class ApplicationLayerException : System.Exception
	{
		public ApplicationLayerException(string message) : base(message) { }
	}
}

namespace Pridevex.ZWave.Logging
{
	/// <summary>One logged frame or handshake byte.</summary>
	public class LogPacket
	{
		/// <summary>
		/// CommandName comes from Enum.GetName. It is null for a command byte that no member of
		/// enumForCommand has. Where several members share the value, as 0x03 does in CommandTypes,
		/// it is one of their names, with no fixed choice. Payload keeps the caller's array, not a
		/// copy.
		/// </summary>
		public LogPacket(byte[] payload, bool isPut, bool isRequest, System.DateTime time, byte command, System.Type enumForCommand)
		{
			Payload = payload;
			IsPut = isPut;
			IsRequest = isRequest;
			Time = time;
			Command = command;
			CommandName = System.Enum.GetName(enumForCommand, command);
		}
		public byte[] Payload { get; private set; }
		public bool IsPut { get; private set; }
		public bool IsRequest { get; private set; }
		public System.DateTime Time { get; private set; }
		public byte Command { get; private set; }
		public string CommandName { get; private set; }
	}
}

namespace Pridevex.ZWave.LogFile { }

namespace Pridevex.ZWave.Serial { }
