/*
 * A bindable radio channel with its index, frequency value and default, admin-enabled and
 * allowable flags. Only IsAllowable raises change notifications. Channels can be created only
 * inside this assembly through the internal constructor. Clone copies all five values, and
 * equality and hashing depend on Value alone.
 */
using System;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [Serializable]
    public class CChannel : LogoFX.Data.Model, IChannel
    {
        #region Constructors

        internal CChannel(int p_lIndex, double p_lValue, bool p_bIsDefault, bool p_bIsAdminEnabled, bool p_bIsAllowable)
        {
            m_lIndex = p_lIndex;
            m_lValue = p_lValue;
            m_bIsDefault = p_bIsDefault;
            m_bIsAdminEnabled = p_bIsAdminEnabled;
            m_bIsAllowable = p_bIsAllowable;
        }
        #endregion

        #region Properties

        public int Index
        {
            get { return m_lIndex; }
            set { m_lIndex = value; }
        }
        
        /// <summary>
        /// Equals and GetHashCode depend on Value, so changing it while the channel is in a hashed
        /// collection leaves it under its old hash.
        /// </summary>
        public double Value
        {
            get { return m_lValue; }
            set { m_lValue = value; }
        }
        
        /// <summary>
        /// IsDefault and IsAdminEnabled have private setters, and the shown code writes their
        /// fields only in the constructor, so they stay fixed once a channel exists.
        /// </summary>
        public bool IsDefault
        {
            get { return m_bIsDefault; }
            private set { m_bIsDefault = value; }
        }
        
        public bool IsAdminEnabled
        {
            get { return m_bIsAdminEnabled; }
            private set { m_bIsAdminEnabled = value; }
        }

        public bool IsAllowable
         {
            get{ return m_bIsAllowable; }
            set
            {
                m_bIsAllowable = value;
                OnPropertyChanged(() => IsAllowable);
            }
         }
        #endregion

        #region Methods

        public IChannel Clone()
        {
            return new CChannel(m_lIndex, m_lValue, m_bIsDefault, m_bIsAdminEnabled, m_bIsAllowable);
        }
        /// <summary>
        /// Compares frequency values by exact double equality and ignores Index and the flags. Two
        /// channels at 2400.0 are equal whatever their indexes.
        /// </summary>
        public override bool Equals(Object obj)
        {
            CChannel objChannel = obj as CChannel;
            if (objChannel != null)
                return Value.Equals(objChannel.Value);
            else
                return false;
        }

        public override int GetHashCode()
        {
            return Value.GetHashCode();
        }

        #endregion

        #region Members

        bool m_bIsDefault;
        bool m_bIsAdminEnabled;
        bool m_bIsAllowable;
        double m_lValue;
        int m_lIndex;

        #endregion
    }
}
