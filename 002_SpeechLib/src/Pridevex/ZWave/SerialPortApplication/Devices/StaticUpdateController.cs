/*
 * Adds the IStaticUpdateController operations to a controller built on Controller, whose
 * constructor receives the session layer and the command-class storage flag unchanged. Calling
 * either EnableSUC or CreateNewPrimaryController throws a System.Exception with a fixed message.
 */
using System;

using Pridevex.ZWave.Exceptions;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    public class StaticUpdateController : Controller, IStaticUpdateController
    {
        #region Constructor

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="sessionLayer">The object representing the session layer.</param>
        /// <param name="useExternalCommandClassesStorage">True to use the external command classes storage.</param>
        internal StaticUpdateController(ISessionLayer sessionLayer, bool useExternalCommandClassesStorage)
            : base(sessionLayer, useExternalCommandClassesStorage)
        {

        }
        #endregion

        #region IStaticUpdateController Members

        public void EnableSUC()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public void CreateNewPrimaryController()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion
    }
}
