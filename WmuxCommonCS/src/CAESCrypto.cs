/*
 * Turns ASCII text into lowercase hexadecimal ciphertext and back, using one shared CAES instance
 * built from a fixed 128-bit key and working in 16-character blocks. The public methods cut the
 * input with sliceString (16 characters when encrypting, 32 hex digits when decrypting), hand each
 * piece to a private packet method and join the results. Each packet is padded with zero bytes to
 * 16 by AppendZerosToString, passed through CAES.Cipher once or twice, and written as two hex
 * digits per byte. Decryption parses the digits with getHexValue, applies InvCipher the same
 * number of times and drops every zero byte. Errors are logged through ErrorLogger and come back
 * as an empty string rather than an exception.
 */
using System;

using System.Collections;

using System.Text;


namespace WmuxCommonCS
{
    /// <summary>
    /// The only constructor is private and the single instance lives in a private static field, so
    /// no caller can create one; the static methods all share the cipher that this instance sets
    /// up.
    /// </summary>
    public class CAESCrypto
    {

        /// <summary>
        /// Runs once, when the static initializer creates the single instance, which happens before
        /// m_aes is first read. It stores the cipher in the static m_aes, not in the instance.
        /// </summary>
        private CAESCrypto()
        {
            // The key constant's ASCII bytes form the 128-bit key used by every encrypt and
            // decrypt call in this class.
            Byte[] KeyArray = System.Text.Encoding.ASCII.GetBytes(RENRELOR_KEY);
            m_aes = new CAES(CAES.KeySize.Bits128, KeyArray);

        }

        //------------------------ STATIC MEMBERS -------------------------------

        private static CAESCrypto m_instance = new CAESCrypto();


        //-------------------  API  ----------------------------------

        /// <summary>
        /// Encrypts string.
        /// </summary>
        /// <param name="p_strToEncrypt">The string to encrypt</param>
        /// <returns>Encrypted string in Hexadecimal format</returns>
        public static string EncryptString(string p_strToEncrypt)
        {
            // Input of up to 16 characters becomes one block of 32 hex digits. Longer input is cut
            // into 16-character pieces that are each encrypted alone, so 40 characters give pieces
            // of 16, 16 and 8 and an output of 96 hex digits, with the last block padded with zero
            // bytes.
            try
            {
                int strLen;
                string tempStr = "";
                // An empty string passes this check and yields an empty result, because
                // encriptBytesPacket returns empty for it.
                if ((p_strToEncrypt != null) || (!p_strToEncrypt.Equals("")))
                {
                    strLen = p_strToEncrypt.Length;

                    if (strLen <= BLOCK_MAX_LEN)
                    {

                        tempStr = encriptBytesPacket(p_strToEncrypt);

                    }
                    else if (strLen > BLOCK_MAX_LEN)
                    {
                        string tempCryptStr;

                        ArrayList buffer = sliceString(p_strToEncrypt, BLOCK_MAX_LEN);
                        if ((buffer != null) || (buffer.Count > 0))
                        {
                            tempStr = "";
                            foreach (string st in buffer)
                            {
                                tempCryptStr = encriptBytesPacket(st);
                                tempStr += tempCryptStr;
                            }
                        }

                    }
                }
                return tempStr;
            }
            catch (Exception e)
            {
                // Every exception is logged and reported as an empty string, so callers cannot
                // tell a failure from empty input.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }


        /// <summary>
        /// Decrypts string.
        /// </summary>
        /// <param name="p_strToDecrypt">The string to decrypt</param>
        /// <returns>Decrypted string in ASCII format</returns>
        public static string DecryptString(string p_strToDecrypt)
        {
            // Works in units of 32 hex digits, the encoded size of one 16-byte block. The 96
            // digits from the EncryptString example are cut into three 32-digit pieces, and the
            // decoded texts are joined back into the 40 characters. Every zero byte is removed
            // after decryption, so NUL characters in the original text do not survive the round
            // trip.
            try
            {
                int strLen;
                string decryptedStr = "";
                if ((p_strToDecrypt != null) || (!p_strToDecrypt.Equals("")))
                {
                    strLen = p_strToDecrypt.Length;

                    // Up to 32 digits go to a single packet; a shorter string fills only the first
                    // bytes of the block, and the rest stay zero.
                    if (strLen <= (TWO * BLOCK_MAX_LEN))
                    {
                        decryptedStr = decriptBytesPacket(p_strToDecrypt);
                    }

                    else if (strLen > BLOCK_MAX_LEN)
                    {
                        string tempDecState;

                        ArrayList buffer = sliceString(p_strToDecrypt, (TWO * BLOCK_MAX_LEN));

                        if ((buffer != null) || (buffer.Count > 0))
                        {
                            decryptedStr = "";
                            foreach (string st in buffer)
                            {
                                tempDecState = decriptBytesPacket(st);
                                decryptedStr += tempDecState;
                            }
                        }



                    }

                }
                return decryptedStr;

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }

        /// <summary>
        /// Encrypts string with double encryption
        /// </summary>
        /// <param name="p_strToEncrypt">The string to encrypt</param>
        /// <returns>Encrypted string in Hexadecimal format</returns>
        public static string DoubleEncryption(string p_strToEncrypt)
        {
            // Slices the input exactly as EncryptString does, but each 16-byte block is ciphered
            // twice in a row. Its output can therefore only be read back with DoubleDecryption,
            // not with DecryptString.
            try
            {
                int strLen;
                string tempStr = "";


                if ((p_strToEncrypt != null) || (!p_strToEncrypt.Equals("")))
                {
                    strLen = p_strToEncrypt.Length;

                    if (strLen <= BLOCK_MAX_LEN)
                    {

                        tempStr = doubleEncriptBytesPacket(p_strToEncrypt);

                    }

                    else if (strLen > BLOCK_MAX_LEN)
                    {

                        string tempCryptStr;

                        ArrayList buffer = sliceString(p_strToEncrypt, BLOCK_MAX_LEN);
                        if ((buffer != null) || (buffer.Count > 0))
                        {
                            tempStr = "";
                            foreach (string st in buffer)
                            {
                                tempCryptStr = doubleEncriptBytesPacket(st);
                                tempStr += tempCryptStr;
                            }
                        }

                    }
                }
                return tempStr;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }


        /// <summary>
        /// Decrypts string.
        /// </summary>
        /// <param name="p_strToDecrypt">The string to decrypt</param>
        /// <returns>Decrypted string in ASCII format</returns>
        public static string DoubleDecryption(string p_strToDecrypt)
        {
            // Mirror of DoubleEncryption: the input is cut into 32-digit pieces and each piece
            // goes through InvCipher twice. Output of EncryptString fed to this method is
            // deciphered one pass too many.
            try
            {
                int strLen;
                string decryptedStr = "";
                if ((p_strToDecrypt != null) || (!p_strToDecrypt.Equals("")))
                {
                    strLen = p_strToDecrypt.Length;

                    if (strLen <= (TWO * BLOCK_MAX_LEN))
                    {
                        decryptedStr = doubleDecriptBytesPacket(p_strToDecrypt);
                    }

                    else if (strLen > BLOCK_MAX_LEN)
                    {
                        string tempDecState;

                        ArrayList buffer = sliceString(p_strToDecrypt, (TWO * BLOCK_MAX_LEN));

                        if ((buffer != null) || (buffer.Count > 0))
                        {
                            decryptedStr = "";
                            foreach (string st in buffer)
                            {
                                tempDecState = doubleDecriptBytesPacket(st);
                                decryptedStr += tempDecState;
                            }
                        }


                    }




                }
                return decryptedStr;
            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }



        /// <summary>
        /// Encrypts encrypted string which is alternatively shown to the user
        /// </summary>
        /// <param name="p_strToEncrypt">The string to encrypt</param>
        /// <returns>Encrypted string in Hexadecimal format</returns>
        public static string EncryptAlternativeString(string p_strToEncrypt)
        {
            // Accepts only a string of exactly 32 characters, reads it as 16 hex pairs into one
            // block and encrypts that block once more. Any other length, including null, gives an
            // empty string.
            try
            {
                string encryptedStr = "";
                byte byteVal;
                int count = 0;
                string str = "";

                byte[] ByteArray = new byte[BLOCK_MAX_LEN];

                if ((p_strToEncrypt != null) && (p_strToEncrypt.Length == 32))
                {
                    // i runs 0, 2, ..., 30, so each of the 16 pairs fills one byte; for example,
                    // the pair "3F" becomes 63.
                    for (int i = 0; i < p_strToEncrypt.Length - 1; i += TWO)
                    {
                        str = p_strToEncrypt.Substring(i, TWO);
                        if ((str != null) && !(str.Equals("")))
                        {
                            byteVal = getHexValue(str);
                            if (byteVal >= 0)
                            {
                                if (count < BLOCK_MAX_LEN)
                                {
                                    ByteArray[count] = byteVal;
                                    count++;
                                }

                            }
                            else
                                count++;


                        }
                    }
                    // The result is again 32 lowercase hex digits, the same shape as the output of
                    // EncryptString for a 16-character input.
                    encryptedStr = encript16BytesArray(ByteArray);

                }
                return encryptedStr;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }


        //------------------------  PRIVATE -------------------------------

        private static string encriptBytesPacket(string p_str16Bytes)
        {
            // Encrypts one piece of at most 16 characters into 32 lowercase hex digits. Null or
            // empty input gives an empty string. On an exception, whatever digits had been
            // appended so far are returned.
            string retVal = string.Empty;
            try
            {
                byte[] ByteArray;
                byte[] Block = new byte[BLOCK_MAX_LEN];

                if ((p_str16Bytes == null) || (p_str16Bytes.Length == 0))
                    return retVal;

                // Pads the piece to exactly 16 bytes with zeros. A piece longer than 16 characters
                // comes back as all zeros, which is why callers slice first.
                ByteArray = AppendZerosToString(p_str16Bytes);

                if ((ByteArray == null) || (ByteArray.Length == 0))
                    return string.Empty;
                m_aes.Cipher(ByteArray, Block);
                for (int i = 0; i < Block.Length; i++)
                {
                    // Each byte passes through its decimal text: byte 171 becomes "171", which
                    // HexToString turns into "ab".
                    retVal += HexToString((Block[i].ToString()));
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return retVal;

        }



        private static string decriptBytesPacket(string p_strToDecript)
        {
            // Decodes up to 32 hex digits into one block, decrypts it and keeps each non-zero byte
            // as a character. The number of digits must be even, because each step reads two
            // characters.
            string retVal = string.Empty;
            try
            {

                int strPos = 0;
                int arrayPos = 0;

                if (string.IsNullOrEmpty(p_strToDecript))
                    return retVal;


                string block;
                byte byteVal;
                int blockSize;
                if (p_strToDecript.Length < BLOCK_MAX_LEN)
                {
                    blockSize = p_strToDecript.Length;
                }
                else
                {
                    blockSize = BLOCK_MAX_LEN;
                }
                byte[] ByteArray = new byte[BLOCK_MAX_LEN];
                byte[] ByteByte = new byte[BLOCK_MAX_LEN];

                // Each pass reads one pair into the next array slot. More than 32 digits would
                // need a 17th slot, which ends in the catch with an empty result.
                while (strPos < p_strToDecript.Length)
                {

                    block = p_strToDecript.Substring(strPos, TWO);
                    strPos += TWO;
                    byteVal = getHexValue(block);

                    ByteArray[arrayPos] = byteVal;
                    arrayPos++;


                }
                m_aes.InvCipher(ByteArray, ByteByte);

                for (int i = 0; i < ByteByte.Length; i++)
                {
                    // Zero bytes are skipped anywhere in the block, not only at the end, which
                    // strips the padding added by AppendZerosToString. Each remaining byte becomes
                    // the char with the same code.
                    if (ByteByte[i] != 0)
                        retVal += Convert.ToChar(ByteByte[i]).ToString();

                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return retVal;

        }


        private static string doubleEncriptBytesPacket(string p_str16Bytes)
        {
            // Works like encriptBytesPacket, but the first cipher output, Block, is fed back into
            // Cipher to produce Block1, and only Block1 is hex-encoded.
            string retVal = string.Empty;
            try
            {
                byte[] ByteArray;
                byte[] Block = new byte[BLOCK_MAX_LEN];
                byte[] Block1 = new byte[BLOCK_MAX_LEN];

                if ((p_str16Bytes == null) || (p_str16Bytes.Length == 0))
                    return retVal;

                ByteArray = AppendZerosToString(p_str16Bytes);

                if ((ByteArray == null) || (ByteArray.Length == 0))
                    return string.Empty;
                m_aes.Cipher(ByteArray, Block);
                m_aes.Cipher(Block, Block1);
                for (int i = 0; i < Block1.Length; i++)
                {
                    retVal += HexToString((Block1[i].ToString()));
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return retVal;

        }


        private static string doubleDecriptBytesPacket(string p_strToDecript)
        {

            // Parses the digits as decriptBytesPacket does, then applies InvCipher twice with the
            // same key to reverse the two Cipher passes of doubleEncriptBytesPacket. Only the
            // non-zero bytes of the final block are kept.
            string retVal = string.Empty;
            try
            {

                int strPos = 0;
                int arrayPos = 0;

                if (string.IsNullOrEmpty(p_strToDecript))
                    return retVal;


                string block;
                byte byteVal;
                int blockSize;

                if (p_strToDecript.Length < BLOCK_MAX_LEN)
                {
                    blockSize = p_strToDecript.Length;
                }
                else
                {
                    blockSize = BLOCK_MAX_LEN;
                }
                byte[] ByteArray = new byte[BLOCK_MAX_LEN];
                byte[] ByteByte = new byte[BLOCK_MAX_LEN];
                byte[] ByteByte1 = new byte[BLOCK_MAX_LEN];

                while (strPos < p_strToDecript.Length)
                {

                    block = p_strToDecript.Substring(strPos, TWO);
                    strPos += TWO;
                    byteVal = getHexValue(block);

                    ByteArray[arrayPos] = byteVal;
                    arrayPos++;


                }
                m_aes.InvCipher(ByteArray, ByteByte);
                m_aes.InvCipher(ByteByte, ByteByte1);
                for (int i = 0; i < ByteByte1.Length; i++)
                {
                    if (ByteByte1[i] != 0)
                        retVal += Convert.ToChar(ByteByte1[i]).ToString();

                }

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return retVal;
        }


        private static byte[] AppendZerosToString(string p_origStr)
        {
            // Always returns a 16-byte array; a null or empty string, or an exception, leaves it
            // all zero.
            byte[] arrByte = new byte[BLOCK_MAX_LEN];
            try
            {

                if (string.IsNullOrEmpty(p_origStr))
                    return arrByte;

                int strLen;
                if (p_origStr.Length < BLOCK_MAX_LEN)
                {
                    strLen = p_origStr.Length;
                }
                else
                {
                    strLen = BLOCK_MAX_LEN;
                }
                // ASCII encoding gives one byte per character and turns characters outside ASCII
                // into '?', so Temp has the same length as the string.
                byte[] Temp = System.Text.Encoding.ASCII.GetBytes(p_origStr);

                // Temp is longer than strLen only for input over 16 characters, and such input
                // returns the zero array rather than a truncated copy. For "abc", the result is
                // 97, 98, 99 followed by 13 zeros.
                if ((Temp == null) || (Temp.Length > strLen))
                    return arrByte;


                for (int i = 0; i < strLen; i++)
                {
                    arrByte[i] = Temp[i];
                }

                for (int i = strLen; i < BLOCK_MAX_LEN; i++)
                {
                    arrByte[i] = Convert.ToByte(0);

                }

            }

            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return arrByte;
        }

        private static ArrayList sliceString(string p_str, int p_pieceSize)
        {

            // Cuts p_str into consecutive pieces of p_pieceSize characters, the last one holding
            // whatever remains: 40 characters with size 16 give 16, 16 and 8. A string no longer
            // than the piece size comes back as a one-element list, and an exception gives an
            // empty list.
            try
            {

                ArrayList buffer = new ArrayList();
                int pos = 0;

                if ((p_str != null) || (!p_str.Equals("")) || p_pieceSize > 0)
                {
                    if (p_str.Length > p_pieceSize)
                    {
                        string temp;
                        string remainingStr = p_str;
                        temp = "";

                        while (remainingStr.Length > 0)
                        {
                            if (remainingStr.Length >= p_pieceSize)
                            {
                                temp = remainingStr.Substring(0, p_pieceSize);
                            }
                            else
                            {
                                temp = remainingStr.Substring(0, remainingStr.Length);
                            }
                            if ((temp != null) || (!temp.Equals("")))
                            {
                                buffer.Add(temp);
                            }
                            // pos counts the characters consumed from the original string, and the
                            // remainder is always taken again from p_str, not from remainingStr.
                            pos += p_pieceSize;
                            if (p_str.Length > pos)
                            {
                                remainingStr = p_str.Substring(pos);
                            }
                            else
                            {
                                remainingStr = "";
                                temp = "";
                            }

                        }

                    }
                    else
                    {
                        buffer.Add(p_str);

                    }
                }
                return buffer;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return new ArrayList();
            }
        }

        private static string encript16BytesArray(byte[] p_byteArr)
        {
            // Encrypts exactly one 16-byte block and hex-encodes it as encriptBytesPacket does; an
            // array of any other length gives an empty string.
            string completeStr = string.Empty;



            try
            {
                if ((p_byteArr == null) || (p_byteArr.Length != BLOCK_MAX_LEN))
                    return completeStr;


                byte[] block = new byte[BLOCK_MAX_LEN];
                m_aes.Cipher(p_byteArr, block);
                for (int i = 0; i < block.Length; i++)
                {
                    completeStr += HexToString((block[i].ToString()));
                }

                return completeStr;

            }


            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }
        }




        private static string HexToString(string p_str)
        {
            // Takes a byte value written in decimal and returns it as two lowercase hex digits,
            // high nibble first: "10" gives "0a" and "255" gives "ff". Text that int.Parse rejects
            // ends in the catch and returns an empty string.
            try
            {
                string outHex = "";
                if ((p_str != null) || (!p_str.Equals("")))
                {

                    // Integer division by 16 gives the high nibble and the remainder gives the low
                    // one. For nibbles 10 to 15, adding 87 gives the ASCII codes of 'a' to 'f'.
                    byte newbyte = Convert.ToByte((int.Parse(p_str)) / 16);
                    if (newbyte < 10)
                    {
                        outHex = Convert.ToChar(ASC_ZERO + newbyte).ToString();
                    }
                    else
                    {
                        outHex = Convert.ToChar(87 + newbyte).ToString();
                    }

                    newbyte = Convert.ToByte((int.Parse(p_str)) % 16);

                    if (newbyte < 10)
                    {
                        outHex += Convert.ToChar(ASC_ZERO + newbyte).ToString();
                    }
                    else
                    {
                        outHex += Convert.ToChar(87 + newbyte).ToString();
                    }


                }


                return outHex;


            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }

        }

        private static string StringToHex(string p_str)
        {
            // ASCII-encodes the text and writes each byte as two hex digits through ByteToHex, so
            // "A" (code 65) becomes "41".
            try
            {
                string outHex = "";
                byte[] strArr;
                ASCIIEncoding ascii = new ASCIIEncoding();

                if ((p_str != null) || (!p_str.Equals("")))
                {
                    strArr = ascii.GetBytes(p_str);
                    foreach (byte b in strArr)
                    {
                        outHex += ByteToHex(b);
                    }

                }

                return outHex;


            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }

        }

        private static string ByteToHex(byte p_byte)
        {
            // Uses the same nibble split as HexToString, but starts from a byte, so the result is
            // always two characters; for example, 200 gives "c8".
            try
            {
                byte newbyte;
                string outHex = "";

                newbyte = Convert.ToByte(p_byte / 16);
                if (newbyte < 10)
                {
                    outHex = Convert.ToChar(ASC_ZERO + newbyte).ToString();
                }
                else
                {
                    outHex = Convert.ToChar(87 + newbyte).ToString();
                }

                newbyte = Convert.ToByte(p_byte % 16);

                if (newbyte < 10)
                {
                    outHex += Convert.ToChar(ASC_ZERO + newbyte).ToString();
                }
                else
                {
                    outHex += Convert.ToChar(87 + newbyte).ToString();
                }

                return outHex;


            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "";
            }

        }


        private static byte getHexValue(string p_str)
        {
            // Reverses ByteToHex for one pair. The text is lowercased with the invariant culture,
            // its first two characters become nibbles, and the result is 16 × high + low, so "C8"
            // gives 200. Any character that is not a digit is read as an offset from 'a', so only
            // 0-9 and a-f give hex values. A string shorter than two characters throws in
            // Substring and returns 0.
            try
            {
                string myStr1, myStr2;
                byte[] arr, arr1;

                byte val1 = 0;
                byte val2 = 0;

                byte RetVal = 0;

                string inStr = "";
                ASCIIEncoding asc = new ASCIIEncoding();
                inStr = p_str.ToLower(System.Globalization.CultureInfo.InvariantCulture);
                myStr1 = inStr.Substring(0, 1);
                myStr2 = inStr.Substring(1, 1);

                arr = asc.GetBytes(myStr1);
                arr1 = asc.GetBytes(myStr2);
                if (arr != null && arr1 != null && arr.Length != 0 && arr1.Length != 0)
                {
                    val1 = arr[0];
                    val2 = arr1[0];
                }

                if ((val1 <= ASC_NINE) && (val1 >= ASC_ZERO))            /* numeric value */
                {
                    val1 = (Byte)(val1 - ASC_ZERO);
                }
                else    /* value between a and f */
                {
                    val1 = (Byte)(10 + val1 - ASC_LOWER_A);
                }

                if (val2 <= ASC_NINE && val2 >= ASC_ZERO)            /* numeric value */
                {
                    val2 = (Byte)(val2 - ASC_ZERO);
                }
                else    /* value between a and f */
                {
                    val2 = (Byte)(10 + val2 - ASC_LOWER_A);
                }

                /* compute expanded key byte */
                RetVal = (Byte)((16 * val1) + val2);

                return RetVal;

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return 0;
            }

        }




        //-------------------  PRIVATE MEMBERS -------------------------

        private const string RENRELOR_KEY = "PLACEHOLDER_KEY_";

        private const int SIXTEEN = 16;
        private const int BLOCK_LEN = 16;
        /// <summary>
        /// The size of one AES block in bytes. It is also the most plaintext characters per packet,
        /// and twice this value is the number of hex digits per encrypted block.
        /// </summary>
        private const int BLOCK_MAX_LEN = 16;
        private const int KEY_MAX_LEN = 16;
        private const int KEY_SCH_MAX_LEN = 64;

        /// <summary>
        /// ASCII codes of '9', '0' and 'a', used to convert between characters and nibble values.
        /// </summary>
        private const int ASC_NINE = 57;
        private const int ASC_ZERO = 48;
        private const int ASC_LOWER_A = 97;
        private const int TWO = 2;


        /// <summary>
        /// Shared by all static methods and set only in the private constructor. It must stay
        /// without an initializer: static initializers run in declaration order, m_instance comes
        /// first, and an initializer here would run after the constructor and replace the cipher it
        /// built.
        /// </summary>
        private static CAES m_aes;



    }
}
