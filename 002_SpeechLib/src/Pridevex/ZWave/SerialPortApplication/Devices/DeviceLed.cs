/*
 * Drives an indicator light on the controller by sending one LED switch command through the shared
 * session layer. The light is chosen by its LedTypes value, and the state is either full on or
 * off.
 */
using System;
using source = Pridevex.ZWave.Devices;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    public class DeviceLed : source.IDeviceLed
    {
        /// <summary>
        /// Leaves Type at the default value of LedTypes until it is set.
        /// </summary>
        public DeviceLed(ISessionLayer sessionLayer)
        {
            mSessionLayer = sessionLayer;
        }

        public DeviceLed(ISessionLayer sessionLayer, LedTypes type)
        {
            Type = type;
            mSessionLayer = sessionLayer;
        }

        private ISessionLayer mSessionLayer;

        private LedTypes mType;

        #region ILED Members

        public void SetState(bool state)
        {
            // The LED type byte is followed by a value byte, 0xff for on and 0x00 for off, and
            // then the session's current sequence number.
            if (state == true)
            {
                mSessionLayer.ExecuteNonRequest((byte)CommandTypes.GENERIC_LED_SWITCH, (byte)Type, 0xff, mSessionLayer.SequenceNumber);
            }
            else
            {
                mSessionLayer.ExecuteNonRequest((byte)CommandTypes.GENERIC_LED_SWITCH, (byte)Type, 0x00, mSessionLayer.SequenceNumber);
            }
        }


        public LedTypes Type
        {
            get
            {
                return mType;
            }
            set
            {
                mType = value;
            }
        }
        #endregion
    }
}
