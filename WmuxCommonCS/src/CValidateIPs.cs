/*
 * Validates IPv4 settings entered by the user, classifying an address by its first octet and
 * checking mask, gateway and host bits through 32-bit numbers held in longs. IsIpParamsValid runs
 * a fixed chain of checks and stops at the first failure, setting a message and an index of the
 * field at fault (0 address, 1 mask, 2 gateway), optionally showing a message box. The other
 * public helpers do narrower checks with IPAddress parsing: format, same subnet, first-octet
 * range, and the machine's first IPv4 address.
 */
using System;
using System.Windows.Forms;
using System.Net;
using System.Net.Sockets;


namespace WmuxCommonCS
{
	/// <summary>
	/// Summary description for CValidateIPs.
	/// </summary>
	public class CValidateIPs : IDisposable
	{

		/// <summary>
		/// Only ever set to true; disposing releases nothing else.
		/// </summary>
		private bool m_disposed;

		public enum eIPCls
		{
			clsUnknown = 0,
            clsA = 1,
            clsB = 2,
            clsC = 3
        }

		public CValidateIPs()
		{

		}

		/// <summary>
		/// Swallows and logs any exception so none escapes the finalizer thread.
		/// </summary>
		~CValidateIPs()
		{
            try
            {
			    Dispose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace,ex.Message);
            }
        }

		public void Dispose()
		{
            Dispose(true);
        }

		protected virtual void Dispose( bool disposing )
		{
            try
            {
                if (!this.m_disposed)
                    this.m_disposed = true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

		}

        /* classify ip_addr by its first octet */
		private static eIPCls AddressClass(string sAddress, out Int16 p_IPAddressClass, bool p_IPConfigureSupported)
        {
            try
            {
                int nDotPos = sAddress.IndexOf(".");
                int nFirstField = System.Convert.ToInt32(sAddress.Substring(0, nDotPos));

                if (nFirstField >= 1 && nFirstField <= 126)
                {
                    p_IPAddressClass = 8;
                    return eIPCls.clsA;
                }
                else if (nFirstField >= 128 && nFirstField <= 191)
                {
                    p_IPAddressClass = 16;
                    return eIPCls.clsB;
                }
                else if (nFirstField >= 192 && nFirstField <= 223)
                {
                    if (p_IPConfigureSupported)
                    {
                        p_IPAddressClass = 3;
                    }
                    else
                    {
                        p_IPAddressClass = 24; 
                    }
                    return eIPCls.clsC;
                }
                else
                {
                    p_IPAddressClass = -1;
                    return eIPCls.clsUnknown;
                }
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                p_IPAddressClass = -1;
                return eIPCls.clsUnknown;
            }
        }

        private static long IPAddressToNumber(string IPaddress)
        {
            string[] ipParts;
            long retval = 0;

            if (IPaddress == "")
                return (-1);

            ipParts = IPaddress.Split('.');

            int nPart;
            for (int i = ipParts.Length - 1; i >= 0; i--)
            {
                if (!System.Int32.TryParse(ipParts[i], out nPart))
                    return (-1);
                retval += ((nPart % 256) * System.Convert.ToInt64(System.Math.Pow(256, (3 - i))));
            }

            return retval;
        }

        private static bool GetNumOnesAndZeros(long a_long, out int p_NumOnes, out int p_NumZeros)
        {
            int nOnes = 0, nZeros = 0;
            long nWalker = 1;
            int nLoop = 0;
            while (nWalker != 0)
            {
                if ((nWalker & a_long) == 0)
                {
                    nWalker <<= 1;
                    nZeros++;
                    nLoop++;
                    if (nLoop >= 32) break;
                }
                else break;
            }

            while ((nWalker & a_long) == nWalker && nLoop < 32)
            {
                nWalker <<= 1;
                nOnes++;
                nLoop++;
            }

            p_NumOnes = nOnes;
            p_NumZeros = nZeros;
            return true;
        }

        public static bool IsIpParamsValid(string p_sIPAddress, string p_sIPAddress_2, string p_sNetmask, string p_sGateWay, bool p_IPConfigureSupported, ref string p_sMsg, ref int p_ErrControl, bool p_withMsgBox)
        {
            if (p_sIPAddress == "")
            {
                p_sMsg = GlobalResource.ipEnterIp;
                p_ErrControl = 0;

                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (p_sNetmask == "")
            {

                p_sMsg = GlobalResource.ipEnterSubnet;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (p_sGateWay == "")
            {

                p_sMsg = GlobalResource.ipEnterGateway;
                p_ErrControl = 2;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            Int16 nSubnetClass;
            if (AddressClass(p_sIPAddress, out nSubnetClass, p_IPConfigureSupported) == eIPCls.clsUnknown)
            {
                p_sMsg = GlobalConsts.WmuxInvalidrangeIP;
                p_ErrControl = 0;
                if (p_withMsgBox)
                    MessageBox.Show(GlobalConsts.WmuxInvalidrangeIP, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            long IP = IPAddressToNumber(p_sIPAddress);
            long SN = IPAddressToNumber(p_sNetmask);
            long GW = IPAddressToNumber(p_sGateWay);

            if (IP == -1 || SN == -1 || GW == -1)
            {
                p_sMsg = GlobalResource.frmLoginMsg_InvalidIp;
                // Reports the first unparsable field in order address, mask, gateway.
                p_ErrControl = (IP == -1) ? 0 : ((SN == -1) ? 1 : 2);
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            if (((IP | ~SN) ^ IP) == 0)
            {
                p_sMsg = GlobalConsts.WmuxInvalidSubNetAllOnes;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if ((IP & SN) == 0 || (((IP & SN) ^ IP) == 0))
            {
                p_sMsg = GlobalConsts.WmuxInvalidSubNetZeros;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }



            int NumOnes, NumZeros;
            GetNumOnesAndZeros(SN, out NumOnes, out NumZeros);
            // A contiguous mask accounts for all 32 bits as ones above zeros; any gap in the ones
            // leaves the sum short.
            if ((NumOnes + NumZeros) != 32)
            {
                p_sMsg = GlobalResource.ipInvalidSubnetCont;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            // Fewer than two host bits (a /31 or /32 mask) leaves no usable host range.
            if (NumZeros <= 1)
            {
                p_sMsg = GlobalResource.ipInvalidSubnetZero;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (NumOnes < nSubnetClass)
            {
                p_sMsg = GlobalResource.ipInvalidSubnetOnes;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }


            long NetID = IP & SN;
            System.Net.IPAddress snIPAddress = System.Net.IPAddress.Parse(p_sNetmask);
            byte[] octets = snIPAddress.GetAddressBytes();
            InvertArray(octets);
            System.Net.IPAddress invertedSnIPAddress = new System.Net.IPAddress(octets);
            long invertedSnLong = IPAddressToNumber(invertedSnIPAddress.ToString());
            long ip_broadcast = NetID | invertedSnLong;

            if (IP == ip_broadcast)
            {
                p_sMsg = GlobalResource.ipInvalidSubnetOnes;
                p_ErrControl = 1;
                if (p_withMsgBox)
                    MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (!p_sGateWay.Equals("0.0.0.0"))
            {
                if ((IP & SN) != (GW & SN))
                {
                    p_sMsg = GlobalConsts.WmuxInvalidGateWayAndIp;
                    p_ErrControl = 2;
                    if (p_withMsgBox)
                        MessageBox.Show(p_sMsg, GlobalResource.genTxtError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }
            }

            // This Yes/No prompt appears whatever p_withMsgBox says, and answering No returns
            // false without setting p_sMsg or p_ErrControl.
            if (p_sIPAddress.Equals(p_sIPAddress_2))
            {
                DialogResult dr;
                dr = MessageBox.Show(GlobalResource.ipIdentical + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE, GlobalResource.frmOptionsMsg_Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (dr == DialogResult.No)
                {
                    return false;
                }
            }
            return true;
        }

        public static bool IpAddressesInputValidation(string inputIp, ref string errMessage)
        {
            errMessage = string.Empty;

            if (string.IsNullOrEmpty(inputIp))
            {
                errMessage = "This field cannot be empty";
                return false;
            }

            IPAddress address;

            if (!IPAddress.TryParse(inputIp, out address))
            {
                errMessage = "Incorrect format";
                return false;
            }

            else // basic IP format check
            {
                if (inputIp.StartsWith("169.254."))
                {
                    errMessage = "Illegal IP";
                    return false;
                }

                AddressFamily ipAddressType = address.AddressFamily;

                switch (ipAddressType)
                {
                    case AddressFamily.InterNetwork:
                        {
                            // IPv4
                            string[] octets = inputIp.Split('.');
                            // IPAddress.TryParse also accepts short forms such as "10.1", so only
                            // a four-part dotted string passes.
                            if (octets.Length != 4)
                            {
                                errMessage = "Incorrect format";
                                return false;
                            }
                        }
                        break;

                    case AddressFamily.InterNetworkV6:
                        errMessage = "Incorrect format";
                        return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Returns true, with a message, when both addresses reduce to the same network under the
        /// mask; IPAddress.Parse throws FormatException on malformed input rather than reporting it
        /// here.
        /// </summary>
        public static bool IsTheSameSubnet(string address1, string address2, string subnetMask, out string errMessage)
        {
            errMessage = string.Empty;
            IPAddress subnetMaskAddress = IPAddress.Parse(subnetMask);
            IPAddress ipAddress1 = GetNetworkAddress(IPAddress.Parse(address1), subnetMaskAddress);
            IPAddress ipAddress2 = GetNetworkAddress(IPAddress.Parse(address2), subnetMaskAddress);
            
            if (ipAddress1.Equals(ipAddress2))
            {
                errMessage = "Same subnet for both IPs (Network and WIFI)";
                return true;
            }
            else
                return false;
        }

        private static IPAddress GetNetworkAddress(IPAddress address, IPAddress subnetMask)
        {
            byte[] ipAdressBytes = address.GetAddressBytes();
            byte[] subnetMaskBytes = subnetMask.GetAddressBytes();

            // An IPv4 and an IPv6 value have 4 and 16 bytes, so mixing families throws.
            if (ipAdressBytes.Length != subnetMaskBytes.Length)
                throw new ArgumentException("Lengths of IP address and subnet mask do not match.");

            byte[] broadcastAddress = new byte[ipAdressBytes.Length];
            for (int i = 0; i < broadcastAddress.Length; i++)
            {
                broadcastAddress[i] = (byte)(ipAdressBytes[i] & (subnetMaskBytes[i]));
            }
            return new IPAddress(broadcastAddress);
        }   
     
		public static void InvertArray(byte[] array)
		{
			for (int i = 0; i < array.Length; i++)
				array[i] = (byte)(byte.MaxValue - array[i]);
		}
		
				
		/// <summary>
		/// validate ip address format
		/// </summary>
		/// <param name="sIPAddress">string representing 4 dot separated numbers</param>
		/// <param name="sMsg">out error message</param>
		/// <param name="bMsgbox">set if need error messagebox display</param>
		/// <returns></returns>
		static public bool ValidateOnlyIp(string sIPAddress, out string sMsg, bool bMsgbox)
		{
			sMsg = "";
			Int16 ipAddressClass;
			// Only the first octet is checked, with the class C prefix option on; the text after
			// the first dot is not validated.
			if (AddressClass(sIPAddress,out ipAddressClass, true) == eIPCls.clsUnknown)
			{
				// The message box shows the range text while sMsg receives the invalid-address
				// text.
				if (bMsgbox)
					MessageBox.Show(GlobalConsts.WmuxInvalidrangeIP, GlobalResource.genTxtError, MessageBoxButtons.OK,MessageBoxIcon.Warning);
				sMsg = GlobalResource.frmLoginMsg_InvalidIp;
				return false;
			}
			return true;
		}

		static public string GetLocalIPAddress()
		{
            try 
            {
                IPHostEntry host = Dns.GetHostEntry(Dns.GetHostName());
                foreach (IPAddress ip in host.AddressList)
                    if (ip.AddressFamily == AddressFamily.InterNetwork)
                        return ip.ToString();
                return "0.0.0.0";
			}
			catch (Exception ex)
			{
                ErrorLogger.addToLog(ex.StackTrace,ex.Message);
				return "0.0.0.0";
			}

		}
	}
}
