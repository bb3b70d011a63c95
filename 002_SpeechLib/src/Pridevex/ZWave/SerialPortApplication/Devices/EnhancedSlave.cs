/*
 * Represents an enhanced slave device. It reuses everything from Slave, which receives the session
 * layer through the internal constructor, and adds the IEnhancedSlave route members. Only code
 * inside this assembly can create one.
 */
using System;
using source = Pridevex.ZWave.Devices;
using cc = Pridevex.ZWave.CommandClasses;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    public class EnhancedSlave : Slave, Pridevex.ZWave.Devices.IEnhancedSlave
    {
        internal EnhancedSlave(ISessionLayer sessionLayer) : base(sessionLayer)
        {

        }

        #region IEnhancedSlave Members

        public void RequestNewRouteDestinations()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void IsNodeWithinDirectRange()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
