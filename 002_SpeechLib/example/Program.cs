/*
 * Connects to a Z-Wave controller at host:port, prints its network and switches the first switch
 * on with a Basic Set.
 *
 *     mono Example.exe 127.0.0.1:4000
 */
using System;
using System.Linq;
using Pridevex.ZWave;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.SerialPortApplication.Devices;

/// <summary>
/// Runs as one pass: the node listing only prints, and the node to switch is picked afterward from
/// IncludedNodes.
/// </summary>
class Program
{
	static void Main(string[] args)
	{
		// Throws if no argument is given, and the cast throws if the opened device is not a
		// Controller.
		Controller controller = (Controller)DeviceFactory.Open(args[0]);
		Console.WriteLine("Library: {0} {1}", controller.Version.Version.Trim(), controller.Version.Library);
		controller.Memory.GetId();
		Console.WriteLine("Home id: {0}, controller node {1}", Tools.ToHexString(controller.HomeId), controller.Id);

		foreach (IDeviceInfo node in controller.GetNodes())
		{
			// A class value with no named enum member prints as its number.
			string classes = string.Join(", ", node.SupportedCommandClasses.Select(c => ((CommandClasses.Types)c).ToString()));
			Console.WriteLine("Node {0}: {1} [{2}]", node.Id, node.Type, classes);
		}

		// First throws when no included node other than the controller has a generic value of 0x10
		// or 0x11.
		IDeviceInfo light = controller.IncludedNodes.First(n => n.Id != controller.Id && (n.Generic == 0x10 || n.Generic == 0x11));
		TransmitStatuses status = controller.SendData(light.Id, new byte[] { (byte)CommandClasses.Types.Basic, 0x01, 0xFF }, TransmitOptions.Acknowledge | TransmitOptions.AutoRoute);
		Console.WriteLine("Basic Set on to node {0}: {1}", light.Id, status);
		controller.Close();
	}
}
