/*
 * The Z-Wave command classes. Types holds their one-byte ids, the same list as 001's
 * ZW_Command_Classes_OLD with one name for each id; the commands of each class and their
 * parameters come from CommandClasses.txt, shipped inside the library.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace Pridevex.ZWave
{
	public partial class CommandClasses
	{
		/// <summary>The names the commands of the classes go by.</summary>
		public enum CommandTypes
		{
			/// <summary>
			/// Load maps the second word of each command line onto these members with Enum.Parse.
			/// That call matches case exactly, so each command name in CommandClasses.txt must be
			/// spelled as one of them or loading throws.
			/// </summary>
			Set, Get, Report, TransferGroup, TransferGroupName, TransferScene, TransferSceneName, Busy, RejectedRequest, StartLevelChange, StopLevelChange, On, Off, SupportedGet, SupportedReport, ChangedGet, ChangedReport, OverrideSet, OverrideGet, OverrideReport, Encap, OperationSet, OperationGet, OperationReport, ConfigurationSet, ConfigurationGet, ConfigurationReport, UsersNumberGet, UsersNumberReport, TestNodeSet, TestNodeGet, TestNodeReport, NameSet, NameGet, NameReport, LocationSet, LocationGet, LocationReport, Hail, IntervalSet, IntervalGet, IntervalReport, Notification, NoMoreInformation, Remove, GroupingsGet, GroupingsReport, CommandClassGet, CommandClassReport, TimeGet, TimeReport, DateGet, DateReport, SchemeGet, SchemeReport, NetworkKeySet, NetworkKeyVerify, SchemeInherit, NonceGet, NonceReport, MessageEncapsulation, MessageEncapsulationNonceGet
		}

		/// <summary>One parameter of a command. Size is its length in bytes, 0 for the rest of the payload.</summary>
		public class Parameter
		{
			public string Name { get; internal set; }
			/// <summary>
			/// Size stays 0 both for a '*' parameter and for a size(...) one, so a reader must test
			/// SizeFrom before treating 0 as the rest of the payload.
			/// </summary>
			public int Size { get; internal set; }
			/// <summary>An earlier parameter whose low three bits give this one's size, or null.</summary>
			public string SizeFrom { get; internal set; }
		}

		public class Command
		{
			/// <summary>
			/// Parsed as hex from the first word of its line, so '0A' gives 10.
			/// </summary>
			public byte Key { get; internal set; }
			public CommandTypes Name { get; internal set; }
			public List<Parameter> Parameters { get; } = new List<Parameter>();
		}

		public class CommandClass
		{
			public Types Key { get; internal set; }
			public List<Command> Commands { get; } = new List<Command>();

			/// <summary>Returns null when the class has no command with this key.</summary>
			public Command FindCommandByKey(byte key)
			{
				// List.Find returns the first match, so when the file lists two commands with one
				// key, the earlier one wins.
				return Commands.Find(c => c.Key == key);
			}

			public Command FindCommandByName(CommandTypes name)
			{
				return Commands.Find(c => c.Name == name);
			}
		}

		/// <summary>
		/// Filled once, when the type is first used. A missing resource or a malformed line throws
		/// there, and the runtime then reports TypeInitializationException on that use and every
		/// later use of CommandClasses.
		/// </summary>
		private static readonly List<CommandClass> mClasses = Load();

		/// <summary>Returns null for an id that no class in CommandClasses.txt has.</summary>
		public static CommandClass FindByName(Types key)
		{
			// Matches on the class id, as FindCommandByKey matches on command keys.
			return mClasses.Find(c => c.Key == key);
		}

		private static List<CommandClass> Load()
		{
			List<CommandClass> classes = new List<CommandClass>();
			// If no resource has this name the stream is null, and the StreamReader constructor
			// throws ArgumentNullException.
			using (Stream stream = typeof(CommandClasses).Assembly.GetManifestResourceStream("Pridevex.ZWave.CommandClasses.txt"))
			using (StreamReader reader = new StreamReader(stream))
			{
				string line;
				while ((line = reader.ReadLine()) != null)
				{
					// Only a '#' in the first column marks a comment; an indented one falls
					// through and is parsed as a command line.
					if (line.Trim().Length == 0 || line.StartsWith("#"))
					{
						continue;
					}
					// A line starting in column 0 opens a class, and its trimmed text must name a
					// Types member. Each indented line after it adds a command to that class.
					if (!char.IsWhiteSpace(line[0]))
					{
						classes.Add(new CommandClass { Key = (Types)Enum.Parse(typeof(Types), line.Trim()) });
						continue;
					}
					// Example: '  03 Report Level:1 Data:*' gives key 3 and name Report, then
					// Level with size 1 and Data with size 0.
					string[] words = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
					Command command = new Command
					{
						Key = Convert.ToByte(words[0], 16),
						Name = (CommandTypes)Enum.Parse(typeof(CommandTypes), words[1])
					};
					for (int i = 2; i < words.Length; i++)
					{
						// Each parameter word needs a colon; without one, parts[1] is out of range
						// and loading throws.
						string[] parts = words[i].Split(':');
						Parameter parameter = new Parameter { Name = parts[0] };
						if (parts[1].StartsWith("size("))
						{
							// Strips 'size(' and the closing ')'. For 'size(Level)', length 11,
							// Substring(5, 5) yields 'Level'.
							parameter.SizeFrom = parts[1].Substring(5, parts[1].Length - 6);
						}
						else if (parts[1] != "*")
						{
							parameter.Size = int.Parse(parts[1]);
						}
						command.Parameters.Add(parameter);
					}
					// The command joins the most recent class line. A command line before any
					// class line makes the index -1 and throws.
					classes[classes.Count - 1].Commands.Add(command);
				}
			}
			return classes;
		}
		/// <summary>
		/// Backed by byte, so a raw id casts straight to Types. An id with no member, such as 0x37,
		/// still casts but has no name.
		/// </summary>
		public enum Types : byte
		{
			NoOperation = 0x00,
			Basic = 0x20,
			ControllerReplication = 0x21,
			ApplicationStatus = 0x22,
			ZipServices = 0x23,
			ZipServer = 0x24,
			SwitchBinary = 0x25,
			SwitchMultiLevel = 0x26,
			SwitchAll = 0x27,
			SwitchToggleBinary = 0x28,
			SwitchToggleMultiLevel = 0x29,
			ChimneyFan = 0x2A,
			SceneActivation = 0x2B,
			SceneActuatorConf = 0x2C,
			SceneControllerConf = 0x2D,
			ZipClient = 0x2E,
			ZipAdvServices = 0x2F,
			SensorBinary = 0x30,
			SensorMultiLevel = 0x31,
			Meter = 0x32,
			ZipAdvServer = 0x33,
			ZipAdvClient = 0x34,
			MeterPulse = 0x35,
			BasicTariffInfo = 0x36,
			ThermostatHeating = 0x38,
			ThermostatMode = 0x40,
			ThermostatOperatingState = 0x42,
			ThermostatSetpoint = 0x43,
			ThermostatFanMode = 0x44,
			ThermostatFanState = 0x45,
			ClimateControlSchedule = 0x46,
			ThermostatSetback = 0x47,
			BasicWindowCovering = 0x50,
			MtpWindowCovering = 0x51,
			MultiInstance = 0x60,
			DoorLock = 0x62,
			UserCode = 0x63,
			Configuration = 0x70,
			Alarm = 0x71,
			ManufacturerSpecific = 0x72,
			Powerlevel = 0x73,
			Protection = 0x75,
			Lock = 0x76,
			NodeNaming = 0x77,
			FirmwareUpdateMd = 0x7A,
			GroupingName = 0x7B,
			RemoteAssociationActivate = 0x7C,
			RemoteAssociation = 0x7D,
			Battery = 0x80,
			Clock = 0x81,
			Hail = 0x82,
			WakeUp = 0x84,
			Association = 0x85,
			Version = 0x86,
			Indicator = 0x87,
			Proprietary = 0x88,
			Language = 0x89,
			Time = 0x8A,
			TimeParameters = 0x8B,
			GeographicLocation = 0x8C,
			MultiInstanceAssociation = 0x8E,
			MultiCmd = 0x8F,
			EnergyProduction = 0x90,
			ManufacturerProprietary = 0x91,
			ScreenMd = 0x92,
			ScreenAttributes = 0x93,
			SimpleAvControl = 0x94,
			AvContentDirectoryMd = 0x95,
			AvRendererStatus = 0x96,
			AvContentSearchMd = 0x97,
			Security = 0x98,
			AvTaggingMd = 0x99,
			IpConfiguration = 0x9A,
			AssociationCommandConfiguration = 0x9B,
			SensorAlarm = 0x9C,
			SilenceAlarm = 0x9D,
			SensorConfiguration = 0x9E,
			Mark = 0xEF,
			NonInteroperable = 0xF0
		}
	}
}
