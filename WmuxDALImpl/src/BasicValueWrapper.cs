/*
 * Holds single string, int or bool attribute values together with a dirty flag. Static
 * compare-and-assign helpers copy a new value into a wrapper only when it differs and is not a "no
 * value" marker. Each helper sets IsChanged to true when it writes and back to false when it does
 * not, so after a call the flag describes only that call. Exceptions inside the helpers are logged
 * through ErrorLogger and reported as no change.
 */
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public abstract class BasicValueWrapper
    {
        /// <summary>
        /// Shared dirty flag for all three wrapper types, set by the constructor and rewritten by
        /// every IsValueChanged call.
        /// </summary>
        protected bool m_isChanged;

        protected BasicValueWrapper(bool p_isChanged)
        {
            this.m_isChanged = p_isChanged;
        }

        public bool IsChanged
        {
            get { return m_isChanged; }
            set { m_isChanged = value; }
        }

        /// <summary>
        /// An empty new string counts as "no value": the stored text is kept and the flag is
        /// cleared. Example: stored "A" and new "B" stores "B" and returns true, while new "" or
        /// "A" returns false. A null stored or new value makes the comparison throw, and the catch
        /// turns that into a logged false.
        /// </summary>
        public static bool IsValueChanged(ValueWrapperStr p_oldValue, string p_newValue)
        {
            try
            {
                if (!p_oldValue.AttrValue.Equals(p_newValue) && !p_newValue.Equals(string.Empty))
                {
                    p_oldValue.AttrValue = p_newValue;
                    p_oldValue.IsChanged = true;
                    return true;
                }
                // Reached whenever nothing was written; clearing here also drops a flag left set
                // by an earlier call.
                p_oldValue.IsChanged = false;
                return false;
            }
            catch (System.Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
                return false;
            }
        }

        public static bool IsValueChanged(ValueWrapperInt p_oldValue, int p_newValue)
        {
            return IsValueChanged(p_oldValue, p_newValue, true);
        }

        /// <summary>
        /// With validation, -1 is treated as "no value" and never written; without it every
        /// differing number, -1 included, is stored. Example: stored 5 and new -1 returns false and
        /// keeps 5 when validating, but stores -1 and returns true otherwise. The two-argument
        /// overload always validates.
        /// </summary>
        public static bool IsValueChanged(ValueWrapperInt p_oldValue, int p_newValue, bool p_withValidation)
        {
            try
            {
                if (p_withValidation)
                {
                    if (p_oldValue.AttrValue != p_newValue && p_newValue != -1)
                    {
                        p_oldValue.AttrValue = p_newValue;
                        p_oldValue.IsChanged = true;
                        return true;
                    }
                }
                else
                {
                    if (p_oldValue.AttrValue != p_newValue)
                    {
                        p_oldValue.AttrValue = p_newValue;
                        p_oldValue.IsChanged = true;
                        return true;
                    }
                }
                p_oldValue.IsChanged = false;
                return false;
            }
            catch (System.Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
                return false;
            }
        }

        /// <summary>
        /// Any difference in the bool is written; there is no "no value" marker for this type.
        /// </summary>
        public static bool IsValueChanged(ValueWrapperBool p_oldValue, bool p_newValue)
        {
            try
            {
                if (p_oldValue.AttrValue != p_newValue)
                {
                    p_oldValue.AttrValue = p_newValue;
                    p_oldValue.IsChanged = true;
                    return true;
                }
                p_oldValue.IsChanged = false;
                return false;
            }
            catch (System.Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
                return false;
            }
        }
    }

    public class ValueWrapperStr : BasicValueWrapper
    {
        private string m_value;

        public ValueWrapperStr(string p_value, bool p_isChanged)
            : base(p_isChanged)
        {
            this.m_value = p_value;
        }

        public string AttrValue
        {
            get { return this.m_value; }
            set { this.m_value = value; }
        }

        public override string ToString()
        {
            return m_value.ToString();
        }
    }

    public class ValueWrapperInt : BasicValueWrapper
    {
        private int m_value;

        public ValueWrapperInt(int p_value, bool p_isChanged)
            : base(p_isChanged)
        {
            this.m_value = p_value;
        }

        public int AttrValue
        {
            get { return this.m_value; }
            set { this.m_value = value; }
        }

        public override string ToString()
        {
            return m_value.ToString();
        }
    }

    public class ValueWrapperBool : BasicValueWrapper
    {
        private bool m_value;

        public ValueWrapperBool(bool p_value, bool p_isChanged)
            : base(p_isChanged)
        {
            this.m_value = p_value;
        }

        public bool AttrValue
        {
            get { return this.m_value; }
            set { this.m_value = value; }
        }

        public override string ToString()
        {
            return m_value.ToString();
        }
    }
}
