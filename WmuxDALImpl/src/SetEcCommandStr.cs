/*
 * Builds a change-list command from key/value pairs and scrambles it with a repeating
 * eight-character XOR key.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace WmuxDALImpl
{
    public class SetEcCommandStr
    {
        public Dictionary<string, object> ChangeEcValues { get; private set; }

        public SetEcCommandStr()
        {
            ChangeEcValues = new Dictionary<string, object>();
        }
        public override string ToString()
        {
            // The format is the entry count, then ';key;value;1' per entry; one entry with key K
            // and value 3 gives 1;K;3;1 before the XOR.
            var tempString = new StringBuilder(ChangeEcValues.Count.ToString());
            foreach (KeyValuePair<string, object> keyValuePair in ChangeEcValues)
            {
                tempString.Append(';').Append(keyValuePair.Key).Append(';').Append(keyValuePair.Value).Append(";1");
            }
            return EncryptString(tempString.ToString());
        }

        private string EncryptString(string stringToEncrypt)
        {
            char[] keyArray = new char[] { 'P', 'L', 'A', 'C', 'E', 'H', 'L', 'D' };
            char[] encryptedString = new char[stringToEncrypt.Length];
            for (int i = 0; i < stringToEncrypt.Length; i++ )
            {
                // i & 7 cycles through the eight key characters, and applying the same XOR again
                // restores the text.
                encryptedString[i] = (char) (stringToEncrypt[i] ^ keyArray[i & 7]);
            }
            string returnedString = new string(encryptedString);
            return returnedString;
        }
    }
}
