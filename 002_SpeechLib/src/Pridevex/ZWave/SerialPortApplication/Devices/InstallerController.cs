/*
 * Extends the controller model with installer operations that write node information and the home
 * ID straight into the attached controller. Each operation first checks that the controller
 * reports the matching serial API command as supported, and sends nothing otherwise. The node role
 * check combines the included-node list with the device's own generic type.
 */
using System;
using System.Collections.Generic;

using source = Pridevex.ZWave.Devices;
using cc = Pridevex.ZWave.CommandClasses;
using Pridevex.ZWave.Enums;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
    public class InstallerController : Controller, Pridevex.ZWave.Devices.IInstallerController
    {
        internal InstallerController(ISessionLayer sessionLayer, bool useExternalCommandClassesStorage) : base(sessionLayer, useExternalCommandClassesStorage)
        {
        }

        public void TransmitCount()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #region IInstallerController Members

        /// <summary>
        /// Succeeds only when the request yields exactly two replies and the first is non-empty.
        /// The first byte of that reply decides the result, so a reply starting 0x01 gives true and
        /// 0x00 gives false. An unsupported command returns false without sending.
        /// </summary>
        public bool StoreNodeInfo(byte nodeId, byte capability, byte security, byte reserved, byte basic, byte generic, byte specific)
        {
            LogTopSession();

            bool retVal = false;

            if (IsSupportedSerialApiCommand((byte)CommandTypes.SERIAL_API_NODE_INFO, true))
            {
                List<byte[]> returnList = SessionLayer.ExecuteRequest((byte)CommandTypes.SERIAL_API_NODE_INFO, 2, 
                                                                        (int)SessionLayer.RequestTimeout.TotalMilliseconds, nodeId, capability,
                                                                        security, reserved, basic, generic, specific, SessionLayer.SequenceNumber);

                if (returnList.Count == 2 && returnList[0] != null && returnList[0].Length > 0)
                {
                    retVal = Convert.ToBoolean(returnList[0][0]);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Only the first four bytes of homeId are sent, so it must hold at least four or the
        /// indexing throws.
        /// </summary>
        public void StoreHomeID(byte[] homeId, byte nodeId)
        {
            LogTopSession();
            if (IsSupportedSerialApiCommand((byte)CommandTypes.SERIAL_API_SET_ID, true))
            {
                SessionLayer.ExecuteRequest((byte)CommandTypes.SERIAL_API_SET_ID, homeId[0], homeId[1], homeId[2], homeId[3], nodeId, SessionLayer.SequenceNumber);
            }
        }

        public override bool VerifyNodeInfo()
        {
            bool isController = false;

            byte ctrlNodeId = Memory.GetId();

            // When included nodes are known they decide the result. Only an entry with this
            // device's Id and the generic controller type counts, so a non-empty list without such
            // an entry yields false even if this device's own Generic matches.
            if (this.IncludedNodes != null && this.IncludedNodes.Count > 0)
            {
                foreach (source.IDevice includedDevice in this.IncludedNodes)
                {
                    if (includedDevice.Id == this.Id && includedDevice.Generic == GenericDevices.Instance.GENERIC_TYPE_GENERIC_CONTROLLER.Key)
                    {
                        isController = true;
                        break;
                    }
                }
            }
            else if (this.Generic == GenericDevices.Instance.GENERIC_TYPE_GENERIC_CONTROLLER.Key)
            {
                isController = true;
            }

            return isController;
        }
        #endregion
    }
}
