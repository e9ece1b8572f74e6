/*
 * A text box limited to one kind of number. ConfigurePatterns maps NumberType and FloatingDigits
 * onto two patterns. The partial pattern is checked by the base class on every change, and the
 * full pattern is used by IsValid and Value. Changing either property picks the patterns again and
 * re-runs validation on the current text. Value converts between text and double with the
 * invariant culture. The first value set through Value becomes the baseline that IsDirty compares
 * against.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	[DefaultProperty("NumberType")]
	public class NumericalTextBox : WmuxCommonCS.ValidatingTextBox
	{
		#region Fields (17) 

		/// <summary>
		/// Baseline for IsDirty. It stays null until Value is first set or UpdateInitialValue is
		/// called.
		/// </summary>
		private string m_InitialValue; 
		private NumericalTypes _numberType = NumericalTypes.FloatingPoint; 
		/// <summary>
		/// Only the value 1 is special: it allows at most one digit after the point while typing.
		/// Any other value selects the partial pattern that needs a trailing digit.
		/// </summary>
		private int _floatingDigits = 1; 
		
		protected string _patternIntegerFull = @"^[\-]?[0-9]+$"; 
		protected string _patternIntegerPartial = @"^[\-]?[0-9]*$"; 
		protected string _patternIntegerNonNegFull = @"^[0-9]+$"; 
		protected string _patternIntegerNonNegPartial = @"^[0-9]*$"; 
		protected string _patternNaturalFull = @"^[1-9]+[0-9]*$"; 
		protected string _patternNaturalPartial = @"^[1-9]+[0-9]*$"; 
		protected string _patternFloatingPointFull = @"^[\-]?[0-9]*\.?[0-9]+$"; 
		protected string _patternFloatingPointPartialPrecision1 = @"^[\-]?[0-9]*[\.]?[0-9]?$"; 
		protected string _patternFloatingPointPartialPrecisionMulti = @"^[\-]?[0-9]*[\.]?[0-9]+$"; 
		protected string _patternFloatingPointPosFull = @"^[0-9]*\.?[0-9]+$"; 
		protected string _patternFloatingPointPosPartialPrecision1 = @"^[0-9]*[\.]?[0-9]?$"; 
		protected string _patternFloatingPointPosPartialPrecisionMulti = @"^[0-9]*[\.]?[0-9]+$";
        /// <summary>
        /// Both Other patterns accept exactly the two-character text "--" and nothing else.
        /// </summary>
        protected string _patternOtherPosFull = @"^[\-][\-]$";
        protected string _patternOtherPosPartial = @"^[\-][\-]$";
		#endregion Fields 

		#region Constructors (1) 

		public NumericalTextBox() : 
			base()
		{
			// Runs after the base constructor has set its default patterns and replaces them with
			// the FloatingPoint ones. Field initializers have already run, so the pattern strings
			// are set.
			ConfigurePatterns();
		}

		#endregion Constructors 

		#region Methods (1) 

		// Protected Methods (1) 

		protected virtual void ConfigurePatterns()
		{
			switch (_numberType)
			{
				case NumericalTypes.FloatingPoint:
					PatternFull = _patternFloatingPointFull;
					// With 1, typing "-1.2" passes the partial check but "1.25" fails it. With any
					// other value, "1.25" passes but the in-between states "1." and a lone "-"
					// fail.
					if (_floatingDigits == 1)
					{
						PatternPartial = _patternFloatingPointPartialPrecision1;
					}
					else
					{
						PatternPartial = _patternFloatingPointPartialPrecisionMulti;
					}
					break;
				case NumericalTypes.FloatingPointNonNegative:
					PatternFull = _patternFloatingPointPosFull;
					if (_floatingDigits == 1)
					{
						PatternPartial = _patternFloatingPointPosPartialPrecision1;
					}
					else
					{
						PatternPartial = _patternFloatingPointPosPartialPrecisionMulti;
					}
					break;
				case NumericalTypes.Integer:
					PatternPartial = _patternIntegerPartial;
					PatternFull = _patternIntegerFull;
					break;
				case NumericalTypes.Natural:
					PatternPartial = _patternNaturalPartial;
					// Partial and full are the same here, so a leading 0 or an empty box fails
					// even while typing, while "10" passes.
					PatternFull = _patternNaturalFull;
					break;
				// The designers' PositiveInteger boxes (VLAN priority 0-7, VLAN ids) start at 0,
				// so it admits 0 as the non-negative types do.
				case NumericalTypes.PositiveInteger:
				case NumericalTypes.IntegerNonNegative:
				case NumericalTypes.UnsignedInt:
				case NumericalTypes.UnsignedInteger:
					PatternPartial = _patternIntegerNonNegPartial;
					PatternFull = _patternIntegerNonNegFull;
					break;
                case NumericalTypes.Other:
                    PatternPartial = _patternOtherPosPartial;
                    PatternFull = _patternOtherPosFull;
                    break;
                // Reached only for a value outside the enum, such as an integer cast to
                // NumericalTypes.
                default:
					throw new ArgumentException("Unsupported numerical type: " + _numberType,
						"NumberType");
			}
		}
		#endregion Methods 

		#region Properties (4) 

		[DefaultValueAttribute(NumericalTypes.FloatingPoint)]
		[Description("The type of numbers that are considered valid input.")]
		[Category("Behavior")]
		public NumericalTypes NumberType
		{
			get
			{
				return _numberType;
			}
			set
			{
				_numberType = value;
				ConfigurePatterns();
				// Re-checks the existing text against the new partial pattern. This may roll the
				// text back, as a failed edit does in the base class.
				RevalidateText();
			}
		}
		public int FloatingDigits
		{
			get
			{
				return _floatingDigits;
			}
			set
			{
				_floatingDigits = value;
				ConfigurePatterns();
				RevalidateText();
			}
		}

		[Description("The numerical value of the current text.")]
		[Category("Appearance")]
		public virtual double Value
		{
			get
			{
				// An empty box reads as 0.0 instead of failing the full pattern.
				if (Text.Equals(string.Empty))
				{
					return 0.0;
				}
				if(! IsValid)
				{
					string msg = "The Value property is not accessible when the contents are invalid.";
					throw new InvalidOperationException(msg);
				}
				// Parses with the invariant culture, so the point is the decimal separator
				// whatever the user's locale.
				return Convert.ToDouble(Text, CultureInfo.InvariantCulture);
			}
			set
			{
				// Checked against the full pattern. For Integer, 3.0 formats as "3" and passes,
				// while 2.5 formats as "2.5" and throws. Very large or very small numbers format
				// with an exponent such as "1E+20", which no pattern accepts.
				string str = value.ToString(CultureInfo.InvariantCulture);
				if(! ValidateString(str, true))
				{
					string msg = "The value specified is invalid based on the current number type.";
					throw new ArgumentException(msg, "Value");
				}
				// Setting Text raises TextChanged, so the base class's partial check and
				// ValueChanged run as well.
				Text = str;
				// Only the first successful set fixes the baseline, and later sets are compared
				// against it.
				if (m_InitialValue == null)
				{
					m_InitialValue = str;
				}
			}
		}

		public bool IsDirty
		{
			get
			{
				// Before any baseline exists, m_InitialValue is null and Equals returns false, so
				// the box reports dirty.
				return !Text.Equals(m_InitialValue);
			}
		}

		public void UpdateInitialValue(string p_newState)
		{
			try
			{
				m_InitialValue = p_newState;
			}
			catch (System.Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		#endregion Properties 

	    /// <summary>
	    /// The nine values map onto six branches in ConfigurePatterns. PositiveInteger, UnsignedInt
	    /// and UnsignedInteger get the same patterns as IntegerNonNegative.
	    /// </summary>
	    public enum NumericalTypes
		{
			FloatingPoint,
			FloatingPointNonNegative,
            Integer,
            IntegerNonNegative,
			Natural,
            Other,
            // Names the designers of 025 use: a positive integer is a natural number; unsigned ones are non-negative integers.
            PositiveInteger,
            UnsignedInt,
            UnsignedInteger
		}
	}
}
