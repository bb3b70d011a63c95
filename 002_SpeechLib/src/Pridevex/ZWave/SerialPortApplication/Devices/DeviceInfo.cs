/*
 * Holds the description of one network node as plain settable properties, plus three derived
 * views. IsListening reads one bit of Capability. Type falls back to a name looked up from the
 * Generic byte and keeps it after the first read. The nullable command-queue override reads as
 * false when unset. No setter validates its input, and the HomeId and SupportedCommandClasses
 * getters return the same array references that were assigned.
 */
using System;

using Pridevex.ZWave.Exceptions;
using Pridevex.ZWave.Enums;
using Pridevex.ZWave.Devices;

namespace Pridevex.ZWave.SerialPortApplication.Devices
{
	public class DeviceInfo : IDeviceInfo
	{
		#region IDeviceInfo Members with private fields

		private byte mId;
		private byte[] mHomeId;
		private byte mCapability;
		private byte mSecurity;
		private byte mReserved;
		private byte mBasic;
		private byte mGeneric;
		private byte mSpecific;
		private bool mIsSlaveApi;
		private bool mIsVirtual;
		private byte[] mSupportedCommandClasses;
		private string mType;
		private bool? mCommandQueueOverrided;

		/// <summary>
		/// The device id.
		/// </summary>
		public byte Id
		{
			get{ return mId;}
			set{mId = value;}
		}
		/// <summary>
		/// The home Id.
		/// </summary>
		public byte[] HomeId
		{
			get { return mHomeId; }
			set { mHomeId = value; }
		}
		
		
		/// <summary>
		/// The device capabilities.
		/// </summary>
		public byte Capability
		{
			get { return mCapability; }
			set { mCapability = value; }
		}
		
		/// <summary>
		/// The security byte.
		/// </summary>
		public byte Security
		{
			get { return mSecurity; }
			set { mSecurity = value; }
		}
		
		/// <summary>
		/// The reserved byte.
		/// </summary>
		public byte Reserved
		{
			get { return mReserved; }
			set { mReserved = value; }
		}
		
		/// <summary>
		/// The basic value.
		/// </summary>
		public byte Basic
		{
			get { return mBasic; }
			set { mBasic = value; }
		}
		
		
		public byte Generic
		{
			get { return mGeneric; }
			set { mGeneric = value; }
		}
		
		/// <summary>
		/// Specific.
		/// </summary>
		public byte Specific
		{
			get { return mSpecific; }
			set { mSpecific = value; }
		}

		/// <summary>
		/// Falg to indicate whether or not the node is a slave API node.
		/// </summary>
		public bool IsSlaveApi
		{
			get { return mIsSlaveApi; }
			set { mIsSlaveApi = value; }
		}

		/// <summary>
		/// Flag to indicate whether or not this node has no hardware to support it.
		/// </summary>
		public bool IsVirtual
		{
			get { return mIsVirtual; }
			set { mIsVirtual = value; }
		}

		/// <summary>
		/// Byte array with the supported command classes.
		/// </summary>
		public byte[] SupportedCommandClasses
		{
			get { return mSupportedCommandClasses; }
			set { mSupportedCommandClasses = value; }
		}

		/// <summary>
		/// Flag to indicate whether or not the node is listening.
		/// </summary>
		public bool IsListening
		{
			// Only the IsListening bit of Capability is tested; all other capability bits are
			// ignored.
			get { return (Capability & (byte)Capabilities.IsListening) != 0; }
		}

		/// <summary>
		/// Descriptipn of the device.
		/// </summary>
		public string Type
		{
			get 
			{
				// Once Type is derived or assigned it is kept, so changing Generic afterwards does
				// not change Type. Assigning null or an empty string makes the next read derive it
				// again.
				if (string.IsNullOrEmpty(mType))
				{
					// No type set, automatically set the type based on the generic device type.
					GenericDevices.GenericDevice device = GenericDevices.FindByKey(Generic);

					if (device != null)
					{
						// A non-empty Help text takes precedence over Name.
						mType = string.IsNullOrEmpty(device.Help) ? device.Name : device.Help;
					}
					else
					{
						// With no match, Generic is shown in hex, so a Generic of 5 gives "Generic
						// Device:05".
						mType = "Generic Device:" + ToHexString(this.Generic);
					}

				}

				return mType;
			}
			set { mType = value; }
		}


		private string ToHexString(byte val)
		{
			string returnVal = "";
			// Values below 16 get a leading zero so the result is always two uppercase characters:
			// 10 becomes "0A" and 171 becomes "AB".
			if (val < 16)
				returnVal += "0";
			returnVal += val.ToString("X");
			return returnVal;
		}


		///<summary>
		/// Indicates whether the node has a default override of the command queueing.
		/// </summary>
		/// <remarks>
		/// True if the command will be queued per node, false if the command will have direct send.
		/// </remarks>
		public bool IsCommandQueueOverrided
		{
			get 
			{ 
				// An unset override reads as false, so false here cannot tell "unset" from an
				// explicit false; CommandQueueOverrided keeps that difference.
				if(mCommandQueueOverrided.HasValue)
				{
					return mCommandQueueOverrided.Value;
				}
				else
				{
					return false;
                }

			}
		}

		/// <summary>
		/// Gets or sets wether this nodes is allowed to do command queueing.
		/// Nullable; null means that no override is set.
		/// </summary>
		public bool? CommandQueueOverrided
		{
			get { return mCommandQueueOverrided; }
			set { mCommandQueueOverrided = value; }
		}

		#endregion
	}
}
