/*
 * Shows a horizontal gradient bar with a marker icon at the current value's position on a 0 to
 * TX_MAX_VALUE scale, an optional second marker for a desired value, and a centered "a/b" split
 * label. Callers feed values through AtddUpdatedData, which stores them and asks the single
 * owner-drawn list item to redraw. The redraw runs lstRxRatio_DrawItem, which reads the stored
 * fields. Toggling MonitorEnabled resets both values to -1 through Clear, and the draw handler
 * then shows only the background until a new positive value arrives.
 */
using System;
using WmuxCommonCS;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace BraveRo
{
    public partial class ctlTxRatioMonitor : System.Windows.Forms.UserControl
    {
        private const int ICON_CENTER_OFFSET = 4;
        private Graphics m_Graphics;
        private Icon m_icon;
        private Icon m_desiredIcon;
        private bool m_MonitorEnabled = false;

        private Color m_LimitColor = Color.ForestGreen;
        private Pen m_LimitColorPen;
        private Brush m_textBrush;
        private double m_value = 0;
        private double m_desiredValue = 0;
        private bool m_drawDesired = false;
        private string m_labelValue = String.Empty;

        private readonly string MIN_SCALE;
        private readonly string MAX_SCALE;
        private readonly int TX_MAX_VALUE;

        public ctlTxRatioMonitor()
        {
            InitializeComponent();

            m_icon = BraveRo.Properties.Resources.quality_indicator_small;
            m_desiredIcon = BraveRo.Properties.Resources.thr_put_indicator;
            // Kept for the control's lifetime and used only to measure the scale strings in the
            // draw handler.
            m_Graphics = this.CreateGraphics();
            m_LimitColorPen = new Pen(m_LimitColor, 1);
            m_textBrush = new SolidBrush(lstTxRatio.ForeColor);

            MIN_SCALE = "0";
            MAX_SCALE = "100";
            TX_MAX_VALUE = 1000;

            this.BorderStyle = lstTxRatio.BorderStyle;
            // Double-buffered user painting, with a repaint on resize, so the bar is redrawn
            // instead of left stretched.
            this.SetStyle(ControlStyles.UserPaint |
                          ControlStyles.AllPaintingInWmPaint |
                          ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.UpdateStyles();

        }

        /// <summary>
        /// Splits the 0..1000 value into two percentages with one decimal place. For example,
        /// m_value 600 gives 60.0 and (1000-600)/10 = 40.0, so the label is "60.0/40.0". The result
        /// is cached in m_labelValue, so LabelValue reports the last drawn label.
        /// </summary>
        private String UpdateLabelValue()
        {
            float rxLabel = Convert.ToSingle(Math.Round((float)m_value / 10f, 1));
            float txLabel = Convert.ToSingle(Math.Round((float)(TX_MAX_VALUE - m_value) / 10f, 1));

            m_labelValue = rxLabel.ToString("F1") + "/" + txLabel.ToString("F1");
            return m_labelValue;
        }

        private void lstRxRatio_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
        {
            this.SuspendLayout();
            e.DrawBackground();
            Rectangle rect = new Rectangle();

            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;

            // Clear sets the value to -1, and zero also counts as no data, so only the background
            // is painted.
            if (m_value <= 0)
            {
                //no actual data to display
                this.ResumeLayout();
                return;
            }

            try
            {
                // With the designer sizes (column 467, height 25), the bar is the lower half: Y
                // 12, height 12. Its width becomes 444 (95%), then X = (467-444)/4 = 5, and the
                // final width is 467-2*5 = 457, so the bar is inset 5 pixels on each side.
                rect.X = 0;
                rect.Y = 0;
                rect.Y += lstTxRatio.Height / 2;
                rect.Height = lstTxRatio.Height / 2;
                rect.Width = lstTxRatio.Columns[0].Width;
                rect.Width = Convert.ToInt32(.95d * rect.Width);
                rect.X += (lstTxRatio.Columns[0].Width - rect.Width) / 4;
                rect.Width = lstTxRatio.Columns[0].Width - rect.X * 2;

                e.Graphics.FillRectangle(new LinearGradientBrush(rect, Color.LightGreen, Color.Green, LinearGradientMode.Horizontal), rect);
                // Shrinks the rectangle by one pixel so the 1-pixel outline lands inside the
                // filled area, then restores it for the icon and text positions.
                rect.Height -= 1;
                rect.Width -= 1;
                e.Graphics.DrawRectangle(m_LimitColorPen, rect);
                rect.Height += 1;
                rect.Width += 1;

                if (m_drawDesired)
                {
                    e.Graphics.DrawIcon(m_desiredIcon, Convert.ToInt32(rect.Left + (m_desiredValue / TX_MAX_VALUE) * rect.Width - ICON_CENTER_OFFSET), rect.Y - 5);
                }

                // The icon's left edge is the value's fraction of the bar width minus
                // ICON_CENTER_OFFSET, raised 5 pixels above the bar. For example, 500 gives 5 +
                // 0.5*457 - 4 = 229.5, which rounds to 230.
                e.Graphics.DrawIcon(m_icon, Convert.ToInt32(rect.Left + (m_value / TX_MAX_VALUE) * rect.Width - ICON_CENTER_OFFSET), rect.Y - 5);

                //Range: 0 - 100 Text
                StringFormat sf = new StringFormat();
                sf.Alignment = StringAlignment.Center;
                // The label is centered in the middle half of the control's width, within its
                // upper half.
                RectangleF labelRect = new RectangleF(
                                        new PointF(lstTxRatio.Width / 4, -1),
                                        new SizeF(lstTxRatio.Width / 2, lstTxRatio.Height / 2));
                string label = UpdateLabelValue();
                e.Graphics.DrawString(label, new Font("Tahoma", 9), m_textBrush, labelRect, sf);

                // Centers the small scale text vertically within the bar. The "100" is placed so
                // its measured width ends at the bar's right edge.
                int i = Convert.ToInt32(rect.Y + (rect.Height - m_Graphics.MeasureString(MIN_SCALE, new Font("Tahoma", 6.75f)).Height) / 2 + 1);
                e.Graphics.DrawString(MIN_SCALE, new Font("Tahoma", 6.75f), Brushes.Black, rect.Left + 1, i, StringFormat.GenericDefault);
                int j = Convert.ToInt32(m_Graphics.MeasureString(MAX_SCALE, new Font("Tahoma", 6.75f)).Width);
                e.Graphics.DrawString(MAX_SCALE, new Font("Tahoma", 6.75f), Brushes.Black, rect.Left + rect.Width - j, i);

                lstTxRatio.UpdateItem(e.Index);
            }
            catch (Exception ex)
            {
                // Drawing errors are logged and not rethrown, and the finally block still resumes
                // layout.
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// Does nothing while the monitor is disabled. A desired value of -1 hides the second
        /// marker. A redraw is requested only when a stored value actually changed.
        /// </summary>
        public void AtddUpdatedData(double p_value, double p_desiredValue)
        {
            if (m_MonitorEnabled)
            {
                try
                {
                    bool changed = false;
                    if (p_value != m_value)
                    {
                        changed = true;
                        m_value = p_value;
                    }

                    if (p_desiredValue != -1d)
                    {
                        if (p_desiredValue != m_desiredValue)
                        {
                            changed = true;
                            m_desiredValue = p_desiredValue;
                        }
                        m_drawDesired = true;
                    }
                    else
                    {
                        m_drawDesired = false;
                    }

                    if (!changed)
                    {
                        return;
                    }

                    if (changed)
                    {
                        // Redrawing item 0 raises DrawItem, which paints the bar from the updated
                        // fields.
                        lstTxRatio.RedrawItems(0, 0, false);
                    }

                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        public string LabelValue
        {
            get
            {
                // Returns "--" until the first bar has been drawn.
                if (m_labelValue.Equals(String.Empty))
                {
                    return "--";
                }
                return m_labelValue;
            }
        }

        public void Clear()
        {
            // -1 makes the draw handler skip the bar, and any later real value counts as a change
            // in AtddUpdatedData.
            m_value = -1d;
            m_desiredValue = -1d;
            lstTxRatio.Items[0].SubItems[0].Text = String.Empty;
            lstTxRatio.Invalidate();
        }

        public bool MonitorEnabled
        {
            get { return m_MonitorEnabled; }
            set
            {
                try
                {
                    // Only a real change of state resets the display. The flag is assigned even if
                    // Clear throws.
                    if (m_MonitorEnabled != value)
                    {
                        Clear();
                    }
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
                m_MonitorEnabled = value;
            }
        }

    }
}
