/*
 * A list view that embeds a radio button in column 0 of each row and tracks which row's button is
 * checked. Callers fill Items first, set HighlightChecked, and then call AddRadioButtons, which
 * creates one button per row and hooks radioButton_CheckedChanged only when HighlightChecked is
 * true. That handler records the checked row in m_CurrentState, raises ChangeSelected and
 * recolours the row. When recolouring, it consults the m_HighlightedColumns and m_DisabledRows
 * index lists. IsDirty compares m_CurrentState with the baseline in m_InitialState; that baseline
 * is reset by the CurrentState setter, ClearSelection and UpdateInitialValue.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;

namespace BraveRo
{
    public class CListViewRadio : ListViewEmbedded
    {
        /// <summary>
        /// Guards Dispose so the cleanup and base.Dispose run at most once, even if Dispose is
        /// called again.
        /// </summary>
        bool m_Disposed;
        /// <summary>
        /// While true, radioButton_CheckedChanged does nothing, so check changes neither update
        /// m_CurrentState nor raise ChangeSelected. This class never sets it; it is protected for
        /// derived classes.
        /// </summary>
        protected bool m_IgnoreEvents;
        /// <summary>
        /// Read only by AddRadioButtons, so it decides whether buttons created from then on report
        /// their check changes. It defaults to true in both constructors.
        /// </summary>
        protected bool m_HighlightChecked;
        /// <summary>
        /// Column indices (boxed ints) whose cells keep the Info highlight when a non-disabled
        /// row's button is unchecked.
        /// </summary>
        protected ArrayList m_HighlightedColumns;
        /// <summary>
        /// Row indices (boxed ints) whose buttons are disabled and greyed. The check-change
        /// handler, the Enabled setter and IsCurrentStateEnable read it to keep these rows greyed.
        /// </summary>
        ArrayList m_DisabledRows;
        public delegate void ChangeSelectedEventHandler(object sender, EventArgs e);
        /// <summary>
        /// Raised from the check-change handler only when a button becomes checked, with that radio
        /// button as sender and after m_CurrentState has been set. Handlers can therefore read
        /// CurrentState.
        /// </summary>
        public event ChangeSelectedEventHandler ChangeSelected;
        private System.ComponentModel.Container components;
        /// <summary>
        /// Index of the row whose button was last checked. The value -1 means no selection.
        /// </summary>
        int m_CurrentState = -1;
        /// <summary>
        /// Baseline row index for IsDirty. It is set together with m_CurrentState by the
        /// CurrentState setter and ClearSelection, and copied from it by UpdateInitialValue.
        /// </summary>
        int m_InitialState = -1;

        public CListViewRadio(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            InitializeComponent();
            m_DisabledRows = new ArrayList();
            m_HighlightedColumns = new ArrayList();
            m_HighlightChecked = true;
            // Only this constructor turns sub-item highlighting on. A list built with the
            // parameterless constructor leaves HighlightSubItems false until a caller sets it.
            this.HighlightSubItems = true;
        }
        public CListViewRadio()
        {
            InitializeComponent();
            m_DisabledRows = new ArrayList();
            m_HighlightedColumns = new ArrayList();
            m_HighlightChecked = true;
        }
        protected override void Dispose(bool disposing)
        {
            if (!m_Disposed)
            {
                if (disposing)
                {
                    try
                    {
                        // Passing false removes the embedded buttons, the items and the columns.
                        // Both lists are then nulled, so a later AddColumnForHighlighting or
                        // AddRowsForDisabling would create new ones.
                        clearListview(false);
                        if (m_HighlightedColumns != null)
                        {
                            m_HighlightedColumns.Clear();
                            m_HighlightedColumns = null;
                        }
                        if (m_DisabledRows != null)
                        {
                            m_DisabledRows.Clear();
                            m_DisabledRows = null;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception during cleanup is logged and swallowed. This lets
                        // components and the base control still be disposed.
                        WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    }
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
                base.Dispose(disposing);
            }
            m_Disposed = true;
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        /// <summary>
        /// Finds the row owning the sender by comparing it with each row's column-0 button. The
        /// loop stops at the first match. On check, the row's button (and its cells when
        /// HighlightSubItems) turn Info. On uncheck, they return to Window, or Control for a
        /// disabled row.
        /// </summary>
        protected void radioButton_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (!m_IgnoreEvents)
                {
                    foreach (ListViewItem item in this.Items)
                    {
                        // The embedded control at column 0 of the row is assumed to be a
                        // CRadioButton. A different control type throws here and the exception is
                        // logged.
                        if (((WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, item.Index)).Equals((WmuxCommonCS.CRadioButton)sender))
                        {
                            if (((RadioButton)sender).Checked)
                            {
                                // Only checking updates the selection. Unchecking the previous row
                                // leaves m_CurrentState as it is, so the last checked row is kept.
                                m_CurrentState = item.Index;
                                if (ChangeSelected != null)
                                {
                                    ChangeSelected(sender, e);
                                }
                                Color theColor = System.Drawing.SystemColors.Info;
                                ((WmuxCommonCS.CRadioButton)sender).BackColor = theColor;
                                if (this.HighlightSubItems)
                                {
                                    foreach (ListViewItem.ListViewSubItem subItem in item.SubItems)
                                    {
                                        subItem.BackColor = theColor;
                                    }
                                }
                            }
                            else
                            {
                                Color theColor;
                                // Disabled rows go back to the Control grey instead of Window,
                                // matching what AddRowsForDisabling painted.
                                if (!(m_DisabledRows.Contains(item.Index)))
                                {
                                    theColor = System.Drawing.SystemColors.Window;
                                }
                                else
                                {
                                    theColor = System.Drawing.SystemColors.Control;
                                }
                                ((WmuxCommonCS.CRadioButton)sender).BackColor = theColor;

                                for (int i = 0; i < item.SubItems.Count; i++)
                                {
                                    if (m_HighlightedColumns != null)
                                    {
                                        // A highlighted column keeps its Info colour on an enabled
                                        // row, but a disabled row is repainted grey in every
                                        // column. Example: with column 2 highlighted, unchecking
                                        // enabled row 1 repaints columns 0, 1 and 3 and leaves
                                        // column 2 Info.
                                        if (!(m_HighlightedColumns.Contains(i)) || theColor == System.Drawing.SystemColors.Control)
                                        {
                                            if (this.HighlightSubItems)
                                            {
                                                item.SubItems[i].BackColor = theColor;
                                            }
                                        }
                                    }
                                }
                            }
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #region public functions
        /// <summary>
        /// With p_itemsOnly true the columns are kept, so the list can be refilled with the same
        /// layout. False also clears the columns.
        /// </summary>
        public void clearListview(bool p_itemsOnly)
        {
            try
            {
                // Handlers are attached only when m_HighlightChecked is true. Detaching one that
                // was never attached does nothing, so every button is unhooked and removed.
                if (this.Items != null)
                {
                    WmuxCommonCS.CRadioButton radioButton;
                    foreach (ListViewItem item in this.Items)
                    {
                        radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, item.Index);
                        if (radioButton != null)
                        {
                            radioButton.CheckedChanged -= new System.EventHandler(radioButton_CheckedChanged);
                        }
                        // The buttons are removed before Items.Clear because GetEmbeddedControl
                        // looks them up by each item's current index.
                        this.RemoveEmbeddedControl(radioButton);
                        radioButton = null;
                    }
                }
                if (this.Items != null)
                {
                    this.Items.Clear();
                }
                if (!p_itemsOnly)
                {
                    if (this.Columns != null)
                    {
                        this.Columns.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Each button takes the text of the row's first sub-item and is placed at column 0 of that
        /// row. Returns false if any step throws; buttons added before the failure stay embedded.
        /// </summary>
        public bool AddRadioButtons()
        {
            bool success;
            WmuxCommonCS.CRadioButton radioButton;
            try
            {
                foreach (ListViewItem item in this.Items)
                {
                    radioButton = new WmuxCommonCS.CRadioButton();
                    // The handler is attached per button at creation, so HighlightChecked must be
                    // set before this call to take effect.
                    if (m_HighlightChecked)
                    {
                        radioButton.CheckedChanged += new System.EventHandler(radioButton_CheckedChanged);
                    }
                    radioButton.Text = item.SubItems[0].Text;
                    this.AddEmbeddedControl(radioButton, 0, item.Index);
                }
                success = true;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                success = false;
            }
            return success;
        }
        /// <summary>
        /// Records the column and paints it Info on every row. A column index at or past the first
        /// row's sub-item count is ignored. On an empty list Items[0] throws and the exception is
        /// logged, so nothing is recorded.
        /// </summary>
        public void AddColumnForHighlighting(int p_columnNumber)
        {
            try
            {
                if (p_columnNumber >= this.Items[0].SubItems.Count)
                {
                    return;
                }
                if (m_HighlightedColumns == null)
                {
                    m_HighlightedColumns = new ArrayList();
                }
                // A column already recorded is skipped, so repeated calls neither duplicate the
                // entry nor repaint.
                if (!(m_HighlightedColumns.Contains(p_columnNumber)))
                {
                    m_HighlightedColumns.Add(p_columnNumber);
                    foreach (ListViewItem item in this.Items)
                    {
                        item.SubItems[p_columnNumber].BackColor = System.Drawing.SystemColors.Info;
                    }
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Repaints every recorded column Window on every row, disabled rows included, and then
        /// empties the list.
        /// </summary>
        public void ClearColumnForHighlighting()
        {
            try
            {
                if (m_HighlightedColumns != null)
                {
                    for (int i = 0; i < m_HighlightedColumns.Count; i++)
                    {
                        foreach (ListViewItem item in this.Items)
                        {
                            item.SubItems[(int)m_HighlightedColumns[i]].BackColor = System.Drawing.SystemColors.Window;
                        }
                    }
                    m_HighlightedColumns.Clear();
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Records the row, disables its button and paints all its cells Control with GrayText. A
        /// row already recorded is ignored.
        /// </summary>
        public void AddRowsForDisabling(int p_rowNumber)
        {
            try
            {
                WmuxCommonCS.CRadioButton radioButton = null;
                if (m_DisabledRows == null)
                {
                    m_DisabledRows = new ArrayList();
                }
                if (!(m_DisabledRows.Contains(p_rowNumber)))
                {
                    m_DisabledRows.Add(p_rowNumber);
                    // The row may not have a button yet, for example before AddRadioButtons. Then
                    // only the cells are greyed, but the row stays recorded, so the Enabled setter
                    // disables its button later.
                    radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, p_rowNumber);
                    if (radioButton != null)
                    {
                        radioButton.Enabled = false;
                        radioButton.BackColor = System.Drawing.SystemColors.Control;
                    }

                    foreach (System.Windows.Forms.ListViewItem.ListViewSubItem subItem in this.Items[p_rowNumber].SubItems)
                    {
                        subItem.BackColor = System.Drawing.SystemColors.Control;
                        subItem.ForeColor = System.Drawing.SystemColors.GrayText;
                    }
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Re-enables each recorded row's button and resets its button and cells to the Window
        /// background, then forgets all disabled rows.
        /// </summary>
        public void ClearRowsForDisabling()
        {
            try
            {
                WmuxCommonCS.CRadioButton radioButton = null;

                if (m_DisabledRows != null)
                {
                    for (int i = 0; i < m_DisabledRows.Count; i++)
                    {
                        radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, (int)m_DisabledRows[i]);
                        if (radioButton != null)
                        {
                            radioButton.Enabled = true;
                            radioButton.BackColor = System.Drawing.SystemColors.Window;
                        }

                        foreach (System.Windows.Forms.ListViewItem.ListViewSubItem subItem in this.Items[(int)m_DisabledRows[i]].SubItems)
                        {
                            subItem.BackColor = System.Drawing.SystemColors.Window;
                        }
                    }
                    m_DisabledRows.Clear();
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Unchecks every button and resets both the current and initial state to -1, so IsDirty
        /// reads false afterwards. When the handler is attached, each uncheck also recolours its
        /// row.
        /// </summary>
        public void ClearSelection()
        {
            try
            {
                WmuxCommonCS.CRadioButton radioButton;
                foreach (ListViewItem item in this.Items)
                {
                    radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, item.Index);
                    if (radioButton != null)
                    {
                        radioButton.Checked = false;
                    }
                }
                m_InitialState = -1;
                m_CurrentState = -1;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Accepts the current selection as the new baseline, for example after it has been saved,
        /// so IsDirty becomes false.
        /// </summary>
        public void UpdateInitialValue()
        {
            m_InitialState = m_CurrentState;
        }
        /// <summary>
        /// True when the selection differs from the baseline. Example: baseline 2 and the user
        /// checks row 4, so 2 != 4 and IsDirty is true. Checking row 2 again makes it false.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                try
                {
                    return m_InitialState != m_CurrentState;
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
        #endregion

        #region Properties

        /// <summary>
        /// Write-only. The value matters only for buttons that AddRadioButtons creates afterwards.
        /// </summary>
        public bool HighlightChecked
        {
            set
            {
                m_HighlightChecked = value;
            }
        }
        /// <summary>
        /// Decides whether the check-change handler recolours a row's cells as well as its button.
        /// </summary>
        public bool HighlightSubItems { private get; set; }
        public int CurrentState
        {
            get
            {
                try
                {
                    return m_CurrentState;
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return -1;
                }
            }
            // A negative value clears both states without unchecking any button. Otherwise the
            // row's button is checked, which also fires the handler if it is attached. Both states
            // are then set to the row, so a programmatic selection is not dirty. If the row has no
            // button, nothing changes.
            set
            {
                try
                {
                    WmuxCommonCS.CRadioButton radioButton = null;
                    if (value < 0)
                    {
                        m_InitialState = -1;
                        m_CurrentState = -1;
                        return;
                    }
                    radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, value);
                    if (radioButton != null)
                    {
                        radioButton.Checked = true;
                        m_CurrentState = value;
                        m_InitialState = m_CurrentState;
                    }
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }
        public bool IsCurrentStateEnable
        {
            get
            {
                try
                {
                    // Returns true only when the current row has a button and is not in
                    // m_DisabledRows. It returns false when no button is found or when an
                    // exception is logged.
                    WmuxCommonCS.CRadioButton radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, m_CurrentState);
                    if (radioButton != null)
                    {
                        if (m_DisabledRows.Contains(m_CurrentState))
                        {
                            return false;
                        }
                        else
                        {
                            return true;
                        }
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
        #endregion Properties
        /// <summary>
        /// Hides the base Enabled so that the embedded buttons follow the list's enabled state; the
        /// buttons of rows marked disabled stay disabled.
        /// </summary>
        public new bool Enabled
        {
            get
            {
                return base.Enabled;
            }
            set
            {
                WmuxCommonCS.CRadioButton radioButton = null;
                for (int i = 0; i < this.Items.Count; i++)
                {
                    radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, i);
                    if (radioButton != null)
                    {
                        // Example: Enabled = false greys every button. Enabled = true re-enables
                        // every button except those of rows in m_DisabledRows.
                        radioButton.Enabled = value && !m_DisabledRows.Contains(i);
                        if (value && !m_DisabledRows.Contains(i))
                        {
                            // A button showing the Info highlight of a checked row keeps it. Other
                            // enabled buttons get Window.
                            if (radioButton.BackColor != SystemColors.Info)
                            {
                                radioButton.BackColor = SystemColors.Window;
                            }
                        }
                        else
                        {
                            radioButton.BackColor = SystemColors.Control;
                        }
                    }
                }
                base.Enabled = value;
            }
        }

        /// <summary>
        /// Paints every button and every item with the new colour before the list itself. This
        /// replaces any Info highlight or disabled grey already shown.
        /// </summary>
        public override Color BackColor
        {
            get
            {
                return base.BackColor;
            }
            set
            {
                WmuxCommonCS.CRadioButton radioButton = null;
                for (int i = 0; i < this.Items.Count; i++)
                {
                    radioButton = (WmuxCommonCS.CRadioButton)this.GetEmbeddedControl(0, i);
                    if (radioButton != null)
                    {
                        radioButton.BackColor = value;
                    }
                    this.Items[i].BackColor = value;
                }
                base.BackColor = value;
            }
        }
    }
}
