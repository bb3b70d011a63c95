/*
 * Implements IDeviceTimer with Start, Restart and Stop, each of which throws a System.Exception
 * when called; it holds no state.
 */
using System;

using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	public class DeviceTimer : IDeviceTimer
	{
		#region IDeviceTimer Members

		public void Start()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public void Restart()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public void Stop()
		{
			throw new Exception("The method or operation is not implemented.");
		}
		#endregion
	}
}
