namespace WmuxDALImpl
{
    using System.Collections.Generic;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents TX ratio and bandwidth data
    /// </summary>
    internal class CRatio : CAtddMasterObj, IRatio
    {
        /// <summary>
        /// Gets or sets TX ratio that currently used.
        /// <remarks>Tx ratio is percentage provided in 0..10000 range where 0 stands for boost mode (100% downlink and 0% uplink), 2000%- 80-20% (20% uplink and 80% downlink), 4000% - 60-40% (40% uplink and 60% downlink), 5000% - 50-50% (50% uplink and 50% downlink), 6000% - 40-60% (60% uplink and 40% downlink), 8000% - 20-80% (80% uplink and 20% downlink), 10000% -  0-100% (100% uplink and 0% downlink)</remarks>
        /// </summary>
        public int TxRatioCurrent
        {
            get
            {
                return m_current;
            }

            internal set
            {
                // Stored values always pass through percentage rounding, so reading the property
                // back may not return the exact value that was set.
                m_current = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.Percentage);

                // The change is raised after the field is stored, so listeners read the rounded
                // value.
                this.OnPropertyChanged(() => this.TxRatioCurrent);
            }
        }

        /// <summary>
        /// Gets or sets TX ratio that we want to apply in system. (for the moment device may set only TxRatioCurrent, without desired, but we want system to get to us both current and desired TxRatio and display it separetly).
        /// </summary>
        public int TxRatioDesired
        {
            get
            {
                return m_desired;
            }

            internal set
            {
                // This gets the same rounding as TxRatioCurrent, so the two values can be compared
                // on the same scale.
                m_desired = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.Percentage);
                
                this.OnPropertyChanged(() => this.TxRatioDesired);
            }
        }

        /// <summary>
        /// Gets the minimal TX ratio.
        /// </summary>
        int IRatio.Min
        {
            get
            {
                // The explicit IRatio members pass straight through to the inherited members of
                // the same name, so callers see the same values through the interface and through
                // the class.
                return this.Min;
            }
        }

        /// <summary>
        /// Gets the maximal TX ratio.
        /// </summary>
        int IRatio.Max
        {
            get
            {
                return this.Max;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance supports TDD.
        /// </summary>
        /// <value>
        /// <c>true</c> if this instance supports TDD; otherwise, <c>false</c>.
        /// </value>
        bool IRatio.Supported
        {
            get
            {
                return this.Supported;
            }
        }

        /// <summary>
        /// Gets DrawSubLimits.
        /// </summary>
        bool IRatio.DrawSubLimits
        {
            get
            {
                return this.DrawSubLimits;
            }
        }

        /// <summary>
        /// Gets a value indicating Sub-Minimum.
        /// </summary>
        int IRatio.SubMin
        {
            get
            {
                return this.SubMin;
            }
        }

        /// <summary>
        /// Gets a value indicating Sub-Maximum.
        /// </summary>
        int IRatio.SubMax
        {
            get
            {
                return this.SubMax;
            }
        }

        /// <summary>
        /// Gets Cbw List.
        /// </summary>
        Dictionary<int, SCbwMinMaxTxRatio> IRatio.CbwTxRatioList
        {
            get
            {
                // This returns the dictionary itself, not a copy, so a caller that changes it
                // changes the data held by this object.
                return this.CbwTxRatioList;
            }
        }
    }
}
