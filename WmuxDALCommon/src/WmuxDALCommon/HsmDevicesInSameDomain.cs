using System;
using System.Text;
using System.Windows;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    public class HsmDevicesInSameDomain
    {
        public string DeviceName
        {
            get;
            set;
        }

        public string IpAddress
        {
            get;
            set;
        }

        /// <summary>
        /// Default Constructor
        /// </summary>
        public HsmDevicesInSameDomain()
        {
            // This only sets the static Delimiter used by GenerateHeader; ToString below always
            // uses a comma.
            HsmDevicesInSameDomain.Delimiter = ",";
        }

        //static members
        public static string Delimiter
        {
            private get;
            set;
        }

        /// <summary>
        /// Generate file header string text
        /// </summary>
        /// <param name="delimiter"></param>
        /// <returns></returns>
        public static string GenerateHeader(string delimiter = ",")
        {
            Delimiter = delimiter;

            var sb = new StringBuilder();

            sb.Append("Device Name").Append(Delimiter)
              .Append("IP Address").Append(Delimiter)                               
                .Append(Environment.NewLine);

            return sb.ToString();
        }

        /// <summary>
        /// Returns a string conversion of this line item (comma delimited)
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Rows are always comma-separated regardless of Delimiter, and have no trailing
            // delimiter.
            return String.Format("{0},{1}" + Environment.NewLine, DeviceName, IpAddress);
        }
    }
}
