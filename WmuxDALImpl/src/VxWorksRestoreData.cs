/*
 * Exposes a device's identity, version, licence, network and access settings through the
 * IVxWorksRestorable contract by reading them from the IDevice given to the constructor. Nothing
 * is copied at construction: every getter reads through the stored device when it is called, so
 * values follow the device's current state. The one method forwards a data request to the device
 * unchanged.
 */
using LogoFX.Async;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class VxWorksRestoreData : IVxWorksRestorable
    {
        /// <summary>
        /// Must be non-null; the constructor does not check, so a null shows up only as an
        /// exception on the first read.
        /// </summary>
        private readonly IDevice _deviceToRestore;
        public VxWorksRestoreData(IDevice deviceToRestore)
        {
            _deviceToRestore = deviceToRestore;
        }

        public ISupportMp RestorableSupport
        {
            get { return _deviceToRestore.Support; }
        }

        public string EthMacAddress
        {
            get { return _deviceToRestore.Product.EthMacAddress; }
        }

        public string RadioRevision
        {
            get { return _deviceToRestore.Product.RadioRevision; }
        }

        public string RestorableHwRevision
        {
            get
            {
                return _deviceToRestore.Product.HwVersion;
            }
        }

        public string RestorableAggregateCapacity
        {
            get
            {
                return _deviceToRestore.Product.AggregateCapacity;
            }
        }

        public string RestorableSwVersion
        {
            get
            {
                return _deviceToRestore.Product.SwVersion;
            }
        }

        public string RestorableTcLicenseEnabled
        {
            get
            {
                // The licence flag is returned as text through its own ToString, so callers get
                // its string form rather than the typed value.
                return _deviceToRestore.Product.TcLicenseEnabled.ToString();                    
            }
        }

        public string RestorableSynceLicenseEnabled
        {
            get
            {
                return _deviceToRestore.Product.SynceLicenseEnabled.ToString();
            }
        }


        public string RestorableProductId
        {
            get
            {
                return _deviceToRestore.Product.ProductId;
            }
        }

        public int RestorableMajorVersion
        {
            get
            {
                return _deviceToRestore.Product.MajorVersion;
            }
        }

        public int RestorableMinorVersion
        {
            get
            {
                return _deviceToRestore.Product.MinorVersion;
            }
        }

        public GlobalConsts.ExtendedImageSupportModes ExtendedImageMode
        {
            get
            {
                // Unlike the other getters, this value is computed by BLMethods from the whole
                // device rather than read from one field.
                return BLMethods.GetExtendedImageMode(_deviceToRestore);
            }
        }

        public string RestorableIpAddress
        {
            get
            {
                // The IPv4 address, IPv6 address and IP stack getters all read the same IpParams
                // object of the device.
                return _deviceToRestore.IpParams.IPAddress;
            }
        }

        public string RestorableIPv6Address
        {
            get
            {
                return _deviceToRestore.IpParams.IPv6Address;
            }
        }

        public GlobalConsts.IpStack RestorableIpStack
        {
            get
            {
                return _deviceToRestore.IpParams.IPStack;
            }
        }

        public string RestorableDeviceName
        {
            get
            {
                return _deviceToRestore.Name;
            }
        }

        public GlobalConsts.eProjectType RestorableProjectType
        {
            get
            {
                return _deviceToRestore.ProjectType;
            }
        }

        public string RestorableSysObjectId
        {
            get
            {
                return _deviceToRestore.SystemParams.SysObjectId;
            }
        }

        public GlobalConsts.SshProtocol RestorableSshProtocol
        {
            get
            {
                // Reads the SSH protocol from the device's global data rather than from its
                // product or system parameters.
                return _deviceToRestore.GlobalData.SshProtocol;
            }
        }

        public bool RestorableIsLocal
        {
            get
            {
                return _deviceToRestore.IsLocal;
            }
        }

        /// <summary>
        /// Passes interrupt, callback and MIB index straight to the device's GetDataRequest;
        /// omitting the index sends 0.
        /// </summary>
        public void RestorableGetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback,
                                             int mibIndex = 0)
        {
            _deviceToRestore.GetDataRequest(interrupt, callback, mibIndex);
        }
    }
}
