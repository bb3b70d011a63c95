/*
 * Represents a slave device that talks to the stick through the inherited session layer. Learn
 * mode and reset each check that their function ID is supported, then send a short payload ending
 * in the sequence number. Responses from the session layer get no extra handling here.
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
	public class Slave : Device, ISlave
	{
		private const byte FUNC_ID_ZW_SET_DEFAULT = 0x42;
		private const byte FUNC_ID_ZW_SET_LEARN_MODE = 0x50;

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="sessionLayer">The object representing the session layer.</param>
		internal Slave(ISessionLayer sessionLayer)
            : base(sessionLayer)
		{

        }
		#endregion

		#region ISlave Members

		public void Support9600Only()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// learnMode goes out as 1 or 0 in a non-request. The fixed LearnModeDisable return
		/// therefore says nothing about the stick's actual state.
		/// </summary>
		public override LearnMode SetLearnMode(bool learnMode)
		{
			LogTopSession();
			
			if (IsSupportedSerialApiCommand(FUNC_ID_ZW_SET_LEARN_MODE, true))
				SessionLayer.ExecuteNonRequest(FUNC_ID_ZW_SET_LEARN_MODE,
					new byte[] { Convert.ToByte(learnMode), SessionLayer.SequenceNumber});
			
			return LearnMode.LearnModeDisable; /* the return value is useless */
		}

		public override void SetDefault()
		{
			LogTopSession();
			
			// Only the sequence number is sent, and the request's reply is discarded.
			if (IsSupportedSerialApiCommand(FUNC_ID_ZW_SET_DEFAULT, true))
				SessionLayer.ExecuteRequest(FUNC_ID_ZW_SET_DEFAULT, new byte[] { SessionLayer.SequenceNumber });
		}
		
		/// <summary>
		/// Called when a response is received from the session layer.
		/// This function can be overridden in order to add custom actions.
		/// </summary>
		/// <param name="args">The request arguments.</param>
		protected override void OnSessionLayerResponseReceivedCustomActions(Events.ResponseReceivedEventArgs args)
		{
			// Nothing to do by default.
		}
		#endregion
	}
}
