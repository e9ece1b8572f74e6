/*
 * A bindable channel bandwidth with its value, ACS state, index, conflict state and channel list.
 * Equality and hashing use only CbwValue, so two instances with the same bandwidth compare equal
 * even when their channels or states differ. Clone copies the channel list by cloning each
 * channel.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract]
    public class CBW : LogoFX.Data.Model, IChannelBandwith
    {
        public static int MaxCbwIndex = 7;

        #region Methods
        public int CbwValue
        {
            get { return m_cbwValue; }
            set
            {
                m_cbwValue = value;
                OnPropertyChanged(() => CbwValue);
            }
        }

        public string CbwDisplayValue { get; set; }

        /// <summary>
        /// CbwState is serialized but can be set only inside this assembly.
        /// </summary>
        [DataMember]
        public GlobalConsts.eCBWACSStates CbwState { get; internal set; }

        public IList<IChannel> ChannelsList { get; set; }

        public int CbwIndex { get; internal set; }

        public EConflictStates ConflictState { get; set; }

        /// <summary>
        /// The clone rebuilds CbwDisplayValue from CbwValue instead of copying it, and
        /// ConflictState is left at its default. A null channel list stays null, and otherwise each
        /// channel is cloned into a new list.
        /// </summary>
        public IChannelBandwith Clone()
        {
            return
                new CBW
                {
                    CbwValue = CbwValue,
                    CbwDisplayValue = CbwValue.ToString(),
                    CbwState = CbwState, 
                    CbwIndex = CbwIndex, 
                    ChannelsList = ChannelsList != null ? ChannelsList.Select(channel => channel.Clone()).ToList() : null, 
                };
        }
        #endregion
        #region Interface Implementations

        public override bool Equals(object obj)
        {
            // The argument must be a CBW. Other IChannelBandwith implementations never compare
            // equal.
            var cw = obj as CBW;
            if (cw == null)
                return false;
            return CbwValue == cw.CbwValue;
        }

        public override int GetHashCode()
        {
            return CbwValue.GetHashCode();
        }

        #endregion
        #region Members
        [DataMember]
        int m_cbwValue;
        #endregion
    }
}
