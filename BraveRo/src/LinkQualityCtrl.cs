/*
 * Renders a one-row link quality display. The row has a caption cell and two value cells, local
 * and remote, and each value cell is drawn as a horizontal gradient bar with text, tick marks and
 * marker icons. Callers push data through EthUpdatedData or TDMUpdatedData, which write text into
 * the row's sub-items, keep per-side Ethernet rate scales and ask the inner list view to repaint
 * the row. RadioView_DrawItem then draws the caption and, for each value column, parses the cell
 * text into a mostly 0–100 value before drawing either an evaluating message or the bar, border,
 * ticks and overlay text. The drawing steps pass results to each other through shared fields such
 * as m_BarR, m_BarBoundsR, m_CurrentValue, m_BadResults and m_DrawText, so their order matters.
 * Updates are ignored unless MonitorEnabled is true, and changing that flag blanks both value
 * cells.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using WmuxCommonCS;
using BraveRo.Properties;

namespace BraveRo
{
    /// <summary>
    /// Hosts a single owner-drawn ListViewEx docked to fill the control, plus two hidden labels.
    /// The labels are never shown; they only hold fonts, with Label1 serving as SmallFont and
    /// Label2 as BigFont.
    /// </summary>
    public class LinkQualityCtrl : System.Windows.Forms.UserControl
    {
        #region Structure and Enum

        /// <summary>
        /// Holds the per-side Ethernet scale. Rates is the caller's list of rate steps, and Min and
        /// Max are the first and last rates rounded to one decimal. InitEthernetData sets Min and
        /// Max to -1, which marks them as unknown: the min/max labels are skipped at -1, and no bar
        /// is filled while Max &lt;= 0.
        /// </summary>
        private struct SEthernetData
        {
            public List<double> Rates;
            public double Min;
            public double Max;
        }

        #region Public enums

        /// <summary>
        /// Chooses how a cell's text is parsed and decorated. EthARA parses a double and scales it
        /// by the side's Max. TDMAMA parses through CalculateAMAPercents. Every other value, TDMARA
        /// included, parses as Int32; TDMARA additionally gets the time-scale ticks.
        /// </summary>
        public enum eBar
        {
            None = 0,
            TDMARA = 1,
            EthARA = 2,
            RadioARA = 3,
            TDMAMA = 4
        }

        /// <summary>
        /// Selects the branch taken in Normalize. Positive0100 clamps to 0–100, BER maps through
        /// NormalizeToBer, and eCustom passes the value through unchanged and always accepts it.
        /// </summary>
        public enum eExpectedValues
        {
            Positive0100 = 0,
            BER = 1,
            eCustom = 2
        }

        /// <summary>
        /// MultipleColor fills bars with the four-stop m_BlendColors gradient and, for default bar
        /// types, draws the marker icon and the padded three-part description. SingleColor uses a
        /// plain BlendColor1-to-BlendColor2 gradient and centered value text.
        /// </summary>
        public enum eStyle
        {
            SingleColor = 0,
            MultipleColor = 1
        }

        #endregion

        #endregion

        #region Members

        /// <summary>
        /// Gives the rate at which the low-capacity marker sits on an Ethernet bar, as a fraction
        /// of that side's Max. For example, a Max of 10 places it at 2/10 = 20% of the bar width;
        /// the fraction is capped at the right end.
        /// </summary>
        private const double VS_ACCESS_LIMIT = 2;

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.Label Label1;
        internal System.Windows.Forms.ColumnHeader chText;
        internal System.Windows.Forms.ColumnHeader chFirst;
        internal System.Windows.Forms.ColumnHeader chSecond;
        internal System.Windows.Forms.ImageList ImageList1;
        public WmuxCommonCS.ListViewEx RadioView;

        /// <summary>
        /// Caches one gradient brush per value column, with index 0 for local and 1 for remote.
        /// DrawBar rebuilds a slot when the filled width differs from OldW or the slot is still
        /// null.
        /// </summary>
        private LinearGradientBrush[] m_FillBrushLQ = new LinearGradientBrush[2];

        /// <summary>
        /// Backs AutoResize. When true, the resize handler splits the control width into three
        /// columns.
        /// </summary>
        private bool m_Resize;

        private eStyle m_Style = eStyle.MultipleColor;
        private Color m_BarColor = Color.Green;
        /// <summary>
        /// Sets bar height as a percentage of the cell height. The BarSize setter clamps it to
        /// 0–100.
        /// </summary>
        private double m_BarSize = 33.3;
        /// <summary>
        /// Sets bar width as a percentage of the value column width. The BarSizeW setter clamps it
        /// to 0–100, and DrawLines uses the same percentage to place tick marks.
        /// </summary>
        private double m_BarSizeW = 95;
        /// <summary>
        /// Provides the fallback description that CalculateDescription returns while no caption
        /// parts have been measured, that is, while m_DescriptionWidth is zero.
        /// </summary>
        private string m_Description = "No Serv     Ethernet    Ethernet + TDM      ";
        private Color m_FirstColor = Color.Transparent;
        private Color m_LimitColor = Color.ForestGreen;
        private bool m_MonitorEnabled;
        private Color m_BlendColor1 = Color.Red;
        private Color m_BlendColor2 = Color.Yellow;
        private Color m_BlendColor3 = Color.Green;
        private string m_CaptionColor1 = "";
        private string m_CaptionColor2 = "";
        private string m_CaptionColor3 = "";
        /// <summary>
        /// These are gradient positions kept as strings. Blend reads them with float.Parse under
        /// the current culture, so each value must parse as a float in that culture.
        /// Convert.ToString writes the defaults in the same culture.
        /// </summary>
        private string m_SizeColor1 = Convert.ToString(0.35);
        private string m_SizeColor2 = Convert.ToString(0.5);
        private Pen[] m_WaterPen = new Pen[2];
        /// <summary>
        /// Sets the sub-limit as a percentage of the bar width. DrawBorderAndBackRectangle outlines
        /// that share of the bar, and a value of 0 turns the outline off.
        /// </summary>
        private int m_SubLimit;
        /// <summary>
        /// Holds the labels for the TDMARA time-scale ticks. It runs parallel to m_InsideValues,
        /// which gives each label's length in seconds.
        /// </summary>
        private readonly string[] m_InsideText = new[] {"sec", "min", "hour", "day", "month", "year"};

        /// <summary>
        /// Tick positions come from log10(seconds)/9 + 0.1 of the bar width. For example, "sec" (1)
        /// lands at 0.1, "hour" (3600) at about 0.495, and "year" (31536000) at about 0.933.
        /// </summary>
        private readonly int[] m_InsideValues = new[] {1, 60, 3600, 86400, 2592000, 31536000};

        private StringFormat m_CaptionStringFormat;
        /// <summary>
        /// Stores the four-stop color blend built by Blend. DrawBar assigns it as
        /// InterpolationColors on multi-color bar brushes.
        /// </summary>
        private ColorBlend m_BlendColors;
        /// <summary>
        /// Starts each column as the whole cell rectangle. DrawBar shrinks and positions it into
        /// the bar outline. DrawBorderAndBackRectangle may shrink it further, and DrawLines and
        /// DrawString then read whatever it holds.
        /// </summary>
        private Rectangle m_BarR;
        /// <summary>
        /// After DrawBar, this is the filled part of the bar. Its Width tells
        /// DrawBorderAndBackRectangle where the unfilled background begins.
        /// </summary>
        private Rectangle m_BarBoundsR;
        private Color m_BarBackColor = SystemColors.ControlLight;
        private Brush m_textBrush;
        /// <summary>
        /// Holds Ethernet scale data per side, with index 0 for local and 1 for remote, matching
        /// the value column order.
        /// </summary>
        private readonly SEthernetData[] m_ethernetDataArr = new SEthernetData[2];
        /// <summary>
        /// Holds the height of a sample string measured once on the first resize. It adds the
        /// header row's height when a header is shown.
        /// </summary>
        private SizeF m_stringSize = new SizeF(0, 0);
        /// <summary>
        /// Stores the combined width of the three caption parts in SmallFont. Once it is non-zero,
        /// CalculateDescription builds the padded three-part text instead of returning
        /// m_Description.
        /// </summary>
        private float m_DescriptionWidth;
        /// <summary>
        /// Stores the width of one space in SmallFont. Calculate divides by it to turn spare pixels
        /// into a count of padding spaces.
        /// </summary>
        private float m_SpaceWidth;

        private Pen m_WindowTextPen; //tick color

        private eBar m_BarType = eBar.None;
        /// <summary>
        /// When true, the caption, the bar and the evaluating text are centered vertically from
        /// measured heights. When false, they sit at fixed fractional offsets within the cell.
        /// </summary>
        private bool m_CaptionRelative;
        /// <summary>
        /// Holds the text of the value sub-item now being drawn. RadioView_DrawItem sets it once
        /// per column before NormalizeValues parses it.
        /// </summary>
        private string m_DrawText;

        /// <summary>
        /// Holds cached caption rectangles. Rect_ and Rect1_ are filled only while empty, so they
        /// keep the geometry of the first paint.
        /// </summary>
        private RectangleF Rect_DrawCaption = new RectangleF(0, 0, 0, 0);
        private RectangleF Rect1_DrawCaption = new RectangleF(0, 0, 0, 0);
        private RectangleF RectF_DrawCaption = new RectangleF(0, 0, 0, 0);
        /// <summary>
        /// The value "--" means no caption text has been captured yet. DrawCaption replaces it with
        /// the item's text on the first draw.
        /// </summary>
        private string CurrentText_DrawCaption = "--";
        /// <summary>
        /// Holds the current column's normalized value. Bar fill width and icon positions treat it
        /// as a percentage of the bar width.
        /// </summary>
        private double m_CurrentValue;
        /// <summary>
        /// Set when normalization rejects the current value. RadioView_DrawItem then draws the
        /// evaluating message in place of the bar.
        /// </summary>
        private bool m_BadResults;
        private Icon myIcon;
        private eExpectedValues m_ExpectedValues = eExpectedValues.Positive0100;
        private StringFormat m_textFormat;

        /// <summary>
        /// A Graphics object created from the control. It is used to measure text outside paint
        /// handlers and during drawing.
        /// </summary>
        private Graphics m_Graphics;
        private bool m_LimitBorder;
        private double m_WMMin; // min water mark
        private double m_WMMax; // max water mark

        private Pen m_LimitColorPen;
        private SolidBrush m_BlackBrush;
        private SolidBrush m_BarBackColorBrush;
        /// <summary>
        /// Holds the filled width of the last brush build. It is a single field shared by both
        /// columns, so a width change in either column triggers a rebuild for the column being
        /// drawn.
        /// </summary>
        private int OldW;
        /// <summary>
        /// Holds the Y coordinate of the Ethernet min/max labels. It is computed from the first bar
        /// drawn while it is still 0 and then reused for both columns.
        /// </summary>
        private int m_h;
        /// <summary>
        /// Names the value column (0 or 1) that shows the low-capacity icon, with -1 meaning none.
        /// EthUpdatedData sets it when p_isAccess is true, and only Clear resets it.
        /// </summary>
        private int m_LowCapacityIndex = -1;

        #endregion

        #region Constructors
        /// <summary>
        /// Builds the layout, blanks the values and creates the shared pens, brushes and formats,
        /// then switches to double-buffered user painting. Any exception is logged and construction
        /// continues with whatever was already created.
        /// </summary>
        public LinkQualityCtrl()
        {
            try
            {
                InitializeComponent();
               
                // Clear writes into RadioView's first item, so it must run after
                // InitializeComponent. It also blanks the sample values "75" and "70" placed in
                // that item.
                Clear();
                m_textFormat = new StringFormat();
                m_textFormat.Trimming = StringTrimming.EllipsisCharacter;
                m_textBrush = new SolidBrush(RadioView.ForeColor);
                m_CaptionStringFormat = new StringFormat();
                m_BlendColors = new ColorBlend(4);
                // Blend fills m_BlendColors, so the ColorBlend created on the previous line must
                // exist first.
                Blend();
                myIcon = Resources.quality_indicator_small;
                m_WindowTextPen = new Pen(SystemColors.WindowText);
                m_LimitColorPen = new Pen(m_LimitColor, 1);
                m_BlackBrush = new SolidBrush(Color.Black);
                m_BarBackColorBrush = new SolidBrush(m_BarBackColor);

                m_Graphics = CreateGraphics();
                // Marks both sides' Min and Max as unknown (-1) so that no Ethernet labels or fill
                // appear before data arrives.
                InitEthernetData();

                SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer,
                         true);
                SetStyle(ControlStyles.ResizeRedraw, true);

                UpdateStyles();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        #endregion

        #region IDisposable Support

        /// <summary>
        /// Disposing the components container releases the ImageList created on it. The base
        /// Dispose then handles child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Control Methods

        /// <summary>
        /// Builds the single list row with three sub-items. Update and draw code index Items[0] and
        /// SubItems[1] and [2] directly, so that shape must be kept. The method also wires the
        /// Resize and DrawItem handlers.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ListViewItem ListViewItem1 = new ListViewItem(new ListViewItem.ListViewSubItem[]{
                new ListViewItem.ListViewSubItem(null, "Link Quality", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Control, new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)))),
                new ListViewItem.ListViewSubItem(null, "75", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)))),
                new ListViewItem.ListViewSubItem(null, "70", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0))))}, -1);
            Label2 = new System.Windows.Forms.Label();
            Label1 = new System.Windows.Forms.Label();
            RadioView = new WmuxCommonCS.ListViewEx();
            chText = new System.Windows.Forms.ColumnHeader();
            chFirst = new System.Windows.Forms.ColumnHeader();
            chSecond = new System.Windows.Forms.ColumnHeader();
            ImageList1 = new System.Windows.Forms.ImageList(components);
            this.SuspendLayout();
            //
            //Label2
            //
            Label2.Font = new System.Drawing.Font("Tahoma", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));

            Label2.Location = new System.Drawing.Point(589, 61);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(50, 22);
            Label2.TabIndex = 2;
            Label2.Text = "Label2";
            Label2.Visible = false;
            //
            //Label1
            //
            Label1.BackColor = System.Drawing.SystemColors.Desktop;
            Label1.Font = new System.Drawing.Font("Tahoma", 6.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));

            Label1.Location = new System.Drawing.Point(591, 29);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(50, 22);
            Label1.TabIndex = 1;
            Label1.Text = "Label1";
            Label1.Visible = false;
            //
            //RadioView
            //
            RadioView.BackColor = this.BackColor;
            RadioView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[]{chText, chFirst, chSecond});
            RadioView.Dock = DockStyle.Fill;
            RadioView.Enabled = false;
            RadioView.Font = new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            RadioView.GridLines = true;
            RadioView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;

            ListViewItem1.UseItemStyleForSubItems = false;
            RadioView.Items.AddRange(new System.Windows.Forms.ListViewItem[]{ListViewItem1});
            RadioView.LabelWrap = false;
            RadioView.Location = new System.Drawing.Point(0, 0);
            RadioView.Name = "RadioView";
            RadioView.OwnerDraw = true;
            RadioView.Scrollable = false;
            RadioView.Size = new System.Drawing.Size(920, 80);
            RadioView.SmallImageList = ImageList1;
            RadioView.TabIndex = 0;
            RadioView.View = System.Windows.Forms.View.Details;
            //
            //chText
            //
            chText.Text = "Radio Interface";
            chText.Width = 200;
            //
            //chFirst
            //
            chFirst.Text = "Local";
            chFirst.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            chFirst.Width = 200;
            //
            //chSecond
            //
            chSecond.Text = "Remote";
            chSecond.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            chSecond.Width = 200;
            //
            //ImageList1
            //
            ImageList1.ImageSize = new System.Drawing.Size(24, 24);
            ImageList1.TransparentColor = System.Drawing.Color.Transparent;
            //
            //LinkQualityCtrl
            //
            this.Controls.Add(RadioView);
            this.Controls.Add(Label2);
            this.Controls.Add(Label1);
            Font = new System.Drawing.Font("Tahoma", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte) (0)));
            this.Name = "LinkQualityCtrl";
            this.Size = new System.Drawing.Size(920, 80);
            this.ResumeLayout(false);

            this.Resize += new System.EventHandler(RadioViewCtrl_Resize);
            RadioView.DrawItem +=
                new System.Windows.Forms.DrawItemEventHandler(RadioView_DrawItem);
        }

        #region Min and Max Water Marks
        public double MinWaterMarks
        {
            get { return m_WMMin; }
            set { m_WMMin = value; }
        }

        public double MaxWaterMarks
        {
            get { return m_WMMax; }
            set { m_WMMax = value; }
        }

        /// <summary>
        /// When true, DrawBorderAndBackRectangle outlines each bar in LimitColor and fills the
        /// unfilled remainder with BarBackColor.
        /// </summary>
        public bool LimitBorder
        {
            get { return m_LimitBorder; }
            set { m_LimitBorder = value; }
        }
        #endregion

        /// <summary>
        /// Hides the base property and forwards it to the inner list view. The resize handler reads
        /// it to decide whether to copy the list view's height.
        /// </summary>
        public new BorderStyle BorderStyle
        {
            get { return RadioView.BorderStyle; }
            set { RadioView.BorderStyle = value; }
        }

        public eBar Type
        {
            get { return m_BarType; }
            set { m_BarType = value; }
        }

        /// <summary>
        /// Exposes the inner list's items. Callers must keep item 0 and its sub-items 1 and 2,
        /// because updates and drawing address them by index.
        /// </summary>
        public ListView.ListViewItemCollection Items
        {
            get { return RadioView.Items; }
        }

        public ColumnHeaderStyle HeaderStyle
        {
            get { return RadioView.HeaderStyle; }
            set { RadioView.HeaderStyle = value; }
        }

        /// <summary>
        /// Column 0 is the caption, 1 is local and 2 is remote. Any other index throws from the
        /// columns collection.
        /// </summary>
        public int get_ColumnWidth(int ColumnItem)
        {
            return RadioView.Columns[ColumnItem].Width;
        }

        public void set_ColumnWidth(int ColumnItem,
                                    int m_Value)
        {
            RadioView.Columns[ColumnItem].Width = m_Value;
        }

        public bool CaptionRelativePosition
        {
            get { return m_CaptionRelative; }
            set { m_CaptionRelative = value; }
        }

        /// <summary>
        /// Used for the TDMARA tick labels, the Ethernet min/max labels and the description text.
        /// Setting it re-measures the space width that Calculate depends on.
        /// </summary>
        public Font SmallFont
        {
            get { return Label1.Font; }
            set
            {
                Label1.Font = value;
                Graphics graphics = CreateGraphics();
                m_SpaceWidth = graphics.MeasureString(" ", Label1.Font).Width;
            }
        }

        /// <summary>
        /// Used for the TDMAMA value text. EthARA and single-color text read Label2.Font directly,
        /// which is the same font.
        /// </summary>
        public Font BigFont
        {
            get { return Label2.Font; }
            set { Label2.Font = value; }
        }

        #region Resize

        public bool AutoResize
        {
            get { return m_Resize; }
            set { m_Resize = value; }
        }

        #endregion

        /// <summary>
        /// Row height follows the small image size. The resize handler sizes the control from it,
        /// and the TDMARA and Ethernet bottom ticks are placed at offsets from its height.
        /// </summary>
        public Size ImageSize
        {
            get { return ImageList1.ImageSize; }
            set { ImageList1.ImageSize = value; }
        }

        /// <summary>
        /// Forwards the font to the inner list view so that the caption text and the row share one
        /// font.
        /// </summary>
        public override Font Font
        {
            get { return base.Font; }
            set
            {
                base.Font = value;
                RadioView.Font = value;
            }
        }

        public eStyle Style
        {
            get { return m_Style; }
            set { m_Style = value; }
        }

        public eExpectedValues ExpectedValues
        {
            get { return m_ExpectedValues; }
            set { m_ExpectedValues = value; }
        }

        public Color BarColor
        {
            get { return m_BarColor; }
            set { m_BarColor = value; }
        }

        /// <summary>
        /// Out-of-range input is clamped rather than rejected. For example, 150 becomes 100 and -5
        /// becomes 0.
        /// </summary>
        public double BarSize
        {
            get { return m_BarSize; }
            set
            {
                if (value > 100.0)
                {
                    m_BarSize = 100.0;
                }
                else if (value < 0.0)
                {
                    m_BarSize = 0.0;
                }
                else
                {
                    m_BarSize = value;
                }
            }
        }

        public double BarSizeW
        {
            get { return m_BarSizeW; }
            set
            {
                if (value > 100.0)
                {
                    m_BarSizeW = 100.0;
                }
                else if (value < 0.0)
                {
                    m_BarSizeW = 0.0;
                }
                else
                {
                    m_BarSizeW = value;
                }
            }
        }

        public string Title
        {
            get { return m_Description; }
            set { m_Description = value; }
        }

        /// <summary>
        /// Sets the text of the row's first cell. DrawCaption draws it in the caption column.
        /// </summary>
        public string CaptionSub
        {
            get { return RadioView.Items[0].Text; }
            set { RadioView.Items[0].Text = value; }
        }

        /// <summary>
        /// Sets the header text of column 0, which is visible only when HeaderStyle is not None.
        /// </summary>
        public string Caption
        {
            get { return chText.Text; }
            set { chText.Text = value; }
        }

        public string TittleLocal
        {
            get { return chFirst.Text; }
            set { chFirst.Text = value; }
        }

        public string TittleRemote
        {
            get { return chSecond.Text; }
            set { chSecond.Text = value; }
        }

        public int SubLimit
        {
            get { return m_SubLimit; }
            set { m_SubLimit = value; }
        }

        /// <summary>
        /// Recreates the outline pen so that the next paint uses the new color.
        /// </summary>
        public Color LimitColor
        {
            get { return m_LimitColor; }
            set
            {
                m_LimitColor = value;
                m_LimitColorPen = new Pen(m_LimitColor, 1);
            }
        }

        /// <summary>
        /// A change of value blanks both value cells through Clear. If Clear throws, the exception
        /// is logged and the flag is still stored.
        /// </summary>
        public bool MonitorEnabled
        {
            get { return m_MonitorEnabled; }
            set
            {
                try
                {
                    if (m_MonitorEnabled != value)
                    {
                        Clear();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
                m_MonitorEnabled = value;
            }
        }

        /// <summary>
        /// Each blend color setter rebuilds m_BlendColors. A multi-color bar picks up the new blend
        /// when DrawBar next builds its brush.
        /// </summary>
        public Color BlendColor1
        {
            get { return m_BlendColor1; }
            set
            {
                m_BlendColor1 = value;
                Blend();
            }
        }

        public Color BlendColor2
        {
            get { return m_BlendColor2; }
            set
            {
                m_BlendColor2 = value;
                Blend();
            }
        }

        public Color BlendColor3
        {
            get { return m_BlendColor3; }
            set
            {
                m_BlendColor3 = value;
                Blend();
            }
        }

        /// <summary>
        /// Each caption part setter re-measures the combined width. Any non-empty part makes
        /// m_DescriptionWidth non-zero and switches the description to the three-part padded form.
        /// </summary>
        public string CaptionColor1
        {
            get { return m_CaptionColor1; }
            set
            {
                m_CaptionColor1 = value;
                CalculateWidth();
            }
        }

        public string CaptionColor2
        {
            get { return m_CaptionColor2; }
            set
            {
                m_CaptionColor2 = value;
                CalculateWidth();
            }
        }

        public string CaptionColor3
        {
            get { return m_CaptionColor3; }
            set
            {
                m_CaptionColor3 = value;
                CalculateWidth();
            }
        }

        /// <summary>
        /// The value is stored first and then parsed by Blend. A string that float.Parse rejects
        /// therefore makes this setter throw with the new string already kept.
        /// </summary>
        public string SizeColor1
        {
            get { return m_SizeColor1; }
            set
            {
                m_SizeColor1 = value;
                Blend();
            }
        }

        public string SizeColor2
        {
            get { return m_SizeColor2; }
            set
            {
                m_SizeColor2 = value;
                Blend();
            }
        }

        /// <summary>
        /// Sets the write-only marker icon that TDMAMA and multi-color default bars draw at the
        /// value's position along the bar.
        /// </summary>
        public Icon Icon
        {
            set { myIcon = value; }
        }
        /// <summary>
        /// Replaces the brush used to fill the unfilled part of bars when LimitBorder or SubLimit
        /// applies.
        /// </summary>
        public Color BarBackColor
        {
            get { return m_BarBackColor; }
            set
            {
                m_BarBackColor = value;
                m_BarBackColorBrush = new SolidBrush(m_BarBackColor);
                Blend();
            }
        }

        #endregion

        #region Local Methods

        /// <summary>
        /// Blanks both value cells. NormalizeValues treats an empty cell as no value, so the next
        /// paint stops after the caption, and the low-capacity marker is cleared as well.
        /// </summary>
        private void Clear()
        {
            RadioView.Items[0].SubItems[1].Text = "";
            RadioView.Items[0].SubItems[2].Text = "";
            m_LowCapacityIndex = -1;
        }

        /// <summary>
        /// Only drops field references. No GDI object is disposed here.
        /// </summary>
        ~LinkQualityCtrl()
        {
            m_textFormat = null;
            m_WaterPen[0] = null;
            m_WaterPen[1] = null;
            m_WindowTextPen = null;
            m_LimitColorPen = null;
            m_BlackBrush = null;
            m_BarBackColorBrush = null;
            m_textBrush = null;

            m_BlendColors = null;
            m_CaptionStringFormat = null;
            myIcon = null;

            m_FillBrushLQ = null;

            m_Graphics = null;
        }

        /// <summary>
        /// Builds four stops with BlendColor2 repeated, giving a flat middle band between
        /// SizeColor1 and SizeColor2. With the defaults, the gradient runs red at 0 to yellow at
        /// 0.35, stays yellow to 0.5, then runs to green at 1. The positions need to ascend from 0
        /// to 1.
        /// </summary>
        private void Blend()
        {
            m_BlendColors.Colors = new Color[]
                                       {
                                           m_BlendColor1, m_BlendColor2, m_BlendColor2, m_BlendColor3
                                       };
            m_BlendColors.Positions = new float[]
                                          {
                                              0,
                                              float.Parse(m_SizeColor1),
                                              float.Parse(m_SizeColor2),
                                              Convert.ToSingle(1.0)
                                          };
        }

        /// <summary>
        /// Sizes the control to fit its rows: image height times item count, plus a 3- or 5-pixel
        /// margin, plus a header allowance when a header is shown. For example, 24-pixel images,
        /// one item, no header and a small screen font give 24 + 3 = 27. Setting Height here raises
        /// Resize again, and that nested call finds the height already equal and stops.
        /// </summary>
        private void RadioViewCtrl_Resize(
            object sender,
            EventArgs e)
        {
            try
            {
                int m_MinusHeight = 0;
                if (m_Graphics == null)
                {
                    m_Graphics = CreateGraphics();
                    // The sample text is measured once, in the 9.75-point font, only to get a line
                    // height for the header allowance.
                    m_stringSize = m_Graphics.MeasureString("Hello World123", new Font("Arial", 9.75F,
                                                                                        FontStyle.Regular,
                                                                                        GraphicsUnit.Point, (byte) (0)));
                }
                else if (m_stringSize.IsEmpty)
                {
                    m_stringSize = m_Graphics.MeasureString("Hello World123", new Font("Arial", 9.75F,
                                                                                        FontStyle.Regular,
                                                                                        GraphicsUnit.Point, (byte) (0)));
                }

                if (GlobalMethods.IsScreenFontSmall())
                {
                    m_MinusHeight = 3;
                }
                else
                {
                    m_MinusHeight = 5;
                }
                int m_Height = 0;
                if (HeaderStyle == ColumnHeaderStyle.None)
                {
                    m_Height = ImageSize.Height*RadioView.Items.Count + m_MinusHeight;
                }
                else
                {
                    // With a header, the height is the row height scaled by 1.06 and rounded, plus
                    // the margin, 1.06 times the header text height, and 2. For example, 24 × 1.06
                    // = 25.44 rounds to 25 before the other terms are added.
                    m_Height =
                        Convert.ToInt32(
                            Math.Round((ImageSize.Height*1.06)*RadioView.Items.Count) + m_MinusHeight +
                            m_stringSize.Height*1.06 + 2);
                }
                if (Height != m_Height)
                {
                    Height = m_Height;
                }

                if (BorderStyle == BorderStyle.None)
                {
                    this.Height = RadioView.Height;
                }

                RadioView.Size = this.Size;

                if (AutoResize)
                {
                    // Integer division splits the width. For example, a width of 920 gives local
                    // and remote 306 each and the caption column 306 - 4 = 302.
                    RadioView.Columns[1].Width = Convert.ToInt32(this.Width/3);
                    RadioView.Columns[2].Width = Convert.ToInt32(this.Width/3);
                    RadioView.Columns[0].Width = Convert.ToInt32(this.Width/3) - 4;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Returns true when the mode's normalization accepts the value. An unknown mode or an
        /// exception yields false, which the caller turns into m_BadResults.
        /// </summary>
        private bool Normalize(
            eExpectedValues Expectedm_Values,
            ref double m_Value)
        {
            try
            {
                switch (Expectedm_Values)
                {
                    case eExpectedValues.Positive0100:
                        return NormalizeTo100(ref m_Value);
                    case eExpectedValues.BER:
                        return NormalizeToBer(ref m_Value);
                    case eExpectedValues.eCustom:
                        return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Out-of-range values are clamped and still reported as rejected. For example, 120 becomes
        /// 100 and returns false, so the cell shows the evaluating text instead of a full bar.
        /// </summary>
        private bool NormalizeTo100(ref double m_Value)
        {
            if (m_Value < 0.0)
            {
                m_Value = 0;
                return false;
            }
            if (m_Value > 100.0)
            {
                m_Value = 100;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Maps a level onto a bar percentage and sets m_BadResults directly. Values of -40 or
        /// above give 100, and exactly -95 gives 2. Values between use (96 - |v|) × 1.785, so -60
        /// gives 36 × 1.785 = 64.26 and -41 gives 98.175. Values below -95 give 0 and are flagged
        /// bad.
        /// </summary>
        private bool NormalizeToBer(ref double m_Value)
        {
            try
            {
                if (m_Value == -95)
                {
                    m_Value = 2;
                    m_BadResults = false;
                }
                else if (m_Value >= -40)
                {
                    m_Value = 100;
                    m_BadResults = false;
                }
                else if (m_Value > -95)
                {
                    m_Value = (96 - Math.Abs(m_Value))*1.785;
                    m_BadResults = false;
                }
                else if (m_Value < -95)
                {
                    m_Value = 0;
                    m_BadResults = true;
                }
                return !m_BadResults;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Called from each CaptionColor setter. It stores the combined width of the three parts
        /// and the space width, and both feed Calculate.
        /// </summary>
        private void CalculateWidth()
        {
            try
            {
                Graphics graphics = CreateGraphics();
                m_DescriptionWidth = graphics.MeasureString(m_CaptionColor1 + m_CaptionColor2 + m_CaptionColor3,
                                                            Label1.Font).Width;
                m_SpaceWidth = graphics.MeasureString(" ", Label1.Font).Width;
                graphics.Dispose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Centers one caption part within SizeColor × ColWidth pixels by padding it with the same
        /// number of spaces on each side. For example, a share of 0.33 × 300 = 99, a text width of
        /// 40 and a space width of 4 give (99 - 40) / 8 = 7.375, so 7 spaces per side. A part wider
        /// than its share gives a negative count, and the text is then returned unpadded as long as
        /// its length plus the count stays non-negative.
        /// </summary>
        private string Calculate(ref string CaptionColor,
                                 float SizeColor,
                                 float ColWidth)
        {
            try
            {
                Graphics graphics = CreateGraphics();
                float m_ColorWidth = graphics.MeasureString(CaptionColor, Label1.Font).Width;
                graphics.Dispose();
                int m_ColCount = Convert.ToInt32((SizeColor*ColWidth - m_ColorWidth)/(2*m_SpaceWidth));
                string m_CaptionColor;
                m_CaptionColor = CaptionColor.PadLeft(CaptionColor.Length + m_ColCount).PadRight(CaptionColor.Length +
                                                                                                 m_ColCount + m_ColCount);
                return m_CaptionColor;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Each of the three caption parts gets 0.33 of TotalWidth. The concatenated padded parts
        /// are meant to line up under the corresponding regions of the bar.
        /// </summary>
        private string CalculateDescription(float TotalWidth)
        {
            try
            {
                if (m_DescriptionWidth != 0)
                {
                    return Calculate(ref m_CaptionColor1, Convert.ToSingle(0.33), TotalWidth) +
                           Calculate(ref m_CaptionColor2, Convert.ToSingle(0.33), TotalWidth) +
                           Calculate(ref m_CaptionColor3, Convert.ToSingle(0.33), TotalWidth);
                }
                return m_Description;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return m_Description;
        }

        /// <summary>
        /// Paints the caption column. It fills the row background, grey when the control is
        /// disabled, then fills the caption cell and draws the caption text aligned to the left. A
        /// false return, which happens only on an exception, makes RadioView_DrawItem skip both
        /// value columns.
        /// </summary>
        private bool DrawCaption(
            DrawItemEventArgs e)
        {
            try
            {
                Rectangle m_BarBoundsR = new Rectangle();

                // The caption cache starts at "--". The first paint copies the item text into it,
                // so the comparison below rewrites the item only on a real change.
                if (CurrentText_DrawCaption == "--")
                {
                    CurrentText_DrawCaption = RadioView.Items[e.Index].Text;
                }

                // When the caption changes, the cache is updated and the item text is set to 100
                // spaces and then back to the new caption.
                if (CurrentText_DrawCaption != RadioView.Items[e.Index].Text)
                {
                    CurrentText_DrawCaption = RadioView.Items[e.Index].Text;
                    RadioView.Items[e.Index].Text = string.Empty.PadLeft(100);
                    RadioView.Items[e.Index].Text = CurrentText_DrawCaption;
                }

                // Fills the local bounds with Y 0, the control's height and column 0's width. The
                // caption text is placed from these values.
                BoundsDefinition(ref m_BarBoundsR, 0);
                m_CaptionStringFormat.Alignment = StringAlignment.Near;

                if (Rect1_DrawCaption.IsEmpty)
                {
                    Rect1_DrawCaption = new RectangleF(0, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height);
                }
                if (!Enabled)
                {
                    e.Graphics.FillRectangle(SystemBrushes.ControlLight, Rect1_DrawCaption);
                }
                else
                {
                    e.Graphics.FillRectangle(SystemBrushes.Window, Rect1_DrawCaption);
                }

                if (Rect_DrawCaption.IsEmpty)
                {
                    Rect_DrawCaption = new RectangleF(0, m_BarBoundsR.Y, m_BarBoundsR.Width, m_BarBoundsR.Height);
                }
                e.Graphics.FillRectangle(SystemBrushes.Control, Rect_DrawCaption);
                // When positioning is relative, the text is centered vertically: Y = cell Y +
                // (cell height - text height) / 2. Otherwise it starts a quarter of the cell
                // height down.
                if (CaptionRelativePosition)
                {
                    RectF_DrawCaption =
                        new RectangleF(0, m_BarBoundsR.Y + (m_BarBoundsR.Height - m_Graphics.MeasureString(CurrentText_DrawCaption, Font).Height)/2,
                                       m_BarBoundsR.Width, m_BarBoundsR.Height);
                }
                else
                {
                    RectF_DrawCaption = new RectangleF(0, Convert.ToSingle(m_BarBoundsR.Y + m_BarBoundsR.Height/4),
                                                       m_BarBoundsR.Width, m_BarBoundsR.Height);
                }
                e.Graphics.DrawString(CurrentText_DrawCaption, Font, SystemBrushes.WindowText, RectF_DrawCaption,
                                      m_CaptionStringFormat);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }


        /// <summary>
        /// Parses m_DrawText into m_CurrentValue according to the bar type, then normalizes it and
        /// sets m_BadResults. An empty cell, "--" or an unparsable number returns false, and the
        /// caller then ends the whole paint. EthARA accepts decimals, while the default branch's
        /// Int32.Parse rejects text such as "12.5".
        /// </summary>
        private bool NormalizeValues(DrawItemEventArgs e,
                                     ref Rectangle BoundsRectangle)
        {
            try
            {
                switch (m_DrawText)
                {
                    case "--":
                    case "":
                        m_CaptionStringFormat.Alignment = StringAlignment.Center;
                        m_CurrentValue = 0;
                        return false;
                    default:
                        switch (m_BarType)
                        {
                            case eBar.EthARA:
                                m_CurrentValue = Double.Parse(m_DrawText);
                                break;
                            case eBar.TDMAMA:
                                m_CurrentValue = CalculateAMAPercents(m_DrawText);
                                break;
                            default:
                                //radio ara
                                m_CurrentValue = Int32.Parse(m_DrawText);
                                break;
                        }
                        m_BadResults = !Normalize(m_ExpectedValues, ref m_CurrentValue);
                        break;
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Fills BoundsR in place with Y 0, the control's height and the width of column Index.
        /// Callers use the width and height.
        /// </summary>
        private bool BoundsDefinition(ref Rectangle BoundsR,
                                      int Index)
        {
            try
            {
                BoundsR.X = 0;
                BoundsR.Y = 0;
                BoundsR.Height = Bounds.Height;
                if (Index > 0)
                {
                    BoundsR.Width = RadioView.Columns[Index].Width;
                }
                else
                {
                    BoundsR.Width = RadioView.Columns[Index].Width;
                }
                for (int i = 1; i <= Index - 1; i++)
                {
                    BoundsR.X += RadioView.Columns[i - 1].Width;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Draws the filled part of the bar for value column i, which is list column i + 1. It
        /// leaves m_BarR holding the bar outline and m_BarBoundsR holding the filled rectangle for
        /// the steps that follow. A negative m_CurrentValue draws nothing and leaves m_BarR as the
        /// whole cell.
        /// </summary>
        private bool DrawBar(DrawItemEventArgs e, int i)
        {
            try
            {
                BoundsDefinition(ref m_BarBoundsR, i + 1);
                if (m_CurrentValue >= 0)
                {
                    // The bar width is BarSizeW percent of the column, centered by half the
                    // leftover space. For example, 95% of 306 is 290.7, which rounds to 291, and X
                    // moves right by (306 - 291) / 2 = 7.
                    m_BarR.Width = Convert.ToInt32((m_BarSizeW/100)*m_BarBoundsR.Width);
                    m_BarR.X += Convert.ToInt32((m_BarBoundsR.Width - m_BarR.Width)/2);
                    if (CaptionRelativePosition)
                    {
                        // With relative positioning the bar is centered vertically. For example, a
                        // cell height of 27 and a BarSize of 33.3 give Y = 27 × 66.7 / 200 ≈ 9,
                        // and a height of (27 - 1) × 0.333 ≈ 8.66, which rounds to 9.
                        m_BarR.Y = Convert.ToInt32(m_BarBoundsR.Height*(100.0 - m_BarSize)/200.0);
                    }
                    else
                    {
                        m_BarR.Y = Convert.ToInt32(m_BarBoundsR.Y + m_BarSize*m_BarBoundsR.Height/100.0 + 1);
                    }
                    m_BarR.Height = Convert.ToInt32((m_BarBoundsR.Height - 1)*m_BarSize/100.0);
                    m_BarBoundsR = m_BarR;
                    switch (m_BarType)
                    {
                        case eBar.EthARA:
                            // No Ethernet scale is known yet. The filled width is set to 0 and
                            // false is returned, which the caller only traces before it continues
                            // drawing the border and text.
                            if (m_ethernetDataArr[i].Max <= 0)
                            {
                                m_BarBoundsR = m_BarR;
                                m_BarBoundsR.Width = 0;
                                return false;
                            }
                            // The filled width is the share of Max, capped at the full bar. For
                            // example, a current value of 5 with a Max of 10 on a 291-pixel bar
                            // gives 145.5, which converts to 146.
                            m_BarBoundsR.Width =
                                Convert.ToInt32(Math.Round(m_BarR.Width*Math.Min(1.0, (m_CurrentValue/m_ethernetDataArr[i].Max))
                                                           , 2));
                            m_BarBoundsR.X += 1;
                            break;
                        case eBar.TDMAMA:
                            // For TDMAMA the fill keeps the full bar width. The marker icon placed
                            // by DrawString shows the value instead.
                            m_BarBoundsR.X += 1;
                            break;
                        default:
                            // radio ara
                            m_BarBoundsR.Width = Convert.ToInt32(m_BarR.Width*Math.Round((m_CurrentValue/100.0), 2));
                            m_BarBoundsR.X += 1;

                            break;
                    }


                    if (m_BarBoundsR.Width > 0)
                    {
                        if (m_BarBoundsR.Width != OldW || m_FillBrushLQ[i] == null)
                        {
                            switch (m_Style)
                            {
                                case eStyle.MultipleColor:
                                    // The brush spans the whole bar outline m_BarR rather than the
                                    // filled part, so each color stays at a fixed position and a
                                    // half-filled bar shows only the start of the gradient. The
                                    // two end colors here are replaced by the InterpolationColors
                                    // set next.
                                    m_FillBrushLQ[i] = new LinearGradientBrush(m_BarR,
                                                                               Color.Transparent, m_FirstColor,
                                                                               LinearGradientMode.Horizontal);

                                    m_FillBrushLQ[i].InterpolationColors = m_BlendColors;
                                    break;
                                case eStyle.SingleColor:
                                    m_FillBrushLQ[i] = new LinearGradientBrush(m_BarR,
                                                                               m_BlendColor1, m_BlendColor2,
                                                                               LinearGradientMode.Horizontal);
                                    break;
                            }
                            OldW = m_BarBoundsR.Width;
                        }


                        e.Graphics.FillRectangle(m_FillBrushLQ[i], m_BarBoundsR);
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Draws the localized evaluating message, centered horizontally in the cell. With relative
        /// positioning it is bottom-aligned using the measured height of "Evaluating..."; otherwise
        /// it starts a quarter of the cell height down.
        /// </summary>
        private bool DrawEvaluation(
            DrawItemEventArgs e,
            ref Rectangle BoundsRectangle)
        {
            try
            {
                m_CaptionStringFormat.Alignment = StringAlignment.Center;
                RectangleF m_EvaluationRF = new RectangleF();
                if (m_CaptionRelative)
                {
               
                    m_EvaluationRF = new RectangleF(BoundsRectangle.Left,
                                                    BoundsRectangle.Y + BoundsRectangle.Height - m_Graphics.MeasureString("Evaluating...", Font).Height,
                                                    BoundsRectangle.Width, BoundsRectangle.Height);
                    e.Graphics.DrawString(GlobalResource.LinkQualityCtrlMsg_Evaluating, Font, SystemBrushes.WindowText,
                                          m_EvaluationRF, m_CaptionStringFormat);
                }
                else
                {
                    m_EvaluationRF = new RectangleF(BoundsRectangle.Left,
                                                    Convert.ToInt32(BoundsRectangle.Y + BoundsRectangle.Height/4),
                                                    BoundsRectangle.Width, BoundsRectangle.Height);
                    e.Graphics.DrawString(GlobalResource.LinkQualityCtrlMsg_Evaluating, Font, SystemBrushes.WindowText,
                                          m_EvaluationRF, m_CaptionStringFormat);
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Draws the overlays that depend on the bar type after the bar and border are in place. It
        /// reads m_BarR as DrawBar and DrawBorderAndBackRectangle left it. BoundsRectangle is
        /// shifted temporarily for text placement and restored before the method returns.
        /// </summary>
        private bool DrawString(DrawItemEventArgs e,
                                ref Rectangle BoundsRectangle, int i)
        {
            try
            {
                m_CaptionStringFormat.Alignment = StringAlignment.Center;
                switch (m_BarType)
                {
                    case eBar.TDMARA:

                        // TDMARA draws no value text. It draws a tick pair at the top and bottom
                        // of the row for each time unit, with that unit's label above the bar's
                        // lower edge.
                        for (int i1 = 0; i1 <= m_InsideText.GetLength(0) - 1; i1++)
                        {
                            int xPoint = Convert.ToInt32(m_BarR.Left + m_BarR.Width*(Math.Log10(m_InsideValues[i1])/9 + 0.1));
                            SizeF m_InSizeF = m_Graphics.MeasureString(m_InsideText[i1], SmallFont);
                            e.Graphics.DrawLine(m_WindowTextPen, xPoint, 1, xPoint, 2);
                            e.Graphics.DrawLine(m_WindowTextPen, xPoint, ImageSize.Height - 4, xPoint,
                                                ImageSize.Height - 3);
                            int corectH = 0;
                            // The last label is moved 2 pixels right and the second-to-last 2
                            // pixels left.
                            if (i1 == (m_InsideText.GetLength(0) - 1))
                            {
                                corectH = 2;
                            }
                            else if (i1 == (m_InsideText.GetLength(0) - 2))
                            {
                                corectH = -2;
                            }
                            e.Graphics.DrawString(m_InsideText[i1], SmallFont, m_BlackBrush,
                                                  xPoint - m_InSizeF.Width/2 + corectH,
                                                  m_BarR.Height - m_InSizeF.Height - 2);
                        }
                        break;
                    case eBar.TDMAMA:
                        m_CaptionStringFormat.Alignment = StringAlignment.Center;
                        // The marker is drawn at m_CurrentValue percent of the bar width, offset 7
                        // pixels to the left. For example, 55 on a 291-pixel bar puts it at Left +
                        // 160 - 7.
                        e.Graphics.DrawIcon(myIcon,
                                            Convert.ToInt32(m_BarR.Left + m_CurrentValue/100*m_BarR.Width - 7),
                                            BoundsRectangle.Y + 6);
                        BoundsRectangle.Y -= 2;
                        e.Graphics.DrawString(m_DrawText, BigFont, m_textBrush, BoundsRectangle, m_CaptionStringFormat);
                        BoundsRectangle.Y += 2;
                        break;
                    case eBar.EthARA:
                        // Only the side recorded by EthUpdatedData as limited capacity gets the
                        // throughput marker at VS_ACCESS_LIMIT / Max of the bar width, minus 3
                        // pixels.
                        if (m_LowCapacityIndex == i)
                        {
                            e.Graphics.DrawIcon(Resources.thr_put_indicator,
                                                Convert.ToInt32(m_BarR.Left + m_BarR.Width * Math.Min(1.0, (VS_ACCESS_LIMIT/m_ethernetDataArr[i].Max)) -3),
                                                BoundsRectangle.Y + 7);
                        }
                        BoundsRectangle.Y -= 2;
                        e.Graphics.DrawString(m_DrawText, Label2.Font, m_textBrush, BoundsRectangle,
                                              m_CaptionStringFormat);
                        BoundsRectangle.Y += 2;
                        break;
                    default:
                        if (m_Style == eStyle.SingleColor)
                        {
                            RectangleF m_NewBoundsRectangle = BoundsRectangle;
                            m_NewBoundsRectangle.Y -= 2;
                            e.Graphics.DrawString(m_DrawText, Label2.Font, m_textBrush, m_NewBoundsRectangle,
                                                  m_CaptionStringFormat);
                        }
                        else
                        {
                            m_CaptionStringFormat.Alignment = StringAlignment.Near;
                            // The multi-color default style places the icon at the value's
                            // position across the full cell rather than across the bar. The
                            // description text is drawn 3 pixels lower and then the offset is
                            // undone.
                            e.Graphics.DrawIcon(myIcon, Convert.ToInt32(BoundsRectangle.Left + m_CurrentValue/100*
                                                                        BoundsRectangle.Width - 7),
                                                BoundsRectangle.Y + 8);
                            BoundsRectangle.Y += 3;
                            e.Graphics.DrawString(CalculateDescription(BoundsRectangle.Width), Label1.Font, m_textBrush,
                                                  BoundsRectangle, m_CaptionStringFormat);
                            BoundsRectangle.Y -= 3;
                        }
                        break;
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Draws the bar outline and the unfilled background, and for Ethernet also the min and max
        /// labels. It modifies m_BarR in place, which shifts what DrawLines and DrawString see
        /// afterwards. It reads m_BarBoundsR.Width to know where the fill ends.
        /// </summary>
        private bool DrawBorderAndBackRectangle(DrawItemEventArgs e, int i)
        {
            try
            {
                if (m_LimitBorder)
                {
                    // The outline is raised 1 pixel and made 2 pixels shorter. The background then
                    // fills from the end of the fill to the outline's end, or the whole interior
                    // when the value is 0 or less.
                    m_BarR.Y -= 1;
                    m_BarR.Height -= 2;
                    Rectangle m_NewRect = m_BarR;
                    m_NewRect.X += 1;
                    m_NewRect.Width -= 1;
                    e.Graphics.DrawRectangle(m_LimitColorPen, m_NewRect);
                    Rectangle m_BackRect = m_BarR;
                    m_BackRect.Width -= m_BarBoundsR.Width;
                    if (m_CurrentValue <= 0)
                    {
                        m_BackRect = m_BarR;
                        m_BackRect.X += 2;
                        m_BackRect.Y += 1;
                        m_BackRect.Height -= 1;
                        m_BackRect.Width -= 2;
                    }
                    else
                    {
                        m_BackRect.X += m_BarBoundsR.Width;
                        m_BackRect.Y += 1;
                        m_BackRect.Height -= 1;
                    }
                    e.Graphics.FillRectangle(m_BarBackColorBrush, m_BackRect);
                }
                // The sub-limit outline covers SubLimit percent of the bar. For example, a bar of
                // 291 at 80% gives 232.8, which rounds to 233 and is then reduced by 1 to 232. It
                // is drawn only when the bar's Y is positive.
                if ((m_SubLimit > 0 & m_BarR.Y > 0))
                {
                    m_BarR.Width = Convert.ToInt32(m_BarR.Width*m_SubLimit/100.0);
                    m_BarR.Width -= 1;
                    m_BarR.X += 1;
                    e.Graphics.DrawRectangle(m_LimitColorPen, m_BarR);
                    Rectangle m_BackRect = m_BarR;
                    m_BackRect.Width -= m_BarBoundsR.Width;
                    if (m_CurrentValue <= 0)
                    {
                        m_BackRect = m_BarR;
                        m_BackRect.X += 1;
                        m_BackRect.Y += 1;
                        m_BackRect.Height -= 1;
                        m_BackRect.Width -= 1;
                    }
                    else
                    {
                        m_BackRect.X += m_BarBoundsR.Width;
                        m_BackRect.Y += 1;
                        m_BackRect.Height -= 1;
                    }
                    e.Graphics.FillRectangle(m_BarBackColorBrush, m_BackRect);
                }
                // The min label is drawn at the bar's left edge and the max label is right-aligned
                // to the bar's right edge. Each is skipped while its value is still the unknown
                // marker -1.
                if (m_BarType == eBar.EthARA)
                {
                    string m_MaxStr = Dbl2RoundStr(m_ethernetDataArr[i].Max);
                    int xBarLeft = m_BarR.Left;
                    if (m_h == 0)
                    {
                        m_h =
                            Convert.ToInt32(m_BarR.Y +
                                            (m_BarR.Height -
                                             m_Graphics.MeasureString(Convert.ToString(m_ethernetDataArr[i].Max), SmallFont).
                                                 Height)/2 + 1);
                    }
                    if (m_ethernetDataArr[i].Min != -1)
                    {
                        m_CaptionStringFormat.Alignment = StringAlignment.Near;

                        e.Graphics.DrawString(Dbl2RoundStr(m_ethernetDataArr[i].Min),
                                              SmallFont, m_BlackBrush, xBarLeft + 1,
                                              m_h, StringFormat.GenericDefault);
                    }
                    if (m_ethernetDataArr[i].Max != -1)
                    {
                        m_CaptionStringFormat.Alignment = StringAlignment.Near;

                        int m_MaxW = Convert.ToInt32(m_Graphics.MeasureString(m_MaxStr, SmallFont).Width);
                        e.Graphics.DrawString(m_MaxStr,
                                              SmallFont, Brushes.Black, xBarLeft + m_BarR.Width - m_MaxW, m_h);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Rounds to one decimal. EthUpdatedData compares Min and Max at this precision so that
        /// small rate jitter does not trigger repaints.
        /// </summary>
        private double Dbl2Round(double dbl)
        {
            try
            {
                return Math.Round(dbl, 1);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// The "0.#" format drops a trailing zero. For example, 10.0 gives "10" and 2.46 gives
        /// "2.5", using the current culture's decimal separator.
        /// </summary>
        private string Dbl2RoundStr(double dbl)
        {
            try
            {
                return string.Format("{0:0.#}", Math.Round(dbl, 1));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return null;
        }


        /// <summary>
        /// Draws small tick pairs at the inner Ethernet rate steps, skipping the first and last
        /// entries. It runs for every bar type except TDMARA whenever the side has a positive Max
        /// and a non-empty rate list.
        /// </summary>
        private bool DrawLines(DrawItemEventArgs e,
                               ref Rectangle BoundsRectangle, int i)
        {
            try
            {
                if (m_BarType != eBar.TDMARA)
                {
                    if (m_ethernetDataArr[i].Max > 0 && m_ethernetDataArr[i].Rates != null && m_ethernetDataArr[i].Rates.Count > 0)
                    {
                        int xPoint = 0;
                        for (int i1 = 1; i1 <= m_ethernetDataArr[i].Rates.Count - 2; i1++)
                        {
                            // Rates are expected in ascending order. The first rate at or above
                            // Max ends the loop, so no tick lands at or past the bar's right end.
                            if (m_ethernetDataArr[i].Rates[i1] >= m_ethernetDataArr[i].Max)
                            {
                                break;
                            }
                            // The offset is BarSizeW percent of the full column width times rate /
                            // Max. For example, 0.95 × 0.5 × 306 = 145.35, which converts to 145
                            // pixels from the bar's left edge.
                            xPoint = Convert.ToInt32(m_BarR.Left +
                                                     Convert.ToInt32(
                                                         Math.Round(
                                                             ((m_BarSizeW/100)*
                                                              (m_ethernetDataArr[i].Rates[i1]/m_ethernetDataArr[i].Max))*
                                                             BoundsRectangle.Width, 2)));

                            e.Graphics.DrawLine(m_WindowTextPen, xPoint, m_BarR.Y, xPoint, m_BarR.Y + 1);
                            e.Graphics.DrawLine(m_WindowTextPen, xPoint, ImageSize.Height - 3, xPoint,
                                                ImageSize.Height - 2);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return false;
        }

        #endregion

        #region Draw Members

        /// <summary>
        /// Owner-draw handler for the single row. It draws the caption, then for value columns 0
        /// and 1 sets the cell rectangle and text, normalizes the value, and either shows the
        /// evaluating message or runs DrawBar, DrawBorderAndBackRectangle, DrawLines and DrawString
        /// in that order. Each step reads fields left by the one before it. A failing step is
        /// traced and the later steps still run.
        /// </summary>
        private void RadioView_DrawItem(
            object sender,
            DrawItemEventArgs e)
        {
            Rectangle BoundsRectangle = new Rectangle();
            // The bad-result flag is reset for each paint. NormalizeValues sets it again for each
            // column.
            m_BadResults = false;
            SuspendLayout();
            e.DrawBackground();
            e.Graphics.SmoothingMode = SmoothingMode.HighSpeed;

            if (!DrawCaption(e))
                return;
            try
            {
                for (int i = 0; i <= 1; i++)
                {
                    // X accumulates the preceding columns' widths. For example, the first pass
                    // gives X = caption width, and the second gives caption width + local width.
                    BoundsRectangle.X += RadioView.Columns[i].Width;
                    BoundsRectangle.Width = RadioView.Columns[i + 1].Width;

                    m_BarR = BoundsRectangle;

                    m_DrawText = RadioView.Items[e.Index].SubItems[i + 1].Text;

                    // An empty, "--" or unparsable cell returns from the whole handler. A blank
                    // local value therefore also prevents the remote column from being drawn on
                    // that paint.
                    if (!NormalizeValues(e, ref BoundsRectangle))
                    {
                        return;
                    }

                    if (m_BarR.Width > 0)
                    {
                        if (m_BadResults)
                        {
                            if (DrawEvaluation(e, ref BoundsRectangle))
                            { }
                        }
                        else
                        {
                            if (!DrawBar(e, i))
                            {
                                Trace.WriteLine("DrawBar");
                            }
                            if (!DrawBorderAndBackRectangle(e, i))
                            {
                                Trace.WriteLine("DrawBorderAndBackRectangle");
                            }
                            if (!DrawLines(e, ref BoundsRectangle, i))
                            {
                                Trace.WriteLine("DrawLines");
                            }
                            if (!DrawString(e, ref BoundsRectangle, i))
                            {
                                Trace.WriteLine("DrawString");
                            }
                        }
                    }
                }

             RadioView.UpdateItem(e.Index);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                ResumeLayout();
            }
        }

        /// <summary>
        /// Turns the cell text into a bar percentage. The last two characters give the exponent PS,
        /// and three characters give the mantissa, taken from the start or from index 2 when the
        /// text contains "&lt;". The value -11 × log10(mantissa × 10^PS) is clamped to 10–100. For
        /// example, "1.0E-5" gives PS -5 and a value of 1e-5, so the result is 55. Non-positive
        /// values give 10, and a parse failure is logged and gives 0.
        /// </summary>
        private double CalculateAMAPercents(string p_value)
        {
            try
            {
                int PS = Convert.ToInt32(p_value.Substring(p_value.Length - 2, 2));
                double DV;
                if (p_value.Contains("<"))
                {
                    DV = double.Parse(p_value.Substring(2, 3)) * Math.Pow(10, PS);
                }
                else
                {
                    DV = double.Parse(p_value.Substring(0, 3)) * Math.Pow(10, PS);
                }


                if (DV > 0)
                {
                    DV = Math.Max(Math.Min(-11 * Math.Log10(DV), 100), 10);
                }
                else
                {
                    DV = 10;
                }
                return DV;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        #endregion

        #region Ethernet Stuff

        /// <summary>
        /// Resets both sides' Min and Max to -1, the marker that the drawing code treats as an
        /// unknown scale.
        /// </summary>
        private void InitEthernetData()
        {
            m_ethernetDataArr[0] = new SEthernetData();
            m_ethernetDataArr[0].Min = -1;
            m_ethernetDataArr[0].Max = -1;

            m_ethernetDataArr[1] = new SEthernetData();
            m_ethernetDataArr[1].Min = -1;
            m_ethernetDataArr[1].Max = -1;
        }

        /// <summary>
        /// Convenience overload that passes no low-capacity flag and does not force a redraw.
        /// </summary>
        public void EthUpdatedData(GlobalConsts.eCommunityType Community, double Min,
                                   double Max, double Current, List<double> Rates)
        {
            EthUpdatedData(Community, Min, Max, Current, Rates, false, false);
        }

        /// <summary>
        /// Stores a new Ethernet reading for one side and requests a repaint only when something
        /// visible changed or p_forceRedraw is set. The side's cell text becomes Current rounded to
        /// one decimal. A non-null Rates list replaces the side's scale and refreshes Min and Max
        /// from its first and last entries. Community values other than eLocal and eRemote update
        /// no text but still apply rate data to index 0.
        /// </summary>
        public void EthUpdatedData(GlobalConsts.eCommunityType Community, double Min,
                                   double Max, double Current, List<double> Rates, bool p_isAccess, bool p_forceRedraw)
        {
            if (m_MonitorEnabled)
            {
                try
                {
                    bool m_needToReDraw = false;
                    int m_index = 0;
                    switch (Community)
                    {
                        case GlobalConsts.eCommunityType.eLocal:
                            {
                                m_index = 0;
                                if (RadioView.Items[0].SubItems[1].Text != Dbl2RoundStr(Current))
                                {
                                    RadioView.Items[0].SubItems[1].Text = Dbl2RoundStr(Current);
                                    m_needToReDraw = true;
                                }
                            }
                            break;
                        case GlobalConsts.eCommunityType.eRemote:
                            {
                                m_index = 1;
                                if (RadioView.Items[0].SubItems[2].Text != Dbl2RoundStr(Current))
                                {
                                    RadioView.Items[0].SubItems[2].Text = Dbl2RoundStr(Current);
                                    m_needToReDraw = true;
                                }
                            }
                            break;
                    }

                    // The low-capacity marker moves to this side. Passing false does not clear it;
                    // only Clear resets it to -1.
                    if (p_isAccess)//limited capacity
                    {
                        m_LowCapacityIndex = m_index;
                    }


                    if (Rates != null)
                    {
                        // The caller's list itself is kept, not a copy, so later changes to it
                        // appear in the next paint's ticks.
                        m_ethernetDataArr[m_index].Rates = Rates;

                        if (m_ethernetDataArr[m_index].Rates.Count > 0)
                        {
                            if (m_ethernetDataArr[m_index].Max != Dbl2Round(m_ethernetDataArr[m_index].Rates[m_ethernetDataArr[m_index].Rates.Count - 1]))
                            {
                                m_ethernetDataArr[m_index].Max = Dbl2Round(m_ethernetDataArr[m_index].Rates[m_ethernetDataArr[m_index].Rates.Count - 1]);
                                m_needToReDraw = true;
                            }
                            if (m_ethernetDataArr[m_index].Min != Dbl2Round(m_ethernetDataArr[m_index].Rates[0]))
                            {
                                m_ethernetDataArr[m_index].Min = Dbl2Round(m_ethernetDataArr[m_index].Rates[0]);
                                m_needToReDraw = true;
                            }
                        }
                    }
                    if (m_needToReDraw || p_forceRedraw)
                    {
                        // UpdateItem asks the list view to refresh row 0. A forced update also
                        // calls RedrawItems on that row.
                        RadioView.UpdateItem(0);
                        if (p_forceRedraw)
                        {
                            RadioView.RedrawItems(0, 0, false);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }
        #endregion

        /// <summary>
        /// Stores the raw text for one side as it is. Parsing happens at paint time according to
        /// the bar type, as a TDMAMA expression or an integer. A repaint is requested only when the
        /// text changed, and repeated identical data is just traced.
        /// </summary>
        public void TDMUpdatedData(GlobalConsts.eCommunityType Community, string p_value)
        {
            try
            {
                if (m_MonitorEnabled)
                {
                    bool m_needToReDraw = false;

                    switch (Community)
                    {
                        case GlobalConsts.eCommunityType.eLocal:
                            {
                                if ((RadioView.Items[0].SubItems[1].Text == "") ||
                                    (RadioView.Items[0].SubItems[1].Text != p_value) )
                                {      
                                    RadioView.Items[0].SubItems[1].Text = p_value;
                                    m_needToReDraw = true;
                                }
                            }
                            break;
                        case GlobalConsts.eCommunityType.eRemote:
                            {
                                if ((RadioView.Items[0].SubItems[2].Text == "") ||
                                    (RadioView.Items[0].SubItems[2].Text != p_value))
                                {      
                                    RadioView.Items[0].SubItems[2].Text = p_value;
                                    m_needToReDraw = true;
                                }
                            }
                            break;
                    }

                    if (m_needToReDraw)
                    {
                        RadioView.UpdateItem(0);
                    }
                    else
                    {
                        Trace.WriteLine("TDMUpdatedData called with same Data");
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes a trace message only. The community argument is not used.
        /// </summary>
        public void Started(GlobalConsts.eCommunityType Community)
        {
            Trace.WriteLine("Started");
        }

        /// <summary>
        /// Writes a trace message only. The community argument is not used.
        /// </summary>
        public void Stopped(GlobalConsts.eCommunityType Community)
        {
            Trace.WriteLine("Stopped");
        }
    }
}
