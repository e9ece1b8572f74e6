namespace WmuxDALImpl
{
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents MP efficiency data
    /// </summary>
    public class TxRxRateMp : CTxRxRate, ITxRxRateExtendedMp
    {
        private int _rateIndexBts = 0;

        /// <summary>
        /// -1 is the CBW index before any value is set, so it is distinct from a real index of 0.
        /// </summary>
        private int _currentCbwIndBts = -1;

        private bool _isSgiBts = false;

        private int _rateIndexCpe = 0;

        private int _currentCbwIndCpe = -1;

        private bool _isSgiCpe = false;
           
        /// <summary>
        /// Gets or sets Rate index CPE
        /// </summary>
        public int RateIndexCpe 
        {
            get { return this._rateIndexCpe; }
            set
            {
                this._rateIndexCpe = value;
                this.OnPropertyChanged(() => this.RateIndexCpe);
            }
        }

        /// <summary>
        /// Gets or sets current CBW Index CPE
        /// </summary>
        public int CurrentCbwIndCpe
        {
            get
            {
                return _currentCbwIndCpe;
            }

            set
            {
                this._currentCbwIndCpe = value;
                this.OnPropertyChanged(() => this.CurrentCbwIndCpe);
            }
        }

        /// <summary>
        /// Gets or sets Is SGI CPE
        /// </summary>
        public bool IsSgiCpe
        {
            get
            {
                return this._isSgiCpe;
            }

            set
            {
                this._isSgiCpe = value;
                this.OnPropertyChanged(() => this.IsSgiCpe);
            }
        }        

        /// <summary>
        /// Gets or sets the Rate index BTS
        /// </summary>
        public int RateIndex
        {
            get
            {
                return this._rateIndexBts;
            }
            set
            {
                this._rateIndexBts = value;
                this.OnPropertyChanged(() => this.RateIndex);
            }
        }

        /// <summary>
        /// Gets or sets the current CBW Index BTS
        /// </summary>
        public int CurrentCbwInd
        {
            get
            {
                return _currentCbwIndBts;
            }

            set
            {
                this._currentCbwIndBts = value;
                this.OnPropertyChanged(() => this.CurrentCbwInd);
            }
        }

        /// <summary>
        /// Gets or sets IsSgi
        /// </summary>
        public bool IsSgi
        {
            get
            {
                return this._isSgiBts;
            }

            set
            {
                this._isSgiBts = value;
                this.OnPropertyChanged(() => this.IsSgi);
            }
        }

        /// <summary>
        /// Clears Efficiency
        /// </summary>
        public override void Clear()
        {
            // Besides the base totals, only the two rate indexes are reset. The CBW indexes and
            // SGI flags keep their values.
            base.Clear();
            this.RateIndex = 0;   
            this.RateIndexCpe = 0;
        }
    }
}
