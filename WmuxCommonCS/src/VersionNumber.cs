/*
 * Parses version strings of the form major.minor.patch_b<build>_<text ending in four digits> into
 * four integers plus formatted strings, and compares versions. Equals and GetHashCode use all nine
 * fields, whereas == and != look only at the four numbers. The relational operators order by the
 * first, second and third numbers and then the build, while CompareTo stops after the third
 * number. A VersionNumber built from numbers alone has null strings, so it can be == to a parsed
 * one while Equals returns false.
 */
using System;
using System.Text.RegularExpressions;

namespace WmuxCommonCS
{
	/// <summary>
	/// Object that parses and normalize version string with support for
	/// svn5 revisions string
	/// </summary>
	public class VersionNumber : IComparable<VersionNumber>
	{
	    private const
	        string ERROR_EXPLANATION = "VersionNumber object is null";

        /// <summary>
        /// Field-by-field check called by Equals(object); other must be non-null, which the
        /// override checks first.
        /// </summary>
        protected bool Equals(VersionNumber other)
        {
            return string.Equals(VersionString, other.VersionString) && string.Equals(BuildString, other.BuildString) && string.Equals(DateString, other.DateString) && string.Equals(OriginalString, other.OriginalString) && string.Equals(VersionStringNoDate, other.VersionStringNoDate) && FirstNumber == other.FirstNumber && SecondNumber == other.SecondNumber && ThirdNumber == other.ThirdNumber && BuildNumber == other.BuildNumber;
        }


        public override
            bool Equals(object obj)
	    {
	        if (obj == null)
	            return false;
            
	        if ((object)this == obj) 
	            return true;

	        // The types must match exactly, so an instance of a derived type never equals a base
	        // one.
	        if (obj.GetType() != GetType())
	            return false;

	        return Equals((VersionNumber) obj);
	    }


	    /// <summary>
	    /// Combines the same nine fields as Equals with multiply-by-397 and XOR, unchecked so
	    /// overflow wraps. Objects equal by Equals therefore hash alike, but two versions equal by
	    /// == may not.
	    /// </summary>
	    public override int GetHashCode()
	    {
	        unchecked {
	            int hashCode = (VersionString != null ? VersionString.GetHashCode () : 0); hashCode = (hashCode*397) ^ (BuildString != null ? BuildString.GetHashCode () : 0); hashCode = (hashCode*397) ^ (DateString != null ? DateString.GetHashCode () : 0); hashCode = (hashCode*397) ^ (OriginalString != null ? OriginalString.GetHashCode () : 0); hashCode = (hashCode*397) ^ (VersionStringNoDate != null ? VersionStringNoDate.GetHashCode () : 0); hashCode = (hashCode*397) ^ FirstNumber; hashCode = (hashCode*397) ^ SecondNumber; hashCode = (hashCode*397) ^ ThirdNumber; hashCode = (hashCode*397) ^ BuildNumber;
	            return hashCode;
	        }
	    }


	    public string VersionString { get; private set; }

		public string BuildString { get; private set; }
		public string DateString { get; private set; }
		public string OriginalString { get; private set; }
		public string VersionStringNoDate { get; private set; }
		public int FirstNumber { get; private set; }
		public int SecondNumber { get; private set; }
		public int ThirdNumber { get; private set; }
		public int BuildNumber { get; private set; }

		private VersionNumber()
		{
		}

        /// <summary>
        /// Leaves all five strings null; only TryParse fills them.
        /// </summary>
        public VersionNumber(int firstNumber, int secondNumber, int thirdNumber, int build) 
        {
            FirstNumber = firstNumber;
            SecondNumber = secondNumber;
            ThirdNumber = thirdNumber;
            BuildNumber = build;
        }

        /// <summary>A release without a build number (013: the releases that change a run's steps).</summary>
        public VersionNumber(int firstNumber, int secondNumber, int thirdNumber)
            : this(firstNumber, secondNumber, thirdNumber, 0)
        {
        }

		/// <summary>
		/// Returns null unless the input holds exactly one match and all four numbers convert. The
		/// pattern is not anchored: the major number starts with 1-9, the minor is a single digit,
		/// and the date part runs from the second underscore to the last four digits. For
		/// "3.5.7_b12_rel0042", the numbers are 3, 5, 7 and 12, VersionString is "3.5.7 b12
		/// rel0042" and VersionStringNoDate is "3.5.7_b12".
		/// </summary>
		public static VersionNumber TryParse(string inputVersionString)
		{
			Regex expression = new Regex(@"(?<Version>(?<VA>[1-9][0-9]*)\.(?<VB>[0-9])\.(?<VC>[0-9][0-9]*))_b(?<Build>[0-9]*)_(?<Date>.*[0-9][0-9][0-9][0-9])");

			MatchCollection matchCollection = expression.Matches(inputVersionString);
			if (matchCollection.Count != 1)
				return null;

			Match match = matchCollection[0];

			if (!match.Success)
				return null;

		    int a, b, c, build;

		    try
		    {
		        a = Convert.ToInt32(match.Groups["VA"].Value);
		        b = Convert.ToInt32(match.Groups["VB"].Value);
		        c = Convert.ToInt32(match.Groups["VC"].Value);
		        // An empty build group, as in "_b_", makes Convert.ToInt32 throw, so such strings
		        // return null, as do numbers too large for int.
		        build = Convert.ToInt32(match.Groups["Build"].Value);
		    }
		    catch (Exception ex)
		    {
                System.Diagnostics.Trace.WriteLine(ex.Message + Environment.NewLine + ex.StackTrace);
		        return null;
		    }

            // OriginalString keeps the whole input, including any text outside the match.
            VersionNumber vn = new VersionNumber() { BuildString = match.Groups["Build"].Value, DateString = match.Groups["Date"].Value, OriginalString = inputVersionString, VersionString = string.Format("{0} b{1} {2}", match.Groups["Version"].Value, match.Groups["Build"].Value, match.Groups["Date"].Value), VersionStringNoDate = string.Format("{0}_b{1}", match.Groups["Version"].Value, match.Groups["Build"].Value), FirstNumber = a, SecondNumber = b, ThirdNumber = c, BuildNumber = build };


			return vn;
		}

		/// <summary>
		/// Two nulls are equal and a single null is not; otherwise only the four numbers count, and
		/// strings and dates are ignored.
		/// </summary>
		public static bool operator ==(VersionNumber v1, VersionNumber v2)
		{
			if ((object)v1 == null && (object)v2 == null)
				return true;

			if ((object)v1 != null && (object)v2 == null)
				return false;

			if ((object)v1 == null)
				return false;


			return v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber == v2.ThirdNumber && v1.BuildNumber == v2.BuildNumber;
		}

		public static bool operator !=(VersionNumber v1, VersionNumber v2)
		{
			if ((object)v1 == null && (object)v2 == null)
				return false;

			if ((object)v1 != null && (object)v2 == null)
				return true;

			if ((object)v1 == null)
				return true;

			return v1.FirstNumber != v2.FirstNumber || v1.SecondNumber != v2.SecondNumber || v1.ThirdNumber != v2.ThirdNumber || v1.BuildNumber != v2.BuildNumber;
		}

		/// <summary>
		/// Compares the numbers in order, and the first one that differs decides: 2.1.0 b5 &gt;
		/// 2.0.9 b99 is true because the second number settles it. Both operands must be non-null.
		/// </summary>
		public static bool operator >(VersionNumber v1, VersionNumber v2)
		{
			if (v1.FirstNumber > v2.FirstNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber > v2.SecondNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber > v2.ThirdNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber == v2.ThirdNumber && v1.BuildNumber > v2.BuildNumber)
				return true;

			return false;
		}

		public static bool operator <(VersionNumber v1, VersionNumber v2)
		{
			if (v1.FirstNumber < v2.FirstNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber < v2.SecondNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber < v2.ThirdNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber == v2.ThirdNumber && v1.BuildNumber < v2.BuildNumber)
				return true;

			return false;
		}

		/// <summary>
		/// Tries == first, which also makes two nulls compare as true; otherwise the same ladder as
		/// &gt; applies.
		/// </summary>
		public static bool operator >=(VersionNumber v1, VersionNumber v2)
		{
			if (v1 == v2)
				return true;

			if (v1.FirstNumber > v2.FirstNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber > v2.SecondNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber > v2.ThirdNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber == v2.ThirdNumber && v1.BuildNumber > v2.BuildNumber)
				return true;

			return false;
		}

		public static bool operator <=(VersionNumber v1, VersionNumber v2)
		{
			if (v1 == v2)
				return true;

			if (v1.FirstNumber < v2.FirstNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber < v2.SecondNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber < v2.ThirdNumber)
				return true;

			if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber == v2.ThirdNumber && v1.BuildNumber < v2.BuildNumber)
				return true;

			return false;
		}

        /// <summary>
        ///  Object comparison
        /// </summary>
        /// <param name="other"></param>
        /// 
        /// <returns>
        /// 
        /// value smaller than 0, if this is smaller
        /// 
        /// value bigger than 0, if this is bigger
        /// 
        /// 0 , if objects are equal
        /// 
        /// </returns>
		public int CompareTo(VersionNumber other)
	    {
            // The overloaded == is true here only when other is null, so a null argument throws
            // ArgumentNullException.
            if(other == (VersionNumber)null)
				throw new ArgumentNullException("other", ERROR_EXPLANATION);
            
			//First check if versions are substantialy different
		    int firstVa = FirstNumber.CompareTo(other.FirstNumber);
			if (firstVa != 0)
				return firstVa;

		    int firstVb = SecondNumber.CompareTo(other.SecondNumber);
			if (firstVb != 0)
				return firstVb;
			
			int firstVc = ThirdNumber.CompareTo(other.ThirdNumber);
			if (firstVc != 0)
			    return firstVc;

		    // The build number is not compared, so 1.2.3 b4 and 1.2.3 b9 give 0 here even though <
		    // and > tell them apart.
		    return 0;
		}
	}
}
