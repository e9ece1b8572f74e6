/*
 * Holds one trap host entry (index, address, port, trap mode and credentials) as a bindable
 * object. Each setter raises a change notification through Caliburn.Micro's PropertyChangedBase,
 * and the DataContract attributes let every property be serialized under the contract name
 * TrapHosts.
 */
using System;
using Caliburn.Micro;
using System.Runtime.Serialization;

namespace WmuxCommonCS
{
    /// <summary>
    /// An empty Namespace writes the contract with no XML namespace, so stored data must carry
    /// unqualified element names to be read back.
    /// </summary>
    [DataContract (Name="TrapHosts", Namespace="")] 
    public class TrapHosts : PropertyChangedBase 
    {

        #region A_Private_Members_TrapHosts

        private int _index;
        private string _ip;
        private string _port;
        private GlobalConsts.SnmpTrapMode _model;
        private string _user;
        private string _password;

        #endregion

        #region B_Properties_TrapHosts

        /// <summary>
        /// Unlike the other setters, Index notifies on every assignment, even when the value is
        /// unchanged.
        /// </summary>
        [DataMember]
        public int Index
        {
            get { return _index; }
            set
            {
                _index = value;
                NotifyOfPropertyChange(() => Index);
            }
        }

        [DataMember]
        public string IP
        {
            get { return _ip; }
            set
            {
                // Strings compare by value here, so assigning an equal string, or null over null,
                // raises no notification.
                if (value != _ip)
                {
                    _ip = value;
                    NotifyOfPropertyChange(() => IP);
                }
            }
        }

        [DataMember]
        public string Port
        {
            get { return _port; }
            set
            {
                if (value != _port)
                {
                    _port = value;
                    NotifyOfPropertyChange(() => Port);
                }
            }
        }

        /// <summary>
        /// With no EnumMember attributes, the enum is serialized by member name, so renaming a
        /// value stops saved data from being read.
        /// </summary>
        [DataMember]
        public GlobalConsts.SnmpTrapMode Model
        {
            get { return _model; }
            set 
            {
                if (value != _model)
                {
                    _model = value;
                    NotifyOfPropertyChange(() => Model);
                }
            }
        }

        [DataMember]
        public string User
        {
            get { return _user; }
            set
            {
                if (value != _user)
                {
                    _user = value;
                    NotifyOfPropertyChange(() => User);
                }
            }
        }

        /// <summary>
        /// Password is a DataMember like the others, so it is included wherever this object is
        /// serialized.
        /// </summary>
        [DataMember]
        public string Password
        {
            get { return _password; }
            set
            {
                if (value != _password)
                {
                    _password = value;
                    NotifyOfPropertyChange(() => Password);
                }
            }
        }

        #endregion
    }
}
