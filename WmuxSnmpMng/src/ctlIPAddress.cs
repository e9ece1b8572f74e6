// Missing piece of the project: WmuxCommonCS.ctlIPAddress, the IP-address box that IpAddressSNMP
// derives from and that 011's designers place, written from those callers: four octet boxes, Text as
// "a.b.c.d" ("" when all are empty), its own TextChanged delegate, IsDirty/updateInitialValue and
// SizeDefault.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>
    /// Address entry box built from four borderless octet TextBoxes with dot Labels between them.
    /// Text joins the octets and splits a value back into them, and RaiseIfChanged raises
    /// TextChanged only when the joined text differs from the last text it reported.
    /// </summary>
    public class ctlIPAddress : UserControl
    {
        public delegate void TextChangedEventHandler(object sender, EventArgs e);

        /// <summary>Raised once for every change of the address (typed or set through Text).</summary>
        public new event TextChangedEventHandler TextChanged;

        /// <summary>
        /// LayoutOctets subtracts three of these widths before sharing the remaining width among
        /// the four octets.
        /// </summary>
        private const int DotWidth = 6;
        private readonly TextBox[] m_octets = new TextBox[4];
        private readonly Label[] m_dots = new Label[3];
        private string m_initialValue = "";
        /// <summary>
        /// Last text reported through TextChanged, so setting Text to its current value raises
        /// nothing.
        /// </summary>
        private string m_lastText = "";
        private bool m_sizeDefault = true;
        /// <summary>
        /// True while the Text setter fills the boxes, so Octet_TextChanged skips its per-octet
        /// work and a single event is raised at the end instead of up to four.
        /// </summary>
        private bool m_setting;

        public ctlIPAddress()
        {
            BackColor = SystemColors.Window;
            for (int i = 0; i < 4; i++)
            {
                // Tag holds the octet index, which the key and text handlers read to move focus to
                // a neighbouring box.
                var box = new TextBox { BorderStyle = BorderStyle.None, MaxLength = 3, TextAlign = HorizontalAlignment.Center, Tag = i };
                box.KeyPress += Octet_KeyPress;
                box.TextChanged += Octet_TextChanged;
                m_octets[i] = box;
                Controls.Add(box);
                if (i < 3)
                {
                    m_dots[i] = new Label { Text = ".", AutoSize = false, Width = DotWidth, TextAlign = ContentAlignment.MiddleCenter, BackColor = Color.Transparent };
                    Controls.Add(m_dots[i]);
                }
            }
            Size = DefaultSize;
            LayoutOctets();
        }

        protected override Size DefaultSize
        {
            get { return new Size(129, 21); }
        }

        /// <summary>True: the box keeps its default size.</summary>
        [DefaultValue(true)]
        public bool SizeDefault
        {
            get { return m_sizeDefault; }
            set
            {
                m_sizeDefault = value;
                // Assigning false keeps the current size; assigning true snaps back to 129x21.
                if (value) Size = DefaultSize;
            }
        }

        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public override string Text
        {
            get
            {
                bool empty = true;
                foreach (var box in m_octets) empty &= box.Text.Length == 0;
                if (empty) return "";
                var parts = new string[4];
                for (int i = 0; i < 4; i++) parts[i] = m_octets[i].Text.Length == 0 ? "0" : m_octets[i].Text;
                return string.Join(".", parts);
            }
            set
            {
                var parts = string.IsNullOrEmpty(value) ? new string[0] : value.Trim().Split('.');
                m_setting = true;
                try
                {
                    for (int i = 0; i < 4; i++) m_octets[i].Text = i < parts.Length ? Clamp(parts[i]) : "";
                }
                finally
                {
                    // The flag is reset even if an assignment throws, so later typing is still
                    // handled.
                    m_setting = false;
                }
                RaiseIfChanged();
            }
        }

        /// <summary>The address differs from the one last taken as initial.</summary>
        [Browsable(false)]
        public bool IsDirty
        {
            // Assigning true does nothing; assigning false takes the current text as the new
            // initial value.
            get { return Text != m_initialValue; }
            set { if (!value) m_initialValue = Text; }
        }

        public void updateInitialValue(string value)
        {
            // Null is stored as "", so an all-empty box compares equal to it.
            m_initialValue = value ?? "";
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            LayoutOctets();
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            BackColor = Enabled ? SystemColors.Window : SystemColors.Control;
            foreach (var box in m_octets) box.BackColor = BackColor;
        }

        private void LayoutOctets()
        {
            // OnResize can run before the fourth box exists, so layout waits until every octet has
            // been created.
            if (m_octets[3] == null) return;
            var area = ClientSize;
            // At the default 129-pixel width this gives (129 - 18) / 4 = 27 pixels per octet; the
            // minimum of 8 keeps the boxes visible when the control is very narrow.
            int width = Math.Max(8, (area.Width - 3 * DotWidth) / 4);
            int top = Math.Max(0, (area.Height - m_octets[0].PreferredHeight) / 2);
            int x = 0;
            for (int i = 0; i < 4; i++)
            {
                m_octets[i].SetBounds(x, top, width, m_octets[i].PreferredHeight);
                x += width;
                if (i < 3)
                {
                    m_dots[i].SetBounds(x, 0, DotWidth, area.Height);
                    x += DotWidth;
                }
            }
        }

        private static string Clamp(string octet)
        {
            int value;
            octet = octet.Trim();
            // Non-numeric text becomes an empty octet, and numbers are limited to 0..255.
            if (!int.TryParse(octet, out value)) return "";
            return Math.Min(255, Math.Max(0, value)).ToString();
        }

        private void Octet_KeyPress(object sender, KeyPressEventArgs e)
        {
            var box = (TextBox)sender;
            int index = (int)box.Tag;
            // A dot or space is swallowed, and it moves focus forward only when the current octet
            // already has digits.
            if (e.KeyChar == '.' || e.KeyChar == ' ')
            {
                e.Handled = true;
                if (index < 3 && box.Text.Length > 0) m_octets[index + 1].Focus();
            }
            else if (e.KeyChar == '\b' && box.Text.Length == 0 && index > 0)
            {
                // Backspace in an empty box only moves focus back; it does not delete anything in
                // the previous box.
                e.Handled = true;
                m_octets[index - 1].Focus();
            }
            else if (!char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar))
            {
                // Typed characters are filtered here but pasted text is not, which is why
                // Octet_TextChanged still limits values.
                e.Handled = true;
            }
        }

        private void Octet_TextChanged(object sender, EventArgs e)
        {
            if (m_setting) return;
            var box = (TextBox)sender;
            int value;
            if (int.TryParse(box.Text, out value) && value > 255)
            {
                // This assignment re-enters the handler, and that second pass raises the event, so
                // returning here avoids a duplicate.
                box.Text = "255";
                return;
            }
            int index = (int)box.Tag;
            // Focus advances after three digits only while the box is focused, so changes made in
            // code never move focus.
            if (box.Text.Length == 3 && index < 3 && box.Focused) m_octets[index + 1].Focus();
            RaiseIfChanged();
        }

        private void RaiseIfChanged()
        {
            string text = Text;
            if (text == m_lastText) return;
            m_lastText = text;
            var handler = TextChanged;
            if (handler != null) handler(this, EventArgs.Empty);
        }
    }
}
