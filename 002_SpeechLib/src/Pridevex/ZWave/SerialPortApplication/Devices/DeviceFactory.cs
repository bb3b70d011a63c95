/*
 * Opens a device and gives it as the class of the library type it reports.
 */
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.SerialPortSession;
using Pridevex.ZWave.SerialPortTransport;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	public static class DeviceFactory
	{
		/// <summary>Opens the device at "address:port" over TCP.</summary>
		public static Device Open(string portName)
		{
			return Open(new SessionLayer(new SocketTransport()), portName);
		}

		/// <summary>Opens the session layer on the port, asks the device its version and returns the matching class.</summary>
		public static Device Open(ISessionLayer sessionLayer, string portName)
		{
			Device probe = new Device(sessionLayer);
			probe.Open(portName);
			VersionInfo version = probe.GetVersion();
			probe.Dispose();

			Device device;
			switch (version.Library)
			{
				case Libraries.BridgeController: device = new BridgeController(sessionLayer, false); break;
				case Libraries.Installer: device = new InstallerController(sessionLayer, false); break;
				case Libraries.StaticController: device = new StaticUpdateController(sessionLayer, false); break;
				case Libraries.Controller: device = new Controller(sessionLayer, false); break;
				case Libraries.Slave: device = new Slave(sessionLayer); break;
				case Libraries.RoutingSlave: device = new RoutingSlave(sessionLayer); break;
				case Libraries.EnhancedSlave: device = new EnhancedSlave(sessionLayer); break;
				case Libraries.ZensorNetRoutingSlave: device = new ZensorNetRoutingSlave(sessionLayer); break;
				default: device = new Device(sessionLayer); break;
			}
			device.Version = version;
			device.SerialPort = portName;
			device.ConnectionStatus = ConnectionStatuses.Opened;
			return device;
		}
	}
}
