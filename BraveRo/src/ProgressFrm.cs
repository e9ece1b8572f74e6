#region

using System;
using System.Windows.Forms;
using WmuxCommonCS;

#endregion

namespace BraveRo
{
	public partial class ProgressFrm : Form
	{
		public delegate void TimedOutEventHandler();
		public event TimedOutEventHandler TimedOut;
		//define an event public, so all outside this class will be able to
		//"subscribe" to it, operator "+=" + + an event, so everybody that is
		//interested about it will be added in the with the "Add" method. 

		
		//****************************
		//****************************
		//*******CONSTRUCTION*********
		//****************************
		//****************************
		public ProgressFrm()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
			// Add any initialization after the InitializeComponent() call

		    UIMethods.ApplyCultureToForm(this);
		}
	    /// <summary>
		/// Constructor with message
		/// </summary>
		/// <param name="p_msg">message to show</param>
        public ProgressFrm(string p_msg, int p_period) : this(p_msg, p_period, false) { }
        
		/// <summary>
		/// Constructor with Message to show, and a timer to measure the life of the form
		/// </summary>
		/// <param name="p_msg">message to show</param>
		/// <param name="p_period">timer value in miliseconds</param>
        public ProgressFrm(string p_msg, int p_period, bool l_toReapet) : this()
		{
			//update the label
			Label1.Text = p_msg;
			
			//set the progress bar
			ProgressBar1.Maximum = p_period;
			ProgressBar1.Minimum = 0;
			Timer1.Interval = 1000;
            Timer1.Enabled = true;
			TopLevel = true;
		    m_toRepeat = l_toReapet;
		}
		//****************************
		//****************************
		//**********HANDLERS**********
		//****************************
		//****************************
		private void ProgressFrm_Load(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
		}

		#region Form Closing Event
		private bool m_cancelClosing;
        private bool m_toRepeat;

		//cancel the closing of the form when it was requested by ALT+F4
		private void ProgressFrm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Only a close that follows an Alt+F4 key press is cancelled. The flag is cleared
			// right away so the next close request, such as the one from the timer, goes through.
			e.Cancel = m_cancelClosing;
			m_cancelClosing = false;
		}

		//Cancel the ALT+F4 from closing the form
		private void ProgressFrm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.Alt && e.KeyCode == (System.Windows.Forms.Keys.F4))
			{
				m_cancelClosing = true;
			}
		}

		#endregion

		#region Progress

		/// <summary>
		/// Runs once per second. The bar counts ticks, so Maximum is a number of seconds. A period
		/// of 30 fills the bar after 30 ticks, and the 31st tick ends the cycle.
		/// </summary>
		private void Timer1_Tick(object sender, EventArgs e)
		{
			if (ProgressBar1.Value < ProgressBar1.Maximum)
			{
			    ProgressBar1.Value += 1;
			    return;
			}
			if (m_toRepeat)
			{
                // In repeat mode the bar starts over, and TimedOut is never raised.
                ProgressBar1.Value = 0;
                return;
			}
		    // Listeners run before Close, while the form is still open.
		    if(TimedOut != null)
		        TimedOut();
			Close();
		}

        public void convergeProgress(int p_val)
        {
            if (ProgressBar1.Value < ProgressBar1.Maximum)
            {
                // Leaves p_val ticks before the bar is full. With Maximum 30 and p_val 5, Value
                // becomes 25. p_val must lie between 0 and Maximum.
                ProgressBar1.Value = ProgressBar1.Maximum - p_val;
            }
        }

        public void FinishProgress()
        {
            // Clearing repeat makes the cycle end with TimedOut and Close. The bar fills on the
            // next tick and times out on the one after.
            m_toRepeat = false;
            ProgressBar1.Value = ProgressBar1.Maximum - 1;
        }

		//****************************
		//****************************
		//****ACCESSOR AND MUTATORS***
		//****************************
		//****************************

		#region ACCESSORS AND MUTATORS

		//--------------------------------------------------
		//Period
		//--------------------------------------------------
		public int Period
		{
			get { return ProgressBar1.Maximum; }
			set { ProgressBar1.Maximum = value; }
		}

		//--------------------------------------------------
		//CurrentValue
		//--------------------------------------------------
		public int CurrentValue
		{
			get
			{
				if (ProgressBar1 != null)
				{
					return ProgressBar1.Value;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (ProgressBar1 != null)
				{
					ProgressBar1.Value = value;
				}
			}
		}

		//--------------------------------------------------
		//Label value
		//--------------------------------------------------
		//set the message shown in the form
		public string Message
		{
			set
			{
				if (Label1 != null)
				{
					Label1.Text = value;
				}
			}
		}

		#endregion
		#endregion
	}
}
