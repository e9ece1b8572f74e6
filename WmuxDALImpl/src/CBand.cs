/*
 * A bindable frequency band model whose identity is FreqId. Equals and GetHashCode use nothing
 * else, so two band objects with the same FreqId match in lists and hashed collections.
 * BandDescription and IsValid notify, while id, current, default and switch fields are set inside
 * the assembly through UpdateProperties and UpdateSwitchOperation.
 */
using System;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class CBand : LogoFX.Data.Model, IBand, IEquatable<IBand>
    {
        #region Properties
        /// <summary>
        /// A single static count shared by every band instance rather than stored per band.
        /// </summary>
        internal static int NumberOfBands { get; set; }

        public string BandId { get;internal set; }
        public string BandDescription {get{ return _bandDescription;}
            set
            {
                _bandDescription = value;
                OnPropertyChanged(() => BandDescription);
            }
        }
        public string InstallFreq{get;internal set;}
        public BLConsts.eComboSwitchOperations SwitchOperation{get;internal set;}
        public string FreqId{get;internal set;}
        public bool IsCurrent{get;internal set;}
        public bool IsDefault{get;internal set;}

        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; OnPropertyChanged(() => IsValid); }
        }

        public int Index { get; set; }
        public IChannelManager ChannelManager { get; set; }
        #endregion

        public bool UseConfigurationParams {get; set;}

        #region Methods

        /// <summary>
        /// The four values are applied together, but only BandDescription raises a change
        /// notification. The others are auto-properties.
        /// </summary>
        public void UpdateProperties(string bandId, string bandDescription, bool isCurrent, bool isDefault)
        {
            BandId = bandId;
            BandDescription = bandDescription;
            IsCurrent = isCurrent;
            IsDefault = isDefault;
        }

        public void UpdateSwitchOperation(BLConsts.eComboSwitchOperations switchOperation)
        {
            SwitchOperation = switchOperation;
        }

        #region Overrides
        /// <summary>
        /// FreqId must be assigned before a band is hashed, for example added to a dictionary or
        /// HashSet, because a null FreqId throws here.
        /// </summary>
        public override int GetHashCode()
        {
            return FreqId.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            var other = obj as IBand;
            return other != null && Equals(other);
        }
        #endregion

        #region Interfacce implementations
        /// <summary>
        /// Uses ordinal string comparison of FreqId, so two bands with null FreqId are equal.
        /// Equals(object) filters out null and non-IBand arguments before calling this.
        /// </summary>
        public bool Equals(IBand other)
        {
            return FreqId == other.FreqId;
        }
        #endregion
        #endregion

        private string _bandDescription;
        /// <summary>
        /// Bands start out valid until IsValid is set to false.
        /// </summary>
        private bool _isValid = true;
    }
}
