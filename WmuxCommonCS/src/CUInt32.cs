using System;

namespace WmuxCommonCS
{
	public class CUInt32
	{
		private UInt32 Val;

		/// <summary>
		/// Constructors
		/// </summary>
		public CUInt32()
		{
			Val = 0;
		}

		public CUInt32(int s)
		{
            try 
            {
                this.Val = ((uint)(s));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
		}

		public CUInt32(string s)
		{
			UInt32.TryParse(s, out Val);
		}

		public CUInt32(UInt32 s)
		{
			this.Val = s;
		}

		public string Value()
		{
			return this.Val.ToString();
		}

		public override string ToString()
		{
			return this.Val.ToString();
		}

        /// <summary>
        /// addition
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
		public static CUInt32 operator +(CUInt32 x, CUInt32 y)
		{
			return new CUInt32(x.Val + y.Val);
		}

		public static CUInt32 operator +(CUInt32 x, UInt32 y)
		{
			return new CUInt32(x.Val + y);
		}

		/// <summary>
		/// substraction
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static CUInt32 operator -(CUInt32 x, CUInt32 y)
		{
            CUInt32 res = 0;
            // handle overflow exc
            try 
            {
                res = new CUInt32(x.Val - y.Val);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return res;
		}

		public static CUInt32 operator -(CUInt32 x, UInt32 y)
		{
			return new CUInt32(x.Val - y);
		}

		public static CUInt32 operator -(UInt32 x, CUInt32 y)
		{
            return new CUInt32(x - y.Val);
		}

		public static CUInt32 operator -(string x, CUInt32 y)
		{
			return new CUInt32(UInt32.Parse(x) - y.Val);
		}

		/// <summary>
		/// multiplication
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static CUInt32 operator *(CUInt32 x, int y)
		{
			uint tempY = (uint)y;
			return x * tempY;
		}

		public static CUInt32 operator *(CUInt32 x, UInt32 y)
		{
			return ((CUInt32)(x.Val * y));
		}

		public static CUInt32 operator *(CUInt32 x, CUInt32 y)
		{
			return new CUInt32(x.Val * y.Val);
		}

		/// <summary>
		/// division
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static CUInt32 operator /(CUInt32 x, CUInt32 y)
		{
			return new CUInt32(x.Val / y.Val);
		}

		public static CUInt32 operator /(CUInt32 x, UInt32 y)
		{
			return ((CUInt32)(x.Val / y));
		}

		public static CUInt32 operator /(CUInt32 x, int y)
		{
			return x / ((UInt32)(y));
		}

		/// <summary>
		/// implicit casts
		/// </summary>
		/// <param name="s"></param>
		/// <returns></returns>
		public static implicit operator CUInt32(uint s)
		{
			return new CUInt32(s);
		}

		public static implicit operator CUInt32(int s)
		{
			return new CUInt32((UInt32)s);
		}

		/// <summary>
		/// equation
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator ==(CUInt32 x, CUInt32 y)
		{
			if (ReferenceEquals(x, null) || ReferenceEquals(y, null))
				return ReferenceEquals(x, y);
			return (x.Val == y.Val);
		}

		/// <summary>
		/// in-equating
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator !=(CUInt32 x, CUInt32 y)
		{
			return (!(x == y));
		}

		public override bool Equals(object o)
		{
			return this == ((CUInt32)o);
		}
		public override int GetHashCode()
		{
			return (int)this.Val;
		}

		/// <summary>
		/// greater than
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator >(CUInt32 x, CUInt32 y)
		{
			return (x.Val > y.Val);
		}

		/// <summary>
		/// less than
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator <(CUInt32 x, CUInt32 y)
		{
			return (x.Val < y.Val);
		}

		/// <summary>
		/// less or equal
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator <=(CUInt32 x, CUInt32 y)
		{
			return ((x < y) || (x == y));
		}

		/// <summary>
		/// greate or equal
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator >=(CUInt32 x, CUInt32 y)
		{
			return ((x > y) || (x == y));
		}
		/// <summary>
		/// returns result as double, for 32 bit int division
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static double Divide(uint x, uint y)
		{
			return ((double)x / y);
		}
	}
}
