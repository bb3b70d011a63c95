/*
 * Checks the Z-Wave lookup tables and payload parsing. One test parses a Sensor Multilevel report
 * into named values, both from a full payload and from one cut short. The other looks up command
 * classes, commands, and generic and specific device classes by name or numeric key, with unknown
 * keys giving null.
 */
using System.Linq;
using Pridevex.ZWave;
using Xunit;

public class CommandClassTests
{
	[Fact]
	public void A_Sensor_Multilevel_report_parses_into_its_named_values()
	{
		// Command 0x05 of this class is the report parsed below.
		CommandClasses.CommandClass sensor = CommandClasses.FindByName(CommandClasses.Types.SensorMultiLevel);
		// temperature, precision 1, scale 0, two bytes: 21.5
		PayloadValues values = new PayloadValues(sensor, sensor.FindCommandByKey(0x05), new byte[] { 0x01, 0x22, 0x00, 0xD7 });
		// The values keep the payload's order: 0x01 becomes SensorType and 0x22 becomes Level. The
		// Level byte 0x22 packs precision 1, scale 0 and size 2 into its top three, middle two and
		// low three bits, so Value takes the two bytes that follow.
		Assert.Equal(new[] { "SensorType", "Level", "Value" }, values.ParametersValues.Select(v => v.Name));
		// Value keeps the raw bytes 0x00 0xD7, which are 215, and not the scaled 21.5 that
		// precision 1 gives.
		Assert.Equal(new byte[] { 0x00, 0xD7 }, values.ParametersValues[2].Value);

		// a payload cut short keeps the values it holds
		values = new PayloadValues(sensor, sensor.FindCommandByKey(0x05), new byte[] { 0x01, 0x22, 0x00 });
		// With only one byte left after Level, the two-byte Value cannot be read. It is left out
		// entirely, while the earlier values stay.
		Assert.Equal(new[] { "SensorType", "Level" }, values.ParametersValues.Select(v => v.Name));
	}

	[Fact]
	public void Command_classes_and_device_classes_are_found_by_their_ids()
	{
		CommandClasses.CommandClass basic = CommandClasses.FindByName(CommandClasses.Types.Basic);
		Assert.Equal(0x01, basic.FindCommandByName(CommandClasses.CommandTypes.Set).Key);
		Assert.Equal(CommandClasses.CommandTypes.Report, basic.FindCommandByKey(0x03).Name);
		// An unknown command key gives null rather than throwing.
		Assert.Null(basic.FindCommandByKey(0x7F));
		// A class id that is not in the table also gives null.
		Assert.Null(CommandClasses.FindByName((CommandClasses.Types)0xFE));
		// The Types enum values are the numeric command class ids, so casting 0x86 gives Version.
		Assert.Equal(CommandClasses.Types.Version, (CommandClasses.Types)0x86);

		// Generic device classes are looked up by their one-byte key.
		Assert.Equal("Binary Switch", GenericDevices.FindByKey(0x10).Name);
		Assert.Null(GenericDevices.FindByKey(0x77));
		Assert.Equal(0x02, GenericDevices.Instance.GENERIC_TYPE_STATIC_CONTROLLER.Key);
		// The specific device key, 0x03, is looked up within the static controller generic class
		// (0x02) and not in one global table.
		Assert.Equal(0x03, GenericDevices.Instance.GENERIC_TYPE_STATIC_CONTROLLER.FindSpecificByName(GenericDevices.SpecificDeviceTypes.CTRL_AV_StaticUpdateController).Key);
	}
}
