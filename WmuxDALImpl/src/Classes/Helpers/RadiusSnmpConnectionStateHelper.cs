/*
 * Keeps SNMP credentials on a shared IRuntimeSettings object. It copies the active user name and
 * password into stored slots and back, or overwrites the active pair with a fixed user name and a
 * password taken from a token. It also holds a randomly generated message id.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Helpers
{
    public class RadiusSnmpConnectionStateHelper
    {

        private int _currentMsgId;
        private Random _random;

        public RadiusSnmpConnectionStateHelper()
        {
            _random = new Random();
        }

        public void SaveRadiusServerCredentialsFromSettings(IRuntimeSettings settings)
        {
            // Restore copies back whatever the stored slots hold, so this must run before
            // RestoreRadiusServerCredentialsToSettings.
            settings.SnmpUserNameStored = settings.SnmpUserName;
            settings.SnmpPasswordStored = settings.SnmpPassword;
        }

        public void RestoreRadiusServerCredentialsToSettings(IRuntimeSettings settings)
        {
            settings.SnmpUserName = settings.SnmpUserNameStored;
            settings.SnmpPassword = settings.SnmpPasswordStored;
        }


        public void SnmpCredentialsFromTokenFileToSettings(IRuntimeSettings settings, string pwdFromToken)
        {
            settings.SnmpUserName = "<snmp-user>";
            settings.SnmpPassword = pwdFromToken;
        }

        public int CurrentMsgId {
            get
            {
                return _currentMsgId;
            }
        }

        public void GenerateNewMsgId()
        {
            // Random.Next excludes the upper bound, so ids range from 0 to 254.
            _currentMsgId = _random.Next(0, 255);
        } 
    }
}
