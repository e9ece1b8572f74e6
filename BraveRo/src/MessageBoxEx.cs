// Written for the build (no file of the project held them): BraveRo.MessageBoxEx and
// MessageBoxExManager, the named message boxes of 025, 011 and 017: custom buttons, an icon, and an
// optional "don't ask again" check box whose answer is kept (per box name) in the registry key
// that RegistryKeyPath names under HKEY_CURRENT_USER, and given back at once on later shows while
// UseSavedResponse is on.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using WmuxCommonCS;

namespace BraveRo
{
    /// <summary>
    /// A box is made only through MessageBoxExManager, whose constructor is internal, and is known
    /// by its name. The same name is the registry value under RegistryKeyPath that holds its
    /// remembered answer.
    /// </summary>
    public class MessageBoxEx
    {
        private readonly string m_name;
        /// <summary>
        /// Each entry is a caption and the result it returns. List order is the order on screen,
        /// and the first entry becomes the dialog's Enter button.
        /// </summary>
        private readonly List<KeyValuePair<string, DialogResult>> m_buttons = new List<KeyValuePair<string, DialogResult>>();

        internal MessageBoxEx(string p_name)
        {
            m_name = p_name;
            Caption = string.Empty;
            Text = string.Empty;
            SaveResponseText = string.Empty;
        }

        public string Name { get { return m_name; } }
        public string Caption { get; set; }
        public string Text { get; set; }
        public UIConsts.MessageBoxExIcon Icon { get; set; }
        /// <summary>Text of the "don't ask again" check box.</summary>
        public string SaveResponseText { get; set; }
        /// <summary>Shows the "don't ask again" check box.</summary>
        public bool AllowSaveResponse { get; set; }
        /// <summary>Whether the check box was ticked at the last show (and its start state).</summary>
        public bool SaveResponse { get; set; }
        /// <summary>A saved answer is returned at once, without showing the box.</summary>
        public bool UseSavedResponse { get; set; }
        /// <summary>Key under HKEY_CURRENT_USER where answers are saved; none are saved when empty.</summary>
        public string RegistryKeyPath { get; set; }

        public void AddButton(DialogResult p_result)
        {
            // The enum name serves as the caption, so DialogResult.Yes gives a button reading
            // "Yes".
            AddButton(p_result.ToString(), p_result);
        }

        public void AddButton(string p_text, DialogResult p_result)
        {
            m_buttons.Add(new KeyValuePair<string, DialogResult>(p_text, p_result));
        }

        public void AddButtons(MessageBoxButtons p_buttons)
        {
            // Each standard set adds its buttons in the usual order. A value not listed adds
            // nothing. The buttons are appended to any already there.
            switch (p_buttons)
            {
                case MessageBoxButtons.OK: AddButton(DialogResult.OK); break;
                case MessageBoxButtons.OKCancel: AddButton(DialogResult.OK); AddButton(DialogResult.Cancel); break;
                case MessageBoxButtons.YesNo: AddButton(DialogResult.Yes); AddButton(DialogResult.No); break;
                case MessageBoxButtons.YesNoCancel: AddButton(DialogResult.Yes); AddButton(DialogResult.No); AddButton(DialogResult.Cancel); break;
                case MessageBoxButtons.RetryCancel: AddButton(DialogResult.Retry); AddButton(DialogResult.Cancel); break;
                case MessageBoxButtons.AbortRetryIgnore: AddButton(DialogResult.Abort); AddButton(DialogResult.Retry); AddButton(DialogResult.Ignore); break;
            }
        }

        public DialogResult Show()
        {
            return Show(null);
        }

        public DialogResult Show(IWin32Window p_owner)
        {
            DialogResult saved;
            // With UseSavedResponse on and a readable saved answer, the dialog is not shown at
            // all, and neither SaveResponse nor the registry changes.
            if (UseSavedResponse && TryGetSavedResponse(out saved))
            {
                return saved;
            }
            if (m_buttons.Count == 0)
            {
                // A box with no buttons gets OK. The button stays in the list for later shows.
                AddButton(DialogResult.OK);
            }
            DialogResult result;
            bool saveResponse;
            using (MessageBoxExForm form = new MessageBoxExForm(this))
            {
                result = p_owner == null ? form.ShowDialog() : form.ShowDialog(p_owner);
                // The check box state is read before the using block disposes the form.
                saveResponse = form.SaveResponseChecked;
            }
            SaveResponse = saveResponse;
            // An answer is stored only when the check box was allowed and ticked. A Cancel result,
            // which closing the dialog from its title bar also gives, is never remembered.
            if (AllowSaveResponse && saveResponse && result != DialogResult.Cancel)
            {
                SetSavedResponse(result);
            }
            return result;
        }

        /// <summary>Forgets the saved answer of this box.</summary>
        public void ResetSavedResponse()
        {
            if (string.IsNullOrEmpty(RegistryKeyPath)) return;
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(RegistryKeyPath, true))
                {
                    // Passing false to DeleteValue means a box with no saved answer is not an
                    // error.
                    if (key != null) key.DeleteValue(m_name, false);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private bool TryGetSavedResponse(out DialogResult p_result)
        {
            p_result = DialogResult.None;
            if (string.IsNullOrEmpty(RegistryKeyPath)) return false;
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(RegistryKeyPath, false))
                {
                    // A missing key or value means no saved answer, and the box is shown.
                    object value = key == null ? null : key.GetValue(m_name);
                    int number;
                    // The stored DWord is read back through its text form. A value that is not a
                    // whole number counts as no answer rather than as a fault. Example: Yes is
                    // stored as 6, which parses back to DialogResult.Yes.
                    if (value == null || !int.TryParse(value.ToString(), out number)) return false;
                    p_result = (DialogResult)number;
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private void SetSavedResponse(DialogResult p_result)
        {
            if (string.IsNullOrEmpty(RegistryKeyPath)) return;
            try
            {
                // CreateSubKey opens the key or creates it on first use, so the first ticked
                // answer also makes the key.
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RegistryKeyPath))
                {
                    // The stored value is the numeric DialogResult under the box's name, so each
                    // name keeps a single answer and a new one replaces the old.
                    key.SetValue(m_name, (int)p_result, RegistryValueKind.DWord);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        internal IList<KeyValuePair<string, DialogResult>> Buttons { get { return m_buttons; } }

        internal Icon SystemIcon
        {
            get
            {
                // Several icon names share one of four system icons. Example: Hand, Stop and Error
                // all show SystemIcons.Error. Any other value yields null, and the form then shows
                // no picture.
                switch (Icon)
                {
                    case UIConsts.MessageBoxExIcon.Asterisk:
                    case UIConsts.MessageBoxExIcon.Information: return SystemIcons.Information;
                    case UIConsts.MessageBoxExIcon.Error:
                    case UIConsts.MessageBoxExIcon.Hand:
                    case UIConsts.MessageBoxExIcon.Stop: return SystemIcons.Error;
                    case UIConsts.MessageBoxExIcon.Exclamation:
                    case UIConsts.MessageBoxExIcon.Warning: return SystemIcons.Warning;
                    case UIConsts.MessageBoxExIcon.Question: return SystemIcons.Question;
                    default: return null;
                }
            }
        }
    }

    /// <summary>The dialog that a MessageBoxEx shows: icon, text, its buttons, and the check box.</summary>
    internal class MessageBoxExForm : Form
    {
        private readonly CheckBox m_chkSave;

        public MessageBoxExForm(MessageBoxEx p_box)
        {
            Text = p_box.Caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            // GrowAndShrink makes the dialog take the size of its panels, so it grows with the
            // text and the number of buttons.
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            FlowLayoutPanel body = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, Padding = new Padding(10), Dock = DockStyle.Fill };
            FlowLayoutPanel top = new FlowLayoutPanel { FlowDirection = FlowDirection.LeftToRight, AutoSize = true };
            Icon icon = p_box.SystemIcon;
            if (icon != null)
            {
                top.Controls.Add(new PictureBox { Image = icon.ToBitmap(), Size = new Size(32, 32), Margin = new Padding(0, 0, 10, 0) });
            }
            // A maximum width of 420 with height 0 lets long text wrap onto more lines instead of
            // widening the dialog.
            top.Controls.Add(new Label { Text = p_box.Text, AutoSize = true, MaximumSize = new Size(420, 0), Name = "lblText" });
            body.Controls.Add(top);

            // The check box is always created, even when hidden, so SaveResponseChecked can be
            // read. It starts at SaveResponse, so the last tick carries over to the next show.
            m_chkSave = new CheckBox { Text = p_box.SaveResponseText, AutoSize = true, Checked = p_box.SaveResponse, Visible = p_box.AllowSaveResponse, Name = "chkSaveResponse" };
            body.Controls.Add(m_chkSave);

            FlowLayoutPanel buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.LeftToRight, AutoSize = true, Anchor = AnchorStyles.Right };
            foreach (KeyValuePair<string, DialogResult> b in p_box.Buttons)
            {
                Button button = new Button { Text = b.Key, DialogResult = b.Value, Name = "btn" + b.Value };
                buttons.Controls.Add(button);
                if (AcceptButton == null) AcceptButton = button;
                // Both No and Cancel qualify, so the last of them in the list becomes the Esc
                // button. With YesNoCancel, Enter gives Yes and Esc gives Cancel.
                if (b.Value == DialogResult.Cancel || b.Value == DialogResult.No) CancelButton = button;
            }
            body.Controls.Add(buttons);
            Controls.Add(body);
        }

        public bool SaveResponseChecked { get { return m_chkSave.Checked; } }
    }

    /// <summary>The named boxes of the program: created once, found again by name.</summary>
    public static class MessageBoxExManager
    {
        /// <summary>
        /// This dictionary maps names to boxes. Every access goes through a lock on it.
        /// </summary>
        private static readonly Dictionary<string, MessageBoxEx> s_boxes = new Dictionary<string, MessageBoxEx>();

        /// <summary>Makes a new box of that name (replacing one of the same name); null for no name.</summary>
        public static MessageBoxEx CreateMessageBox(string p_name)
        {
            if (p_name == null) return null;
            lock (s_boxes)
            {
                MessageBoxEx box = new MessageBoxEx(p_name);
                // A box of the same name is replaced by a new one with default settings. The old
                // box's remembered answer stays in the registry under that name.
                s_boxes[p_name] = box;
                return box;
            }
        }

        /// <summary>The box of that name, or null.</summary>
        public static MessageBoxEx GetMessageBox(string p_name)
        {
            if (p_name == null) return null;
            lock (s_boxes)
            {
                MessageBoxEx box;
                return s_boxes.TryGetValue(p_name, out box) ? box : null;
            }
        }

        public static void DeleteMessageBox(string p_name)
        {
            if (p_name == null) return;
            // Removing a box leaves its saved answer in the registry.
            lock (s_boxes) { s_boxes.Remove(p_name); }
        }

        public static void DeleteAllMessageBoxes()
        {
            lock (s_boxes) { s_boxes.Clear(); }
        }

        /// <summary>Forgets the saved answer of the box of that name.</summary>
        public static void ResetSavedResponse(string p_name)
        {
            MessageBoxEx box = GetMessageBox(p_name);
            // Only a box that is still registered can have its answer cleared through the manager.
            if (box != null) box.ResetSavedResponse();
        }

        /// <summary>Forgets the saved answers of all boxes.</summary>
        public static void ResetAllSavedResponses()
        {
            List<MessageBoxEx> boxes;
            // The boxes are copied under the lock and reset after it is released, so the registry
            // calls are not made while holding it.
            lock (s_boxes) { boxes = new List<MessageBoxEx>(s_boxes.Values); }
            foreach (MessageBoxEx box in boxes) box.ResetSavedResponse();
        }
    }
}
