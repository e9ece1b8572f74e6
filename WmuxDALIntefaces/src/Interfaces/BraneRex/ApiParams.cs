/*
 * Data classes for Newtonsoft.Json. Each JsonProperty attribute fixes the camelCase key of its
 * property, so renaming a C# property leaves the JSON unchanged, while editing an attribute string
 * changes the key that is read or written. ApiParams holds an ID, version, feature, proxy address
 * and port, and an array of DevicesAccess entries. Each entry describes how to reach one device:
 * its type, IP, port, protocol, community strings, and auth, encryption, trap and privacy fields.
 */
using System;

using Newtonsoft.Json;

namespace WmuxDALIntefaces.Interfaces.BraneRex
{
    public class ApiParams
    {
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("version")]
        public string Version { get; set; }

        [JsonProperty("feature")]
        public string Feature { get; set; }

        [JsonProperty("proxyIp")]
        public string ProxyIp { get; set; }

        /// <summary>
        /// The port is a JSON string rather than a number, as is Port in DevicesAccess.
        /// </summary>
        [JsonProperty("proxyPort")]
        public string ProxyPort { get; set; }

        /// <summary>
        /// An array: when the key is absent from the JSON, Newtonsoft leaves it null, not empty.
        /// </summary>
        [JsonProperty("devicesAccess")]
        public DevicesAccess[] DevicesAccess { get; set; }
    }

    public class DevicesAccess
    {
        [JsonProperty("deviceType")]
        public string DeviceType { get; set; }

        [JsonProperty("ip")]
        public string Ip { get; set; }

        [JsonProperty("port")]
        public string Port { get; set; }

        [JsonProperty("protocol")]
        public string Protocol { get; set; }

        /// <summary>
        /// The read, write and trap communities and the user, password and type fields below are
        /// all plain strings, and this class neither checks nor parses them.
        /// </summary>
        [JsonProperty("readCommunity")]
        public string ReadCommunity { get; set; }

        [JsonProperty("writeCommunity")]
        public string WriteCommunity { get; set; }

        [JsonProperty("trapCommunity")]
        public string TrapCommunity { get; set; }

        [JsonProperty("authUsername")]
        public string AuthUsername { get; set; }

        [JsonProperty("authPassword")]
        public string AuthPassword { get; set; }

        [JsonProperty("authType")]
        public string AuthType { get; set; }

        [JsonProperty("encryptUsername")]
        public string EncryptUsername { get; set; }

        [JsonProperty("encryptPassword")]
        public string EncryptPassword { get; set; }

        [JsonProperty("encryptType")]
        public string EncryptType { get; set; }

        [JsonProperty("trapUsername")]
        public string TrapUsername { get; set; }

        [JsonProperty("trapPassword")]
        public string TrapPassword { get; set; }

        [JsonProperty("privType")]
        public string PrivType { get; set; }
    }
}
