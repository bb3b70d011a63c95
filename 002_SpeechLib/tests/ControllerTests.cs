using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Pridevex.ZWave;
using Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Events;
using Pridevex.ZWave.SerialPortApplication.Devices;
using Xunit;
using ZWaveController;

/// <summary>A controller driven over TCP through the library's own layers, against the controller stand-in.</summary>
public class ControllerTests : IDisposable
{
	/// <summary>
	/// Port 0 lets the system choose a free port, which Port reads back from the listener.
	/// </summary>
	readonly ControllerStandIn standIn = new ControllerStandIn(0, (byte)Libraries.Controller);

	public ControllerTests()
	{
		standIn.Start();
	}

	public void Dispose()
	{
		standIn.Stop();
	}

	/// <summary>Some of the controller's operations wait without a limit; a test gives up after 30 s.</summary>
	static T Within<T>(Func<T> operation)
	{
		Task<T> task = Task.Run(operation);
		Assert.True(task.Wait(TimeSpan.FromSeconds(30)), "no answer in 30 s");
		return task.Result;
	}

	Controller Open()
	{
		return Assert.IsType<Controller>(DeviceFactory.Open("127.0.0.1:" + standIn.Port));
	}

	[Fact]
	public void GetVersion_and_GetNodes_describe_the_network()
	{
		Controller controller = Open();
		Assert.Equal(Libraries.Controller, controller.Version.Library);
		Assert.Equal(2, controller.Version.ZWaveProtocolVersion);
		Assert.Equal(78, controller.Version.ZWaveProtocolSubVersion);

		Within(controller.GetNodes);
		Assert.Equal(new byte[] { 1, 2, 5 }, controller.IncludedNodes.Select(n => n.Id));
		// Nodes come in id order 1, 2, 5, so index 2 is node 5 and index 1 is node 2, whose
		// capability byte 0x80 makes it listening.
		IDeviceInfo sensor = controller.IncludedNodes[2];
		Assert.Equal(0x21, sensor.Generic);
		Assert.Equal(new byte[] { 0x31, 0x80, 0x84, 0x86 }, sensor.SupportedCommandClasses);
		Assert.True(controller.IncludedNodes[1].IsListening);
	}

	[Fact]
	public void The_factory_gives_the_class_of_the_library_type_reported()
	{
		ControllerStandIn bridge = new ControllerStandIn(0, (byte)Libraries.BridgeController);
		bridge.Start();
		try
		{
			Assert.IsType<BridgeController>(DeviceFactory.Open("127.0.0.1:" + bridge.Port));
		}
		finally
		{
			bridge.Stop();
		}
	}

	[Fact]
	public void AddNodeToNetwork_returns_the_added_node_from_its_callbacks()
	{
		Controller controller = Open();
		IDeviceInfo added = Within(controller.AddNodeToNetwork);
		Assert.Equal(3, added.Id);
		Assert.Equal(0x11, added.Generic);
		Assert.Equal(new byte[] { 0x26, 0x27, 0x86 }, added.SupportedCommandClasses);
	}

	[Fact]
	public void SendData_returns_the_transmit_status_and_a_report_arrives_as_an_application_command()
	{
		Controller controller = Open();
		DeviceAppCommandHandlerEventArgs report = null;
		ManualResetEvent reported = new ManualResetEvent(false);
		controller.ApplicationCommandHandlerEvent += args => { report = args; reported.Set(); };

		// The Basic Set stores level 0xFF in node 2 before the Get, so the report the Get brings
		// carries 0xFF; the handler is added beforehand so that report cannot be missed.
		Assert.Equal(TransmitStatuses.CompleteOk, controller.SendData(2, new byte[] { 0x20, 0x01, 0xFF }, TransmitOptions.Acknowledge));
		Assert.Equal(TransmitStatuses.CompleteOk, controller.SendData(2, new byte[] { 0x20, 0x02 }, TransmitOptions.Acknowledge));
		Assert.True(reported.WaitOne(TimeSpan.FromSeconds(10)));
		Assert.Equal(2, report.SourceNodeId);
		Assert.Equal("Value", report.Parameters.Single().Name);
		Assert.Equal(new byte[] { 0xFF }, report.Parameters.Single().Value);

		// a command class that the library does not list goes out all the same
		Assert.Equal(TransmitStatuses.CompleteOk, controller.SendData(2, new byte[] { 0xF1, 0x01 }, TransmitOptions.Acknowledge));
		// a node that is not in the network
		Assert.Equal(TransmitStatuses.NoAck, controller.SendData(9, new byte[] { 0x20, 0x01, 0xFF }, TransmitOptions.Acknowledge));
	}
}
