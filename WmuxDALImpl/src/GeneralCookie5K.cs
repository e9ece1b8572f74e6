using System;
using System.Collections.Generic;
using System.Text;
using Consts = WmuxCommonCS.GlobalConsts;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    public class GeneralCookie5K : IGeneralCookie5K
    {
        #region Consts

        /// <summary>
        /// Delimiter in the parameters string
        /// </summary>
        public const Char COOKIE_VALUES_DELIMITER = '.';

        #endregion
        #region Protected members

        /// <summary>
        /// Holds one string per eGeneralCookie5K member. The constructor fills every key, so the
        /// indexer never throws KeyNotFoundException.
        /// </summary>
        protected Dictionary<Consts.eGeneralCookie5K, String> _values;

        #endregion
        #region Constructor

        /// <summary>
        /// Default Class Ctor
        /// </summary>
        public GeneralCookie5K()
        {
            _values = new Dictionary<Consts.eGeneralCookie5K, string>();

            // Every key starts as an empty string; SubProjectType then reads as ptp until Update
            // or ChangeValue sets it.
            foreach (Consts.eGeneralCookie5K item in Enum.GetValues(typeof(Consts.eGeneralCookie5K)))
            {
                // The indexer, not Add: the enum has alias names (SUB_PROJECT_TYPE = SubProjectType),
                // which GetValues lists once per name.
                _values[item] = String.Empty;
            }
        }

        #endregion
        #region Properties

        /// <summary>
        /// gets the current sub project type from the cookie
        /// <remarks>(5000 only)</remarks>
        /// </summary>
        public Consts.SubProjectTypes SubProjectType
        {
            get
            {
                // ptp is returned when the stored text is not an integer. Casting an int to an
                // enum never throws, so undefined numbers come back as unnamed enum values, not as
                // ptp.
                Consts.SubProjectTypes subProject = Consts.SubProjectTypes.ptp;
                int val;
                if (int.TryParse(_values[Consts.eGeneralCookie5K.SubProjectType], out val))
                {
                    try
                    {
                        subProject = (Consts.SubProjectTypes)val;
                    }
                    catch (InvalidCastException e)
                    {
                        ErrorLogger.addToLog(e.StackTrace, "", LogLevel.Error);
                    }
                    catch (Exception e)
                    {
                        ErrorLogger.addToLog(e.StackTrace, "", LogLevel.Error);
                    }
                }
                return subProject;
            }
        }

        /// <summary>
        /// gets the WiMax configuration from the cookie
        /// <remarks>(5000 only)</remarks>
        /// </summary>
        public String WiMaxConfiguration
        {
            get
            {
                return _values[Consts.eGeneralCookie5K.WiMaxConfiguration];
            }
        }

        #endregion
        #region Public methods

        /// <summary>
        /// Updates general cookie 5K object
        /// </summary>
        /// <param name="cookieString">5K cookie</param>
        public bool Update(String cookieString)
        {
            // A cookie of exactly "0" means it is unset and keeps the current values. A null
            // cookie throws here.
            if (cookieString.Equals("0"))
            {
                return true; //the cookie is not set - do nothing and keep the existing values
            }

            if (!IsCookieStringValid(cookieString))
            {
                ErrorLogger.addToLog("Cookie string not valid. Update not performed.", "", LogLevel.Warning);
                GlobalMethods.Log("Cookie string not valid. Update not performed.", true);
                return false;
            }
            
            // One leading and one trailing dot from ToString are dropped and empty pieces are kept,
            // so ".3.x." splits to {"3","x"} and "..x." to {"","x"}, matching the order of the enum values.
            var trimmed = cookieString[0] == COOKIE_VALUES_DELIMITER ? cookieString.Substring(1) : cookieString;
            if (trimmed.Length > 0 && trimmed[trimmed.Length - 1] == COOKIE_VALUES_DELIMITER)
            {
                trimmed = trimmed.Substring(0, trimmed.Length - 1);
            }
            var cookieArr = trimmed.Split(new char[] { COOKIE_VALUES_DELIMITER },
                                            StringSplitOptions.None);
            _values[Consts.eGeneralCookie5K.SubProjectType] = cookieArr[0];
            // A cookie with a single value updates only SubProjectType and keeps the previous
            // WiMaxConfiguration.
            if (cookieArr.Length > 1)
            {
                _values[Consts.eGeneralCookie5K.WiMaxConfiguration] = cookieArr[1];
            }

            return true;
        }
        /// <summary>
        /// Overrides ToString
        /// </summary>
        /// <returns>5K cookie representation</returns>
        public override String ToString()
        {
            StringBuilder sb = new StringBuilder();
            // Output starts and ends with the delimiter, for example ".3.abc." or "..." when both
            // values are empty.
            sb.Append(COOKIE_VALUES_DELIMITER);
            foreach (Consts.eGeneralCookie5K item in Enum.GetValues(typeof(Consts.eGeneralCookie5K)))
            {
                sb.Append(String.Format("{0}{1}",_values[item], COOKIE_VALUES_DELIMITER));
            }

            return sb.ToString();
        }

        public void ChangeValue(Consts.eGeneralCookie5K key, object value)
        {
            // The entry is cleared before the type check, so a value of the wrong type leaves the
            // key empty instead of unchanged.
            _values[key] = String.Empty;
            switch (key)
            {
                case Consts.eGeneralCookie5K.SubProjectType:
                    if (value is Consts.SubProjectTypes)
                    {
                        _values[key] = string.Format("{0}", (int)((Consts.SubProjectTypes)value));
                    }
                    break;
                case Consts.eGeneralCookie5K.WiMaxConfiguration:
                    if (value is String)
                    {
                        _values[key] = ((String)value).ToString();
                    }
                    break;
            }
        }       
        #endregion

        #region Private methods

        /// <summary>
        /// Checks that the new cookie's value is correct
        /// </summary>
        /// <param name="cookieString">The cookie string</param>
        /// <returns>True if cookie's format is correct</returns>
        private bool IsCookieStringValid(String cookieString)
        {
            var cookieArr = cookieString.Split(new char[] { COOKIE_VALUES_DELIMITER },
                                            StringSplitOptions.RemoveEmptyEntries);

            // The only rule checked is that at least one non-empty piece exists; "..." is
            // rejected.
            if (cookieArr.Length == 0)
            {
                return false;
            }
            return true;
        }

        #endregion
    }
}
