/*
 * The command classes known per node. A node not yet known is asked for its node information
 * through the controller; with external storage the classes are also kept in a file beside the
 * library, so that a later run knows them without asking.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	public class CommandClassesStore
	{
		private readonly Controller mController;
		private readonly string mStorageFile;
		private readonly Dictionary<byte, byte[]> mClasses = new Dictionary<byte, byte[]>();

		public CommandClassesStore(Controller controller, bool useExternalStorage)
		{
			mController = controller;
			if (useExternalStorage)
			{
				mStorageFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CommandClassesStore.txt");
				if (File.Exists(mStorageFile))
				{
					foreach (string line in File.ReadAllLines(mStorageFile))
					{
						string[] parts = line.Split(':');
						mClasses[byte.Parse(parts[0])] = parts[1].Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(b => Convert.ToByte(b, 16)).ToArray();
					}
				}
			}
		}

		/// <summary>The node's command classes; empty when the node does not answer.</summary>
		public byte[] CmdClasses(byte nodeId)
		{
			byte[] classes;
			if (!mClasses.TryGetValue(nodeId, out classes))
			{
				IDeviceInfo node = mController.RequestNodeInfo(nodeId);
				if (node == null || node.SupportedCommandClasses == null)
				{
					return new byte[0];
				}
				classes = node.SupportedCommandClasses;
				mClasses[nodeId] = classes;
				if (mStorageFile != null)
				{
					File.WriteAllLines(mStorageFile, mClasses.Select(n => n.Key + ":" + Tools.ToHexString(n.Value)));
				}
			}
			return classes;
		}
	}

	/// <summary>The LEDs of a device.</summary>
	public class DeviceLedCollection : List<DeviceLed>
	{
	}

	/// <summary>A page of the chip's flash, as many bytes as Constants.BYTES_IN_PAGE.</summary>
	public class FlashPage : IFlashPage
	{
		public FlashPage()
		{
			Data = Enumerable.Repeat(Constants.BLANK_VALUE, Constants.BYTES_IN_PAGE).ToArray();
		}

		public byte[] Data { get; private set; }
	}

	/// <summary>The chip's flash as the device's pages of it.</summary>
	public class DeviceFlash : IDeviceFlash
	{
		/// <summary>Erasing works on the pages held here, so the session layer is not kept.</summary>
		public DeviceFlash(ISessionLayer sessionLayer)
		{
		}

		public IDevice Device { get; set; }

		public List<IFlashPage> Pages { get; set; }

		/// <summary>Every page reads blank afterwards.</summary>
		public void Erase(bool isAsic)
		{
			int pages = Pages == null ? Constants.PAGES_IN_FLASH : Pages.Count;
			Pages = Enumerable.Range(0, pages).Select(i => (IFlashPage)new FlashPage()).ToList();
		}
	}

	/// <summary>The device's memory, read through the serial API's memory functions.</summary>
	public class DeviceMemory : IDeviceMemory
	{
		private const byte MEMORY_GET_ID = 0x20;
		private readonly ISessionLayer mSessionLayer;

		public DeviceMemory(ISessionLayer sessionLayer)
		{
			mSessionLayer = sessionLayer;
		}

		public IDevice Device { get; set; }

		/// <summary>Reads the home id and node id; both are also set on the device. Returns the node id.</summary>
		public byte GetId()
		{
			byte[] response = mSessionLayer.ExecuteRequest(MEMORY_GET_ID);
			if (response == null || response.Length < 5)
			{
				return 0;
			}
			Device device = Device as Device;
			if (device != null)
			{
				device.HomeId = new[] { response[0], response[1], response[2], response[3] };
				device.Id = response[4];
			}
			return response[4];
		}
	}
}
