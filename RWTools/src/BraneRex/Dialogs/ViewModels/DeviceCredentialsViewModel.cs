using System.Collections.Generic;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using BraneRex.Helpers;

namespace BraneRex.Dialogs.ViewModels
{
    /// <summary>
    /// Asks for the units' SNMP credentials before a software upgrade, bulk backup or restore that was
    /// launched from the web (ShellViewModel shows it as a dialog): SNMPv1 with the read-write
    /// community, or SNMPv3 with user, password, authentication and privacy. OK closes it with true.
    /// </summary>
    public class DeviceCredentialsViewModel : Screen
    {
        public DeviceCredentialsViewModel()
        {
            CredendialParams = new DeviceCredentialParams();
            DisplayName = "Device Credentials";
        }

        public DeviceCredentialParams CredendialParams { get; private set; }

        public IList<GlobalConsts.SnmpMode> SnmpVersions
        {
            get { return new[] { GlobalConsts.SnmpMode.V1, GlobalConsts.SnmpMode.V3 }; }
        }

        public IList<GlobalConsts.AuthenticationMode> AuthenticationModes
        {
            get { return new[] { GlobalConsts.AuthenticationMode.MD5, GlobalConsts.AuthenticationMode.Sha1 }; }
        }

        public IList<GlobalConsts.SnmpV3PrivacyMode> PrivacyModes
        {
            get { return new[] { GlobalConsts.SnmpV3PrivacyMode.DES, GlobalConsts.SnmpV3PrivacyMode.Aes128 }; }
        }

        public GlobalConsts.SnmpMode LoginSnmpVersion
        {
            get { return CredendialParams.LoginSnmpVersion; }
            set
            {
                CredendialParams.LoginSnmpVersion = value;
                NotifyOfPropertyChange(() => LoginSnmpVersion);
                NotifyOfPropertyChange(() => IsV3);
            }
        }

        public bool IsV3
        {
            get { return CredendialParams.LoginSnmpVersion == GlobalConsts.SnmpMode.V3; }
        }

        /// <summary>SNMPv1 needs the community; SNMPv3 a user and password.</summary>
        public bool CanOk
        {
            get
            {
                return IsV3
                    ? !string.IsNullOrEmpty(CredendialParams.SnmpUserName) && !string.IsNullOrEmpty(CredendialParams.SnmpPassword)
                    : !string.IsNullOrEmpty(CredendialParams.ReadWriteCommunity);
            }
        }

        public ICommand OkCommand
        {
            get { return ActionCommand.When(() => CanOk).Do(() => TryClose(true)); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(() => TryClose(false)); }
        }
    }
}
