/*
 * Represents a routing slave device. All common behaviour comes from Slave, which receives the
 * session layer through the internal constructor, and the class adds the IRoutingSlave route
 * members. Only code inside this assembly can create one.
 */
using System;

using source = Pridevex.ZWave.Devices;
using cc = Pridevex.ZWave.CommandClasses;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    public class RoutingSlave : Slave, Pridevex.ZWave.Devices.IRoutingSlave
    {
        #region Public Methods
        internal RoutingSlave(ISessionLayer sessionLayer) : base(sessionLayer)
        {
        }
        #endregion

        #region IRoutingSlave Members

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
