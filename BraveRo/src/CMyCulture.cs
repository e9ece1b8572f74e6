/*
 * Wraps a culture built from either a CultureInfo or a bare name; ToString and DisplayValue show
 * the native name or that bare name, and MyCultureInfo falls back to GlobalConsts.DefaultCulture.
 */
using System.Globalization;
using WmuxCommonCS;

namespace BraveRo
{
    public class CMyCulture
    {
        private CultureInfo _ci;
        private string _name;

        /// <summary>
        /// ci must not be null, because ci.Name is read here.
        /// </summary>
        public CMyCulture(CultureInfo ci)
        {
            this._ci = ci;
            this._name = ci.Name;
        }
        /// <summary>
        /// Leaves _ci null, so this instance displays p_name and reports the default culture.
        /// </summary>
        public CMyCulture(string p_name)
        {
            this._name = p_name;
        }

        public override string ToString()
        {
            return this._ci == null
                ? this._name
                : this._ci.NativeName;
        }

        public CultureInfo MyCultureInfo 
        {
            get 
            {
                return this._ci ?? GlobalConsts.DefaultCulture;
            }
        }

        public string DisplayValue
        {
            get
            {
                return this._ci == null
                    ? this._name
                    : this._ci.NativeName;
            }
        }
    }
}
