/*
 * Represents a routing slave built on Device, with the session layer passed straight to the base
 * constructor. Its three IZensorNetRoutingSlave operations each throw a System.Exception with a
 * fixed message when called and send nothing to the stick.
 */
using System;

using Pridevex.ZWave.Exceptions;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	/// <summary>
	/// Class representing a node.
	/// </summary>
	public class ZensorNetRoutingSlave : Device, IZensorNetRoutingSlave
	{
		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="sessionLayer">The object representing the session layer.</param>
		internal ZensorNetRoutingSlave(ISessionLayer sessionLayer)
            : base(sessionLayer)
		{

		}
		#endregion


		#region IZensorNetRoutingSlave Members

		public void ZensorNetBind()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		public void ZensorSendDataFlood()
		{
			throw new Exception("The method or operation is not implemented.");
		}


		public void ZensorGetID()
		{
			throw new Exception("The method or operation is not implemented.");
		}


		#endregion


	}
}
