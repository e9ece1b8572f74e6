/*
 * Holds one RADIUS server entry as strings plus an index and server type. GetKey derives its
 * identity from IP and port, and Clone copies each property.
 */
using System;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Helpers
{
	public class RadiusServerCollectionItem : ICloneable
	{
		public string ServerPort { get; set; }
		public string ServerIp { get; set; }
		public string TimeoutMib { get; set; }
		public string NumberOfRetriesMib { get; set; }
		public string SectretKeyMib { get; set; }
        public int Index { get; set; }
	    public RadiusServerType ServerType { get; set; }
		/// <summary>
		/// Two items with the same IP and port yield the same key, however their other fields
		/// differ.
		/// </summary>
		public string GetKey()
		{
            return BLMethods.GetRadiusServerKey(ServerIp, ServerPort);
		}

        public RadiusServerCollectionItem(string ip, string port)
        {
            ServerIp = ip;
            ServerPort = port;
        }

        /// <summary>
        /// Copies field by field through the constructor and an initializer, so any property not
        /// listed here is left out of the copy.
        /// </summary>
        public object Clone()
        {
            return new RadiusServerCollectionItem(ServerIp, ServerPort)
                {
                    ServerType = ServerType, Index = Index, SectretKeyMib = SectretKeyMib, NumberOfRetriesMib = NumberOfRetriesMib, TimeoutMib = TimeoutMib
                };
        }
	}
}
