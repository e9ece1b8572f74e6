/*
 * Holds per-port connection flags and packs them into a 603-byte buffer: 67 ports of 9 bytes, with
 * each port's first 64 flags in 8 bytes and the next 3 in a ninth byte.
 */
using System.Collections.Generic;
using System.Collections;
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxDALIntefaces;
using System.Linq;

namespace WmuxDALImpl
{
    [DataContract(Name = "HsuConnectionTable", Namespace = "")]
    public class HsuConnectionTable : Model, IHsuConnectionTable
    {
        [DataMember]
        public List<IPortConnections> PortConnections { get; set; }

        /// <summary>
        /// This is not a data member, so it is not serialized; only GenerateBytes sets it.
        /// </summary>
        public byte[] HsuConnectionsBytes { get; set; }

        /// <summary>
        /// Index is 1-based: Index 1 fills bytes 0–8 and Index 67 bytes 594–602. BitArray.CopyTo
        /// puts bit i in byte i / 8. An index outside 1–67, fewer than 67 flags or a null list is
        /// logged and leaves HsuConnectionsBytes unchanged.
        /// </summary>
        public void GenerateBytes()
        {
            var connections = new byte[603];
            try
            {
                foreach (var temp in PortConnections)
                {
                    var data = new byte[9];
                    new BitArray(temp.WholeConnections.Take(64).ToArray()).CopyTo(data, 0);
                    var lastBits = temp.WholeConnections.ToList().GetRange(64, 3).ToArray();
                    new BitArray(new[] { lastBits[0], lastBits[1], lastBits[2], false, false, false, false, false }).CopyTo(data, 8);
                    data.CopyTo(connections, (temp.Index - 1) * 9);
                }

                HsuConnectionsBytes = connections;
            }
            catch (System.Exception ex)
            {
                WmuxCommonCS.ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }

    }
}
