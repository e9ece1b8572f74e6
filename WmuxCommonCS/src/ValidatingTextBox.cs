/*
 * Base for text boxes that check typed input against two regular expressions. The partial pattern
 * is checked on each TextChanged. A failing edit raises ValidationFailed and, unless a handler
 * clears Cancel, is rolled back to the last accepted text without raising events again. The full
 * pattern decides IsValid and ValidateString for finished input. Subclasses set PatternPartial and
 * PatternFull. All state is guarded by lock(this), which the same thread can re-enter, as happens
 * when the handler calls SetTextWithoutEvents.
 */
using System;
using System.ComponentModel;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	[DefaultEvent("ValueChanged"), DefaultProperty("Text")]
	public abstract class ValidatingTextBox : System.Windows.Forms.TextBox
	{
		#region Fields (6) 

		private Regex _regexPartial; 
		private Regex _regexFull; 
		/// <summary>
		/// Set while SetTextWithoutEvents writes text back, so the TextChanged handler ignores that
		/// change.
		/// </summary>
		private bool _supressTextEvent; 
		/// <summary>
		/// Last text seen by the change handler, and the text a failed edit rolls back to.
		/// </summary>
		private string _previousText = string.Empty; 
		private string _partialPattern = string.Empty; 
		private string _fullPattern = string.Empty; 
		#endregion Fields 

		#region Constructors (1) 

		public ValidatingTextBox()
			: base()
		{
			// The defaults have no end anchor, so they accept any text that starts with a
			// non-whitespace character. An empty box fails both.
			PatternPartial = @"^\S+";
			PatternFull = @"^\S+";
			TextChanged += new EventHandler(ValidatingTextBox_TextChanged);
		}

		#endregion Constructors 

		#region Events (2) 

		[Category("Behavior")]
		[Description("Fires when the Text property is set to a value which is not valid against the current partial regular expression pattern.")]
		public event CancelEventHandler ValidationFailed;

		[Category("Behavior")]
		[Description("Fires when the text changes to a valid value against the current partial regular expression pattern.")]
		public event System.EventHandler ValueChanged;

		#endregion Events 

		#region Properties (4) 

		protected virtual string PatternFull
		{
			get
			{
				lock(this)
				{
					return _fullPattern;
				}
			}
			set
			{
				lock(this)
				{
					if( value == null || value.Length == 0 )
					{
						throw new ArgumentException("Pattern cannot be a zero length string.", 
							"PatternFull");
					}
					_fullPattern = value;
					// Compiled once here, so each keystroke reuses the same Regex.
					_regexFull = new Regex(_fullPattern, RegexOptions.Compiled);
				}
			}
		}
		protected virtual string PatternPartial
		{
			get
			{
				lock(this)
				{
					return _partialPattern;
				}
			}
			set
			{
				lock(this)
				{
					if( value == null || value.Length == 0 )
					{
						throw new ArgumentException("Pattern cannot be a zero length string.", 
							"PatternPartial");
					}
					_partialPattern = value;
					_regexPartial = new Regex(_partialPattern, RegexOptions.Compiled);
				}
			}
		}

		[Description("Indicates whether the current text is valid when consider the final input.")]
		[Category("Behavior")]
		public virtual bool IsValid
		{
			get
			{
				lock(this)
				{
					Match m = _regexFull.Match(Text);
					return m.Success;
				}
			}
		}

		[Description("Indicates whether the current text is valid when consider the partial, incomplete input.")]
		[Category("Behavior")]
		public virtual bool IsValidPartial
		{
			get
			{
				lock (this)
				{
					try
					{
						Match m = _regexPartial.Match(Text);
						return m.Success;
					}
					catch (Exception ex)
					{
						ErrorLogger.addToLog(ex.StackTrace, ex.Message);
						return false;
					}
				}
			}
		}

		#endregion Properties 

		#region Methods (6) 

		// Public Methods (1) 

		public virtual bool ValidateString(string text, bool useFinal)
		{
			lock(this)
			{
				// useFinal true checks the full pattern, and false checks the partial one.
				Regex regex = useFinal ? _regexFull : _regexPartial;
				Match m = regex.Match(text);
				return m.Success;
			}
		}

		// Private Methods (1) 

		private void ValidatingTextBox_TextChanged(object sender, System.EventArgs e)
		{
			lock(this)
			{
				if( _supressTextEvent ) return;
				string oldText = _previousText;
				// Updated before the check. If a ValidationFailed handler clears Cancel, the
				// invalid text is kept and becomes the new rollback target.
				_previousText = Text;
				if(IsValidPartial)
				{
					Fire_ValueChanged();
				}
				else
				{
					if( Fire_ValidationFailed(Text) )
					{
						// Old text "12", the user types "a" at the end, so the text is "12a" with
						// the caret at 3. The text reverts to "12" and the caret goes to min(2, 2)
						// = 2, where it was before the keystroke. The clamp keeps the caret within
						// 0 to the old length.
						int cursorpos = SelectionStart;
						_previousText = oldText;
						SetTextWithoutEvents(oldText);
						int cursorTarget = Math.Max(0, Math.Min(cursorpos-1, oldText.Length));
						Select(cursorTarget, 0);
					}
				}
			}
		}
		// Protected Methods (1) 

		protected void SetTextWithoutEvents(string text)
		{
			lock(this)
			{
				// Leaves the flag set if a caller had already suppressed events, so nested calls
				// do not re-enable the handler early.
				bool supress = _supressTextEvent;
				_supressTextEvent = true;
				this.Text = text;
				if (! supress)
				{
					_supressTextEvent = false;
				}
			}
		}

		// Public Methods (1) 

		public void RevalidateText()
		{
			// Re-runs the change logic on the current text, for example after the patterns change.
			ValidatingTextBox_TextChanged(this, System.EventArgs.Empty);
		}

		// Private Methods (2) 

		private bool Fire_ValidationFailed(string text)
		{
			lock(this)
			{
				if(ValidationFailed == null)
				{
					// With no subscribers the edit is always rolled back.
					return true;
				}
				CancelEventArgs cea = new CancelEventArgs(true);
				// The sender passed is the rejected text, not the control. Cancel starts true, so
				// a handler must set it to false to keep the text.
				ValidationFailed(text, cea);
				return cea.Cancel;
			}
		}
		private void Fire_ValueChanged()
		{
			lock(this)
			{
				if(ValueChanged != null)
					ValueChanged(this, System.EventArgs.Empty);
			}
		}

		#endregion Methods 
	}
}
