/*
 * The Z-Wave generic device classes with their specific classes, the same ids as 001's
 * ZW_GENERIC_DEVICE_CLASS and ZW_SPECIFIC_DEVICE_CLASS.
 */
using System.Collections.Generic;

namespace Pridevex.ZWave
{
	/// <summary>
	/// One shared table: the constructor is private, and Instance is built when the type
	/// initializes. Building it fills the list that FindByKey searches, so every lookup goes
	/// through that single object.
	/// </summary>
	public class GenericDevices
	{
		/// <summary>
		/// The compiler numbers these from 0 in order, so they are not device keys:
		/// PowerSwitchBinary is 16 here while its Key in the table is 0x01.
		/// </summary>
		public enum SpecificDeviceTypes
		{
			NotUsed,
			PortableRemoteController,
			PortableSceneController,
			PortableInstallerTool,
			PcController,
			SceneController,
			CTRL_AV_StaticUpdateController,
			SatelliteReceiver,
			SimpleDisplay,
			ThermostatHeating,
			ThermostatGeneral,
			SetbackScheduleThermostat,
			SetpointThermostat,
			SetbackThermostat,
			SimpleWindowCovering,
			RepeaterSlave,
			PowerSwitchBinary,
			SceneSwitchBinary,
			PowerSwitchMultilevel,
			MotorMultiposition,
			SceneSwitchMultilevel,
			SwitchRemoteBinary,
			SwitchRemoteMultilevel,
			SwitchToggleBinary,
			SwitchToggleMultilevel,
			RoutingSensorBinary,
			RoutingSensorMultilevel,
			ChimneyFan,
			SimpleMeter,
			DoorLock,
			AdvancedDoorLock,
			BasicRoutingAlarmSensor,
			RoutingAlarmSensor,
			ZensorNetAlarmSensor,
			RoutingSmokeSensor,
		}

		/// <summary>
		/// Key is unique only within its generic class; 0x01 recurs under many classes in the
		/// table.
		/// </summary>
		public class SpecificDevice
		{
			public SpecificDevice(SpecificDeviceTypes type, byte key, string name)
			{
				Type = type;
				Key = key;
				Name = name;
			}
			public SpecificDeviceTypes Type { get; private set; }
			public byte Key { get; private set; }
			public string Name { get; private set; }
		}

		public class GenericDevice
		{
			/// <summary>
			/// The params array is copied into a new List, so later changes to the caller's array
			/// do not reach Specifics. A class built with no specifics gets an empty list, not
			/// null.
			/// </summary>
			public GenericDevice(byte key, string name, string help, params SpecificDevice[] specifics)
			{
				Key = key;
				Name = name;
				Help = help;
				Specifics = new List<SpecificDevice>(specifics);
			}
			public byte Key { get; private set; }
			public string Name { get; private set; }
			public string Help { get; private set; }
			public List<SpecificDevice> Specifics { get; private set; }

			/// <summary>Returns null when this class has no such specific class.</summary>
			public SpecificDevice FindSpecificByName(SpecificDeviceTypes type)
			{
				return Specifics.Find(s => s.Type == type);
			}
		}

		/// <summary>
		/// Static readonly and set during type initialization, so every FindByKey call sees the
		/// same fully built list.
		/// </summary>
		public static readonly GenericDevices Instance = new GenericDevices();

		/// <summary>
		/// Holds the generic classes in constructor order. The keys in it are all distinct, so
		/// Find's first match is the only match.
		/// </summary>
		private readonly List<GenericDevice> mDevices;

		/// <summary>
		/// These two are the very objects placed in mDevices, so FindByKey(0x01) returns the same
		/// instance as GENERIC_TYPE_GENERIC_CONTROLLER.
		/// </summary>
		public GenericDevice GENERIC_TYPE_GENERIC_CONTROLLER { get; private set; }
		public GenericDevice GENERIC_TYPE_STATIC_CONTROLLER { get; private set; }

		private GenericDevices()
		{
			GENERIC_TYPE_GENERIC_CONTROLLER = new GenericDevice(0x01, "Generic Controller", "Portable controller",
				new SpecificDevice(SpecificDeviceTypes.PortableRemoteController, 0x01, "Portable Remote Controller"),
				new SpecificDevice(SpecificDeviceTypes.PortableSceneController, 0x02, "Portable Scene Controller"),
				new SpecificDevice(SpecificDeviceTypes.PortableInstallerTool, 0x03, "Portable Installer Tool"));
			GENERIC_TYPE_STATIC_CONTROLLER = new GenericDevice(0x02, "Static Controller", "Static PC or bridge controller",
				new SpecificDevice(SpecificDeviceTypes.PcController, 0x01, "PC Controller"),
				new SpecificDevice(SpecificDeviceTypes.SceneController, 0x02, "Scene Controller"),
				new SpecificDevice(SpecificDeviceTypes.CTRL_AV_StaticUpdateController, 0x03, "Static Update Controller"),
				new SpecificDevice(SpecificDeviceTypes.SatelliteReceiver, 0x04, "Satellite Receiver"));
			// Twenty-one classes. AV Control Point, Z/IP Gateway, Z/IP Node, Pulse Meter, Semi
			// Interoperable and Non Interoperable have no specifics, so FindSpecificByName on them
			// gives null. Specific keys may skip: Binary Switch has 0x01 and 0x03 but no 0x02.
			mDevices = new List<GenericDevice>
			{
				GENERIC_TYPE_GENERIC_CONTROLLER,
				GENERIC_TYPE_STATIC_CONTROLLER,
				new GenericDevice(0x03, "AV Control Point", ""),
				new GenericDevice(0x04, "Display", "", new SpecificDevice(SpecificDeviceTypes.SimpleDisplay, 0x01, "Simple Display")),
				new GenericDevice(0x08, "Thermostat", "",
					new SpecificDevice(SpecificDeviceTypes.ThermostatHeating, 0x01, "Thermostat Heating"),
					new SpecificDevice(SpecificDeviceTypes.ThermostatGeneral, 0x02, "Thermostat General"),
					new SpecificDevice(SpecificDeviceTypes.SetbackScheduleThermostat, 0x03, "Setback Schedule Thermostat"),
					new SpecificDevice(SpecificDeviceTypes.SetpointThermostat, 0x04, "Setpoint Thermostat"),
					new SpecificDevice(SpecificDeviceTypes.SetbackThermostat, 0x05, "Setback Thermostat")),
				new GenericDevice(0x09, "Window Covering", "", new SpecificDevice(SpecificDeviceTypes.SimpleWindowCovering, 0x01, "Simple Window Covering")),
				new GenericDevice(0x0F, "Repeater Slave", "", new SpecificDevice(SpecificDeviceTypes.RepeaterSlave, 0x01, "Repeater Slave")),
				new GenericDevice(0x10, "Binary Switch", "On/Off power switch",
					new SpecificDevice(SpecificDeviceTypes.PowerSwitchBinary, 0x01, "Power Switch Binary"),
					new SpecificDevice(SpecificDeviceTypes.SceneSwitchBinary, 0x03, "Scene Switch Binary")),
				new GenericDevice(0x11, "Multilevel Switch", "Variable power switch",
					new SpecificDevice(SpecificDeviceTypes.PowerSwitchMultilevel, 0x01, "Power Switch Multilevel"),
					new SpecificDevice(SpecificDeviceTypes.MotorMultiposition, 0x03, "Motor Multiposition"),
					new SpecificDevice(SpecificDeviceTypes.SceneSwitchMultilevel, 0x04, "Scene Switch Multilevel")),
				new GenericDevice(0x12, "Remote Switch", "",
					new SpecificDevice(SpecificDeviceTypes.SwitchRemoteBinary, 0x01, "Switch Remote Binary"),
					new SpecificDevice(SpecificDeviceTypes.SwitchRemoteMultilevel, 0x02, "Switch Remote Multilevel")),
				new GenericDevice(0x13, "Toggle Switch", "",
					new SpecificDevice(SpecificDeviceTypes.SwitchToggleBinary, 0x01, "Switch Toggle Binary"),
					new SpecificDevice(SpecificDeviceTypes.SwitchToggleMultilevel, 0x02, "Switch Toggle Multilevel")),
				new GenericDevice(0x14, "Z/IP Gateway", ""),
				new GenericDevice(0x15, "Z/IP Node", ""),
				new GenericDevice(0x20, "Binary Sensor", "Motion sensor",
					new SpecificDevice(SpecificDeviceTypes.RoutingSensorBinary, 0x01, "Routing Sensor Binary")),
				new GenericDevice(0x21, "Multilevel Sensor", "Temperature, humidity and other sensors",
					new SpecificDevice(SpecificDeviceTypes.RoutingSensorMultilevel, 0x01, "Routing Sensor Multilevel"),
					new SpecificDevice(SpecificDeviceTypes.ChimneyFan, 0x02, "Chimney Fan")),
				new GenericDevice(0x30, "Pulse Meter", ""),
				new GenericDevice(0x31, "Meter", "", new SpecificDevice(SpecificDeviceTypes.SimpleMeter, 0x01, "Simple Meter")),
				new GenericDevice(0x40, "Entry Control", "Door lock",
					new SpecificDevice(SpecificDeviceTypes.DoorLock, 0x01, "Door Lock"),
					new SpecificDevice(SpecificDeviceTypes.AdvancedDoorLock, 0x02, "Advanced Door Lock")),
				new GenericDevice(0x50, "Semi Interoperable", ""),
				new GenericDevice(0xA1, "Alarm Sensor", "",
					new SpecificDevice(SpecificDeviceTypes.BasicRoutingAlarmSensor, 0x01, "Basic Routing Alarm Sensor"),
					new SpecificDevice(SpecificDeviceTypes.RoutingAlarmSensor, 0x02, "Routing Alarm Sensor"),
					new SpecificDevice(SpecificDeviceTypes.ZensorNetAlarmSensor, 0x04, "Zensor Net Alarm Sensor"),
					new SpecificDevice(SpecificDeviceTypes.RoutingSmokeSensor, 0x07, "Routing Smoke Sensor")),
				new GenericDevice(0xFF, "Non Interoperable", ""),
			};
		}

		/// <summary>Returns null for an id that is no generic device class.</summary>
		public static GenericDevice FindByKey(byte key)
		{
			// A linear scan of the list. A key with no class, such as 0x05, gives null, so callers
			// check the result before using it.
			return Instance.mDevices.Find(d => d.Key == key);
		}
	}
}
