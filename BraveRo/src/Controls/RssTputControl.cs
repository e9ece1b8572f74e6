/*
 * Displays left and right throughput and RSS state through named parts of its template. The static
 * constructor registers all dependency properties, and OnApplyTemplate caches the parts in fields.
 * The change callbacks push values into those parts: throughput goes to the two progress bars, and
 * TxOperationMode sets the throughput borders' background. Each RSS balance sets a border colour
 * plus a rectangle's tooltip and visibility. Values set before the template is applied are not
 * shown later, and RSS balances set then are coerced to 0. The RSS, max and peak values have no
 * callbacks in this class.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

namespace BraveRo.Controls
{
    public class RssTputControl : Control
    {
        /// <summary>
        /// Assigned first in the static constructor because every registration below passes it as
        /// the owner type.
        /// </summary>
        static readonly Type _sThisType;
        #region Public Constructors

        /// <summary>
        /// Every DependencyProperty field is declared further down without an initialiser and is
        /// registered only here. Only the two throughput values, TxOperationMode and the two RSS
        /// balances carry callbacks. TxOperationMode defaults to 1 and the other callback
        /// properties to 0.
        /// </summary>
        static RssTputControl()
        {
            _sThisType = typeof(RssTputControl);
            // Registered as an attached property, so it can be set on any element through
            // GetPeakValue and SetPeakValue.
            PeakValueProperty = DependencyProperty.RegisterAttached("PeakValue", typeof(double), _sThisType);
            TputPeakRightValueProperty = DependencyProperty.Register("TputPeakRightValue", typeof(double), _sThisType);
            TputPeakLeftValueProperty = DependencyProperty.Register("TputPeakLeftValue", typeof(double), _sThisType);
            RssLeftValueProperty = DependencyProperty.Register("RssLeftValue", typeof (double), _sThisType);
            RssRightValueProperty = DependencyProperty.Register("RssRightValue", typeof (double), _sThisType);
            TputLeftValueProperty = DependencyProperty.Register("TputLeftValue", typeof(double), _sThisType, new PropertyMetadata(0d, LeftTputPropertyChange, TputCoerceValueCallback));
            TputRightValueProperty = DependencyProperty.Register("TputRightValue", typeof(double), _sThisType, new UIPropertyMetadata(0d, RightTputPropertyChange, TputCoerceValueCallback));
            TputLeftMaxValueProperty = DependencyProperty.Register("TputLeftMaxValue", typeof(double), _sThisType);
            WorkingModeRestrictionProperty = DependencyProperty.Register("WorkingModeRestriction", typeof (int), _sThisType);
            TputRightMaxValueProperty = DependencyProperty.Register("TputRightMaxValue", typeof (double), _sThisType);
            TxOperationModeProperty = DependencyProperty.Register("TxOperationMode", typeof (int), _sThisType, new PropertyMetadata(1, TxOperationModePropertyChange));
            RssBalanceLeftProperty = DependencyProperty.Register("RssBalanceLeft", typeof (int), _sThisType, new PropertyMetadata(0, RssBalanceLeftPropertyChanged, CoerceRssBalanceLeftPropertyChanged));
            RssBalanceRightProperty = DependencyProperty.Register("RssBalanceRight", typeof (int), _sThisType, new PropertyMetadata(0, RssBalanceRightPropertyChanged, CoerceRssBalanceRightPropertyChanged));


            DefaultStyleKeyProperty.OverrideMetadata(typeof(RssTputControl), new FrameworkPropertyMetadata(typeof(RssTputControl)));
        }

        #endregion

        #region Overridden methods
        /// <summary>
        /// Any part may be absent or of another type, in which case GetChildControl stores null.
        /// Every callback below checks for null, directly or through UpdateRssBallancestate, before
        /// using a part.
        /// </summary>
        public override void OnApplyTemplate()
        {
            _pbRightTput = GetChildControl<ProgressBar>("PART_RightTput");
            _pbLeftTput = GetChildControl<ProgressBar>("PART_LeftTput");
            _leftTputBorder = GetChildControl<Border>("PART_LeftTputBorder");
            _rightTputBorder = GetChildControl<Border>("PART_RightTputBorder");
            _leftRssBorder = GetChildControl<Border>("PART_LeftRssBorder");
            _rightRssBorder = GetChildControl<Border>("PART_RightRssBorder");
            _leftRssBalanceRectangle = GetChildControl<Rectangle>("PART_LeftRssBalanceRectangle");
            _rightRssBalanceRectangle = GetChildControl<Rectangle>("PART_RightRssBalanceRectangle");

        }
        #endregion

        #region Private methods

        /// <summary>
        /// A WorkingModeRestriction from 7 to 10 inclusive forces both throughput values to 0, and
        /// outside that range the value passes through. Example: restriction 8 turns 55.0 into 0.0,
        /// while restriction 6 keeps 55.0. The WorkingModeRestriction registration has no callback,
        /// so changing it does not re-run this coercion on values already set.
        /// </summary>
        private static object TputCoerceValueCallback(DependencyObject d, object value)
        {
             RssTputControl rss = (RssTputControl)d;
            if (rss.WorkingModeRestriction >= 7 && rss.WorkingModeRestriction <= 10)
            {
                return 0.0d;
            }
            return value;
        }
        private static void LeftTputPropertyChange(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Copies the coerced value into both Value and Tag of the left bar. OnApplyTemplate
            // copies nothing, so a value that arrives before the template exists is not shown
            // until it changes again.
            RssTputControl rTput = sender as RssTputControl;
            if (rTput != null)
            {
                if (rTput.PbLeftTput != null)
                {
                    rTput.PbLeftTput.Value = (double)e.NewValue;
                    rTput.PbLeftTput.Tag = (double)e.NewValue;
                }
            }
        }

        /// <summary>
        /// Same as LeftTputPropertyChange, for the right bar.
        /// </summary>
        private static void RightTputPropertyChange(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            RssTputControl rTput = sender as RssTputControl;
            if (rTput != null)
            {
                if (rTput.PbRightTput != null)
                {
                    rTput.PbRightTput.Value = (double)e.NewValue;
                    rTput.PbRightTput.Tag = (double)e.NewValue;
                }
            }
        }

        private static void TxOperationModePropertyChange(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            RssTputControl obj = sender as RssTputControl;
            if (obj != null)
            {
                if ((int) e.OldValue == (int) e.NewValue)
                    return;

                // Mode 2 gives both throughput borders one shared solid brush, and every other
                // mode makes them transparent. OnApplyTemplate does not re-apply this, so a mode
                // set before the template exists leaves the borders untouched.
                SolidColorBrush background = (int) e.NewValue == 2
                                                 ? new SolidColorBrush(Color.FromArgb(255, 100, 100, 255))
                                                 : new SolidColorBrush(Colors.Transparent);

                if (obj.LeftTputBorder != null)
                {
                    obj.LeftTputBorder.Background = background;
                }
                if (obj.RightTputBorder != null)
                {
                    obj.RightTputBorder.Background = background;
                }
            }
        }

        /// <summary>
        /// The coercion callback has already turned the value into 0 if the left parts are missing.
        /// </summary>
        private static void RssBalanceLeftPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var ctl = sender as RssTputControl;
            if (ctl != null)
            {
                if ((int)e.NewValue == (int)e.OldValue)
                {
                    return;
                }

                // try to ignore and return earlier but do not cause false exception to ui
                // because you are changing it to its default value
                if (ctl.RightRssBorder == null || ctl.RightRssBalanceRectangle == null)
                {
                    // Writing the old value back re-enters this method with old and new swapped,
                    // and the rewrite passes through coercion again.
                    ctl.SetValue(RssBalanceLeftProperty, (int)e.OldValue);
                    return;
                }
                UpdateRssBallancestate((int)e.NewValue, ctl.LeftRssBorder, ctl.LeftRssBalanceRectangle);
            }
        }

        private static void RssBalanceRightPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var ctl = sender as RssTputControl;
            if (ctl != null)
            {
                if ((int)e.NewValue == (int)e.OldValue)
                {
                    return;
                }

                // UpdateRssBallancestate accepts null parts, so no guard is needed here.
                UpdateRssBallancestate((int)e.NewValue, ctl.RightRssBorder, ctl.RightRssBalanceRectangle);
            }
        }

        /// <summary>
        /// Returns 0 while either right-hand part is missing, so a balance set before
        /// OnApplyTemplate takes effect as 0. Nothing in this class re-coerces it once the parts
        /// exist.
        /// </summary>
        private static object CoerceRssBalanceRightPropertyChanged(DependencyObject sender, object basevalue)
        {
            var ctl = sender as RssTputControl;
            if (ctl != null)
            {
                if (ctl.RightRssBorder == null || ctl.RightRssBalanceRectangle == null)
                {
                    return 0;
                }
            }
            return basevalue;
        }

        /// <summary>
        /// Same rule as CoerceRssBalanceRightPropertyChanged, for the left-hand parts.
        /// </summary>
        private static object CoerceRssBalanceLeftPropertyChanged(DependencyObject sender, object basevalue)
        {
            var ctl = sender as RssTputControl;
            if (ctl != null)
            {
                if (ctl.LeftRssBorder == null || ctl.LeftRssBalanceRectangle == null)
                {
                    return 0;
                }
            }
            return basevalue;
        }
        #endregion

        #region PeakValueProperty

        public static double GetPeakValue(DependencyObject obj)
        {
            return (double)obj.GetValue(PeakValueProperty);
        }

        public static void SetPeakValue(DependencyObject obj, double value)
        {
            obj.SetValue(PeakValueProperty, value);
        }

        #endregion

        #region Private readonly Properties
        /// <summary>
        /// Template parts cached by OnApplyTemplate; each stays null until then, or when the
        /// template lacks that part.
        /// </summary>
        private ProgressBar _pbRightTput = null;
        private ProgressBar _pbLeftTput = null;
        private Border _leftTputBorder = null;
        private Border _rightTputBorder = null;
        private Border _leftRssBorder = null;
        private Border _rightRssBorder = null;
        private Rectangle _leftRssBalanceRectangle;
        private Rectangle _rightRssBalanceRectangle;
        #endregion

        #region Properties

        public ProgressBar PbLeftTput
        {
            get
            {
                return _pbLeftTput;
            }
        }

        public ProgressBar PbRightTput
        {
            get
            {
                return _pbRightTput;
            }
        }

        public Border LeftTputBorder
        {
            get
            {
                return _leftTputBorder;
            }
        }

        public Border RightTputBorder
        {
            get
            {
                return _rightTputBorder;
            }

        }

        public Border LeftRssBorder
        {
            get
            {
                return _leftRssBorder;
            }
        }

        public Border RightRssBorder
        {
            get
            {
                return _rightRssBorder;
            }
        }

        public Rectangle LeftRssBalanceRectangle
        {
            get { return _leftRssBalanceRectangle; }
        }

        public Rectangle RightRssBalanceRectangle
        {
            get { return _rightRssBalanceRectangle; }
        }


        /// <summary>
        /// left rss value
        /// </summary>
        public static readonly DependencyProperty RssLeftValueProperty;
        public double RssLeftValue
        {
            get { return (double)GetValue(RssLeftValueProperty); }
            set { SetValue(RssLeftValueProperty, value); }
        }

        /// <summary>
        /// right rss value
        /// </summary>
        public static readonly DependencyProperty RssRightValueProperty;
        public double RssRightValue
        {
            get { return (double)GetValue(RssRightValueProperty); }
            set { SetValue(RssRightValueProperty, value); }
        }

        /// <summary>
        /// left tput value
        /// </summary>
        public static readonly DependencyProperty TputLeftValueProperty;
        public double TputLeftValue
        {
            get { return (double)GetValue(TputLeftValueProperty); }
            set { SetValue(TputLeftValueProperty, value); }
        }

        /// <summary>
        /// right tput value
        /// </summary>
        public static readonly DependencyProperty TputRightValueProperty;
        public double TputRightValue
        {
            get { return (double)GetValue(TputRightValueProperty); }
            set { SetValue(TputRightValueProperty, value); }
        }

        /// <summary>
        /// left tput max value
        /// </summary>
        public static readonly DependencyProperty TputLeftMaxValueProperty;
        public double TputLeftMaxValue
        {
            get { return (double)GetValue(TputLeftMaxValueProperty); }
            set { SetValue(TputLeftMaxValueProperty, value); }
        }

        /// <summary>
        /// rght tput max value
        /// </summary>
        public static readonly DependencyProperty TputRightMaxValueProperty;
        public double TputRightMaxValue
        {
            get { return (double)GetValue(TputRightMaxValueProperty); }
            set { SetValue(TputRightMaxValueProperty, value); }
        }


        /// <summary>
        /// TxOperationMode
        /// </summary>
        public static readonly DependencyProperty TxOperationModeProperty;
        public int TxOperationMode
        {
            get { return (int)GetValue(TxOperationModeProperty); }
            set { SetValue(TxOperationModeProperty, value); }
        }

        /// <summary>
        /// gets/sets the rssBalanceLeft value
        /// </summary>
        public static readonly DependencyProperty RssBalanceLeftProperty;
        /// <summary>
        /// Coerced to 0 until the left parts exist; UpdateRssBallancestate maps values from -2 to
        /// 2.
        /// </summary>
        public int RssBalanceLeft
        {
            get { return (int)GetValue(RssBalanceLeftProperty); }
            set { SetValue(RssBalanceLeftProperty, value); }
        }

        /// <summary>
        /// gets/sets the RssBalanceRight value
        /// </summary>
        public static readonly DependencyProperty RssBalanceRightProperty;
        public int RssBalanceRight
        {
            get { return (int)GetValue(RssBalanceRightProperty); }
            set { SetValue(RssBalanceRightProperty, value); }
        }

        /// <summary>
        /// gets/sets the WorkingModeRestriction value
        /// </summary>
        public static readonly DependencyProperty WorkingModeRestrictionProperty;
        /// <summary>
        /// Read by TputCoerceValueCallback, where 7 to 10 pins both throughput values to 0.
        /// </summary>
        public int WorkingModeRestriction
        {
            get { return (int)GetValue(WorkingModeRestrictionProperty); }
            set { SetValue(WorkingModeRestrictionProperty, value); }
        }

        /// <summary>
        ///  gets/sets the TputPeakLeftValue value
        /// </summary>
        public static readonly DependencyProperty TputPeakLeftValueProperty;
        public double TputPeakLeftValue
        {
            get { return (double)GetValue(TputPeakLeftValueProperty); }
            set { SetValue(TputPeakLeftValueProperty, value); }
        }

        /// <summary>
        ///  gets/sets the TputPeakRightValue value
        /// </summary>
        public static readonly DependencyProperty TputPeakRightValueProperty;
        public double TputPeakRightValue
        {
            get { return (double)GetValue(TputPeakRightValueProperty); }
            set { SetValue(TputPeakRightValueProperty, value); }
        }



        #endregion
        /// <summary>
        /// Returns null when the part is missing or is not a T.
        /// </summary>
        private T GetChildControl<T>(string ctrlName) where T : DependencyObject
        {
            T retval = null;

            retval = GetTemplateChild(ctrlName) as T;

            return retval;
        }

        /// <summary>
        /// Maps a balance from -2 to 2 to display state. A nonzero balance sets the rectangle
        /// tooltip from CRSSNotifier.RSS_BALANCE at index balance + 2, so -2 reads entry 0 and 1
        /// reads entry 3. Zero collapses the rectangle and leaves its previous tooltip in place.
        /// The border is yellow for ±1, red for ±2 and transparent otherwise, with a new brush
        /// created on each call.
        /// </summary>
        private static void UpdateRssBallancestate(int rssBalance, Border brd, Rectangle rect)
        {
            if (rect != null)
            {
                if (rssBalance != 0)
                {
                    rect.ToolTip = CRSSNotifier.RSS_BALANCE[rssBalance + 2];
                }
                rect.Visibility = rssBalance == 0 ? Visibility.Collapsed : Visibility.Visible;
            }
            if (brd != null)
            {
                switch (rssBalance)
                {
                    case -1:
                    case 1:
                        brd.Background = new SolidColorBrush(Colors.Yellow);
                        break;
                    case -2:
                    case 2:
                        brd.Background = new SolidColorBrush(Colors.Red);
                        break;
                    default: brd.Background = new SolidColorBrush(Colors.Transparent); break;
                }
            }
        }
        #region Dependency Properties

        /// <summary>
        /// Registered in the static constructor as an attached property; read and written through
        /// GetPeakValue and SetPeakValue.
        /// </summary>
        public static readonly DependencyProperty PeakValueProperty;

        #endregion Dependency Properties
    }
}
