/*
 * Adapts an IDeviceForSwu to IVxWorksRestorable and IRestorable by forwarding each property to the
 * wrapped device. Values held only by SwuSnmpBasedDeviceBase are read through a direct cast, so
 * those properties throw InvalidCastException when the wrapped device is of another type.
 * RestorableGetDataRequest likewise casts to DeviceBase before forwarding the request.
 */
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using LogoFX.Async;

namespace WmuxDALCommon.SoftwareUpgrade
{
	public class VxWorksRestoreDataSwu : IVxWorksRestorable, IRestorable
	{
		/// <summary>
		/// Assigned only by the constructor and not checked for null, so every property needs a
		/// non-null device to be passed in.
		/// </summary>
		private IDeviceForSwu _deviceForSwu = null;

		public VxWorksRestoreDataSwu(IDeviceForSwu deviceFroForSwu)
		{
			_deviceForSwu = deviceFroForSwu;
		}
		#region IRestorable implementation
		public string RestorableDeviceName
		{
			get
			{
				return _deviceForSwu.Name;
			}
		}

		public GlobalConsts.eProjectType RestorableProjectType
		{
			get
			{
				return _deviceForSwu.ProjectType;
			}
		}

		public string RestorableSysObjectId
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).SysObjectId;
			}
		}

		public GlobalConsts.SshProtocol RestorableSshProtocol
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).SshProtocol;
			}
		}

		public bool RestorableIsLocal
		{
			get;
			private set;
		}

		public ISupportMp RestorableSupport
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).Support;
			}
		}

		public string RestorableIpAddress
		{
			get
			{
				return _deviceForSwu.IpAddress;
			}
		}

		public string RestorableIPv6Address
		{
			get
			{
				// Returns the same IpAddress value as RestorableIpAddress; no separate IPv6
				// address is read from the device.
				return _deviceForSwu.IpAddress;
			}
		}

		public GlobalConsts.IpStack RestorableIpStack
		{
			get;
			private set;
		}

	    /// <summary>
	    /// The interrupt, callback and mibIndex are passed on unchanged; mibIndex defaults to 0.
	    /// </summary>
	    public void RestorableGetDataRequest(global::WmuxCommonCS.BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex = 0)
	    {
	        ((DeviceBase)_deviceForSwu).GetDataRequest(interrupt, callback, mibIndex);
	    }

	    public string EthMacAddress
		{
			get
			{
				return _deviceForSwu.MacAddress;
			}
		}
		
		public string RadioRevision
		{
			get 
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).RadioRevision;
			}
		}

		public string RestorableHwRevision
		{
			get
			{
				return (((SwuSnmpBasedDeviceBase)_deviceForSwu).HwVersion);
			}
		}

		public string RestorableAggregateCapacity
		{
			get
			{
				return (((SwuSnmpBasedDeviceBase)_deviceForSwu).AggregateCapacity);
			}
		}

		public string RestorableSwVersion
		{
			get
			{
				return (_deviceForSwu.Release);
			}
		}

		public string RestorableTcLicenseEnabled
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).TcSupported;
			}
		}

		public string RestorableSynceLicenseEnabled
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).SynceSupported;
			}
		}

		public string RestorableProductId
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).ProductId;
			}
		}

		public int RestorableMajorVersion
		{
			get
			{
				// Reads through Product, so this and RestorableMinorVersion also need the device
				// to expose a non-null product.
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).Product.MajorVersion;
			}
		}
		
		public int RestorableMinorVersion
		{
			get
			{
				return ((SwuSnmpBasedDeviceBase)_deviceForSwu).Product.MinorVersion;
			}
		}
        public GlobalConsts.ExtendedImageSupportModes ExtendedImageMode 
        {
            get
            {
                // Hands the whole wrapped device to BLMethods.GetExtendedImageMode instead of
                // reading a single value from it.
                return BLMethods.GetExtendedImageMode(_deviceForSwu);
            } 
        }
		#endregion IRestorable implementation
	}
}
