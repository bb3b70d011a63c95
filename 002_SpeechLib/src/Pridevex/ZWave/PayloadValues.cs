/*
 * A command's payload split into its named parameter values, by the command's definition in
 * CommandClasses.txt.
 */
using System.Collections.Generic;

namespace Pridevex.ZWave
{
	public class ParameterValue
	{
		public ParameterValue(string name, byte[] value)
		{
			Name = name;
			Value = value;
		}

		public string Name { get; private set; }
		public byte[] Value { get; private set; }
	}

	public class PayloadValues
	{
		/// <summary>Parameters past the end of the payload are left out.</summary>
		public PayloadValues(CommandClasses.CommandClass commandClass, CommandClasses.Command command, byte[] payload)
		{
			ParametersValues = new List<ParameterValue>();
			int index = 0;
			foreach (CommandClasses.Parameter parameter in command.Parameters)
			{
				int size = parameter.Size;
				if (parameter.SizeFrom != null)
				{
					ParameterValue from = ParametersValues.Find(v => v.Name == parameter.SizeFrom);
					size = from == null ? 0 : from.Value[0] & 0x07;
				}
				else if (size == 0)
				{
					size = payload.Length - index;
				}
				if (index + size > payload.Length)
				{
					break;
				}
				byte[] value = new byte[size];
				System.Array.Copy(payload, index, value, 0, size);
				ParametersValues.Add(new ParameterValue(parameter.Name, value));
				index += size;
			}
		}

		public List<ParameterValue> ParametersValues { get; private set; }
	}
}
