/*
 * Observable measurement record for one alignment angle: throughput, per-chain RSS, MCS indices,
 * spatial configuration and the electronic antenna angles. Setters raise property-change
 * notifications through the LogoFX Model base. SumTput, WeightedSum, DownLinkRatio, MinRss and
 * ElectronicAnglesSum are computed from the stored values on every read. UpdateData copies a
 * measurement from another IAlignmentFinalData and derives the configuration text from the MCS
 * indices, while CleanUp resets the RSS values to -95 and the rest to zero or empty.
 * IsFixAngleRequired reads its threshold from AlignmentRegistryReader each time.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Data;
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALImpl.AntennaAlignment
{
    internal class AlignmentFinalData : Model, IAlignmentFinalData
    {
        private const String MODULATION_3X3 = "3 spatial streams";
        private const String MODULATION_2X2 = "2 spatial streams";
        private const String MODULATION_1X1 = "1 spatial stream";

        #region Variables

        private Int32 _mcsIndexUp;
        private Int32 _mcsIndexDown;

        private Int32 _rssChain1;
        private Int32 _rssChain2;
        private Int32 _rssChain3;


        private double _uplinkTput;
        private double _downlinkTput;

        private Int32 _manualAngle;
        private String _configuration;

        #endregion

        #region Properties

        public AlignmentFinalData()
        {
            // -95 is the starting per-chain RSS, and MinRss treats a chain 3 value of -95 as
            // absent.
            RssChain1 = -95;
            RssChain2 = -95;
            RssChain3 = -95;
            ElectronicAngles = new List<Int32>();
        }

        public AlignmentFinalData(Int32 angle):this()
        {
            ManualAngle = angle;
        }

        /// <summary>
        /// Read by WeightedSum as the downlink percentage; UpdateData does not copy it and CleanUp
        /// does not reset it.
        /// </summary>
        public Double CurrentTxRatio { get; set; }

        /// <summary>
        /// Number of steps in manual adjustment angle
        /// The increased number in 1 step
        /// </summary>
        public Int32 ManualAngle
        {
            get
            { 
                return _manualAngle;   
            }
            internal set
            {
                _manualAngle = value;
                NotifyOfPropertyChange(() => ManualAngle);
            }
        }

        /// <summary>
        /// Downlink throughput value
        /// </summary>
        public Double DownlinkTput
        {
            get
            { 
                return _downlinkTput;   
            }
            internal set
            {
                _downlinkTput = value;
                NotifyOfPropertyChange(() => DownlinkTput);
            }
        }

        /// <summary>
        /// Uplink throughput value
        /// </summary>
        public Double UplinkTput
        {
            get
            {
                return _uplinkTput;
            }
            internal set
            {
                _uplinkTput = value;
                NotifyOfPropertyChange(() => UplinkTput);
            }
        }
        
        public Double SumTput
        {
            get { return DownlinkTput + UplinkTput; }
        }

        public Double WeightedSum
        {
            // DL 100, UL 50 and CurrentTxRatio 60 give 100*0.6 + 50*0.4 = 80.
            get { return DownlinkTput*(CurrentTxRatio/100) + UplinkTput*((100 - CurrentTxRatio)/100); }
        }

        public Double DownLinkRatio
        {
            // DL 30 and UL 10 give 0.75; with both at 0 the double division yields NaN.
            get { return DownlinkTput/SumTput; }
        }

        /// <summary>
        /// Rss value in chain 1
        /// </summary>
        public Int32 RssChain1
        {
            get
            {
                return _rssChain1;
            }
            internal set
            {
                _rssChain1 = value;
                NotifyOfPropertyChange(() => RssChain1);
            }
        }

        /// <summary>
        /// Rss value in chain 2
        /// </summary>
        public Int32 RssChain2
        {
            get
            {
                return _rssChain2;
            }
            internal set
            {
                _rssChain2 = value;
                NotifyOfPropertyChange(() => RssChain2);
            }
        }

        /// <summary>
        /// Rss value in chain 3
        /// </summary>
        public Int32 RssChain3
        {
            get
            {
                return _rssChain3;
            }
            internal set
            {
                _rssChain3 = value;
                NotifyOfPropertyChange(() => RssChain3);
            }
        }


        public List<Int32> ElectronicAngles { get; set; }

        /// <summary>
        /// 15. The minimal rss value from chain 0 - 2
        /// </summary>
        public Int32 MinRss
        {
            get
            {
                // A chain 3 value of -95 or -120 counts as unused, so only chains 1 and 2 are
                // compared. For example, -60, -70, -95 gives -70, while -60, -70, -80 gives -80.
                if (RssChain3 == -95 || RssChain3 == -120)
                {
                    return (RssChain1 <= RssChain2) ? RssChain1 : RssChain2;
                }
                if (RssChain1 <= RssChain2 && RssChain1 <= RssChain3)
                {
                    return RssChain1;
                }
                if (RssChain2 <= RssChain1 && RssChain2 <= RssChain3)
                {
                    return RssChain2;
                }
                if (RssChain3 <= RssChain1 && RssChain3 <= RssChain2)
                {
                    return RssChain3;
                }
                return RssChain3;
            }
        }

        /// <summary>
        /// 24. Electronic ant angle min + max value
        /// </summary>
        public Int32 ElectronicAnglesSum
        {
            // Angles 10, -20 and 129 give max 10 plus min -20, which is -10; an empty list also
            // gives 0.
            get
            {
                // 129 and -129 are excluded from the min and max. If every value is excluded, the
                // sum is 0.
                return ElectronicAngles.Count == 0 ? 0 : ElectronicAngles.Where(a => a != 129 && a != -129).DefaultIfEmpty().Max() + ElectronicAngles.Where(a => a != 129 && a != -129).DefaultIfEmpty().Min();
            }
        }

        /// <summary>
        /// MCS Up value
        /// </summary>
        public Int32 McsIndexUp
        {
            get
            {
                return _mcsIndexUp;
            }
            internal set
            {
                _mcsIndexUp = value;
                NotifyOfPropertyChange(() => McsIndexUp);
            }
        }

        /// <summary>
        /// MCS Down value
        /// </summary>
        public Int32 McsIndexDown
        {
            get
            {
                return _mcsIndexDown;
            }
            internal set
            {
                _mcsIndexDown = value;
                NotifyOfPropertyChange(() => McsIndexDown);
            }
        }


        /// <summary>
        /// Cpe device spatial configuration
        /// Need to check according to MCS
        /// MCS &lt; 15  = 2x2
        /// MCS &gt; 100 = 1x1
        /// MCS &gt; 15  = 3x3
        /// </summary>
        public String Configuration
        {
            get
            {
                return _configuration;
            }
            set
            {
                _configuration = value;
                NotifyOfPropertyChange(() => Configuration);
            }
        }

        /// <summary>
        /// Update all data without syncing device
        /// This function designed for tests and debug only
        /// </summary>
        /// <param name="data">IAlignmentFinalData</param>
        public void UpdateData(IAlignmentFinalData data)
        {
            // Only measurement values are copied; ManualAngle and CurrentTxRatio keep their
            // current values.
            UplinkTput = data.UplinkTput;
            DownlinkTput = data.DownlinkTput;
            RssChain1 = data.RssChain1;
            RssChain2 = data.RssChain2;
            RssChain3 = data.RssChain3;
            McsIndexUp = data.McsIndexUp;
            McsIndexDown = data.McsIndexDown;
            // Above 100, the hundreds range of either index picks the stream count, and later
            // checks override earlier ones. Up 150 with down 250 ends as 2 spatial streams; up 310
            // with down 120 ends as 3. An uplink index of exactly 100 goes to the else branch.
            if (McsIndexUp > 100)
            {
                if ((McsIndexUp >= 100 && McsIndexUp < 200) || (McsIndexDown >= 100 && McsIndexDown < 200))
                {
                    Configuration = MODULATION_1X1;
                }
                if ((McsIndexUp >= 200 && McsIndexUp < 300) || (McsIndexDown >= 200 && McsIndexDown < 300))
                {
                    Configuration = MODULATION_2X2;
                }
                if ((McsIndexUp >= 300) || (McsIndexDown >= 300))
                {
                    Configuration = MODULATION_3X3;
                }
            }
            else
            {
                // Either index above 15 means 3 streams, otherwise 2; up 12 with down 20 gives "3
                // spatial streams".
                Configuration = McsIndexUp > 15 || McsIndexDown > 15 ? MODULATION_3X3 : MODULATION_2X2;
            }

            // A zero index on either side clears the configuration, overriding both branches
            // above.
            if (McsIndexUp == 0 || McsIndexDown == 0)
            {
                Configuration = String.Empty;
            }
            // A new list, so later changes to the source's list do not affect this record.
            ElectronicAngles = new List<Int32>(data.ElectronicAngles);
        }

        /// <summary>
        /// Resets the measurement values; ManualAngle, CurrentTxRatio and ElectronicAngles are left
        /// as they are.
        /// </summary>
        public void CleanUp()
        {
            RssChain1 = -95;
            RssChain2 = -95;
            RssChain3 = -95;
            Configuration = String.Empty;
            McsIndexUp = 0;
            McsIndexDown = 0;
            DownlinkTput = 0;
            UplinkTput = 0;
        }

        public Boolean IsFixAngleRequired
        {
            get
            {
                // Read from the registry on each access, with a default of 45.
                var threshold = AlignmentRegistryReader.DebugAlignmentFixAngleThreshold();
                // True when any angle reaches the threshold in magnitude, ignoring 129, -129 and
                // beyond. With threshold 45, the angles 10, -50 and 129 give true because of -50.
                return ElectronicAngles.Any(a => (a >= threshold && a < 129) || (a <= (threshold * -1) && a > -129));
            }
        }

        #endregion

        /// <summary>
        /// If tput as mbps
        /// </summary>
        /// <param name="tput">tput in bps</param>
        /// <returns>tput in mbps</returns>
        internal static Double CalculateTput(Int32 tput)
        {
            // 12,345,678 bps gives 12.3 Mbps.
            return Math.Round(((Double)tput / 1000000), 1);
        }
    }
}
