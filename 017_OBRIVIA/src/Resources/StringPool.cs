/*
 * Supplies fixed strings for the Encryption class from one encoded byte table. The static
 * constructor decodes the table in place once. Each GetStringN then reads a fixed slice of it as
 * UTF-8 through GetStringCore and caches the result in slot N of CachedStrings, so later calls
 * skip decoding. The slices lie end to end, from byte 0 up to byte 220, which is the table's exact
 * length.
 */
using System.Runtime.InteropServices;
using System.Text;


namespace Resources
{ 
    [StructLayout(LayoutKind.Auto, CharSet=CharSet.Auto)]
    internal class StringPool
    {
        /// <summary>
        /// Runs once, before the first use of any static member, so every accessor reads an already
        /// decoded table.
        /// </summary>
        static StringPool()
        {
            // One slot per accessor, indexed by the accessor's number; null means that slice has
            // not been decoded yet.
            CachedStrings = new string[28];
            EncodedBytes=new byte[]{0xe8, 0xed, 0xed, 0xeb, 0xe8, 0xed, 0xea, 0xeb, 0x92, 0x93, 0x90, 0x94, 0x96, 0x91, 0xe1, 0x96, 0xfb, 0xd3, 0xd7, 0xcb, 
                0xdf, 0xf1, 0xd9, 0xc9, 0xe6, 0xdb, 0xd5, 0xc3, 0xd3, 0x97, 0xc3, 0xd4, 0xf9, 0xab, 0xed, 0xe7, 
                0xae, 0xca, 0xe2, 0xee, 0xf0, 0xfa, 0xf0, 0xf5, 0xef, 0xe8, 0xea, 0xa5, 0xff, 0xe9, 0xea, 0xf6, 
                0xec, 0xc4, 0xc2, 0xb0, 0xd3, 0xbe, 0xca, 0xf0, 0xbb, 0xed, 0xa4, 0xb8, 0xd3, 0xc0, 0xc7, 0xd4, 
                0xb3, 0x93, 0xd1, 0xb6, 0xbc, 0xde, 0xbd, 0x9d, 0xdb, 0x9c, 0xd7, 0xc9, 0x87, 0xdf, 0xd8, 0xd2, 
                0xaa, 0x97, 0x99, 0x8f, 0x97, 0xd3, 0x87, 0x90, 0x85, 0xd7, 0x95, 0x9b, 0xea, 0xae, 0xba, 0xbb, 
                0xa1, 0xbd, 0xec, 0xa9, 0xb7, 0xb1, 0xa9, 0xaf, 0xa1, 0xe7, 0xa0, 0xa0, 0xb9, 0xa9, 0xa1, 0xa9, 
                0xaa, 0xb6, 0xb3, 0xb3, 0xf4, 0xb2, 0xb1, 0xb2, 0xa3, 0xa3, 0xb1, 0xee, 0xe9, 0x8a, 0x0e, 0x4c, 
                0x4f, 0x4c, 0x59, 0x59, 0x47, 0x18, 0xe3, 0x88, 0x00, 0x4e, 0x45, 0x46, 0x4f, 0x4f, 0x5d, 0x02, 
                0xfd, 0x92, 0x1a, 0x52, 0x53, 0x50, 0x45, 0x45, 0x53, 0x0c, 0xf7, 0x86, 0x2c, 0x7e, 0x69, 0x6a, 
                0x7b, 0x7b, 0x69, 0x36, 0xc1, 0xb9, 0x26, 0x40, 0x67, 0x64, 0x71, 0x71, 0x7f, 0x20, 0xdb, 0x98, 
                0x38, 0x5a, 0x7d, 0x7e, 0x67, 0x67, 0x75, 0x2a, 0xd5, 0x9e, 0x32, 0x5c, 0x0b, 0x08, 0x1d, 0x1d, 
                0x0b, 0x54, 0xaf, 0xe0, 0x44, 0x2c, 0x01, 0x02, 0x13, 0x13, 0x01, 0x5e, 0xb9, 0xe8, 0x5e, 0x2c, 
                0x1f, 0x1c, 0x09, 0x09, 0x17, 0x48, 0xb3, 0xeb
            };

            // Each byte is XORed with its own index and 170; at index 5 the mask is 5 ^ 170 = 175.
            // Byte, index and 170 are all below 256, so the cast to byte drops nothing.
            for (int num = 0; num < EncodedBytes.Length; ++num)
            {
                EncodedBytes[num] = (byte)(EncodedBytes[num] ^ num ^ 170);
            }
        }

        /// <summary>
        /// Holds the decoded bytes once the static constructor has run; changing them would alter
        /// only strings not yet cached.
        /// </summary>
        internal static byte[] EncodedBytes;

        internal static string[] CachedStrings;

        /// <summary>
        /// Decodes len bytes starting at pos as UTF-8 and stores the result under key; each caller
        /// passes its own matching key, offset and length.
        /// </summary>
        private static string GetStringCore(int key, int pos, int len)
        {
            string @string = Encoding.UTF8.GetString(StringPool.EncodedBytes, pos, len);
            StringPool.CachedStrings[key] = @string;
            return @string;
        }

        public static string GetString0()
        {
            // Returns the cached string when present, otherwise decodes bytes 0 to 15; Encryption
            // uses it as the fallback key text when no network address is read.
            return StringPool.CachedStrings[0] ?? StringPool.GetStringCore(0, 0, 16);
        }


        public static string GetString1()
        {
            // Bytes 16 to 23, used by Encryption as the text of the DES initialization vector.
            return StringPool.CachedStrings[1] ?? StringPool.GetStringCore(1, 16, 8);
        }


        public static string GetString2()
        {
            // A zero-length slice decodes to an empty string, which is non-null and so is cached
            // like the others.
            return StringPool.CachedStrings[2] ?? StringPool.GetStringCore(2, 24, 0);
        }


        public static string GetString3()
        {
            // Used as the message of the exception thrown when encryption fails.
            return StringPool.CachedStrings[3] ?? StringPool.GetStringCore(3, 24, 29);
        }


        public static string GetString4()
        {
            // Used as the regular expression that IsEncrypted matches against its input.
            return StringPool.CachedStrings[4] ?? StringPool.GetStringCore(4, 53, 29);
        }


        public static string GetString5()
        {
            // Slots 5 and 6 are one-byte slices used as a search and replacement pair before
            // Base64 decoding.
            return StringPool.CachedStrings[5] ?? StringPool.GetStringCore(5, 82, 1);
        }


        public static string GetString6()
        {
            return StringPool.CachedStrings[6] ?? StringPool.GetStringCore(6, 83, 1);
        }


        public static string GetString7()
        {
            // Message of the exception thrown when writing to the decrypting stream fails.
            return StringPool.CachedStrings[7] ?? StringPool.GetStringCore(7, 84, 36);
        }

        public static string GetString8()
        {
            // From here to slot 27 the slices alternate 8 and 2 bytes and form ten pairs (8 with
            // 9, 10 with 11, and so on); the HTML methods replace each even string with its odd
            // partner after decrypting, and the reverse before encrypting.
            return StringPool.CachedStrings[8] ?? StringPool.GetStringCore(8, 120, 8);
        }


        public static string GetString9()
        {
            return StringPool.CachedStrings[9] ?? StringPool.GetStringCore(9, 128, 2);
        }


        public static string GetString10()
        {
            return StringPool.CachedStrings[10] ?? StringPool.GetStringCore(10, 130, 8);
        }


        public static string GetString11()
        {
            return StringPool.CachedStrings[11] ?? StringPool.GetStringCore(11, 138, 2);
        }


        public static string GetString12()
        {
            return StringPool.CachedStrings[12] ?? StringPool.GetStringCore(12, 140, 8);
        }


        public static string GetString13()
        {
            return StringPool.CachedStrings[13] ?? StringPool.GetStringCore(13, 148, 2);
        }


        public static string GetString14()
        {
            return StringPool.CachedStrings[14] ?? StringPool.GetStringCore(14, 150, 8);
        }


        public static string GetString15()
        {
            return StringPool.CachedStrings[15] ?? StringPool.GetStringCore(15, 158, 2);
        }


        public static string GetString16()
        {
            return StringPool.CachedStrings[16] ?? StringPool.GetStringCore(16, 160, 8);
        }


        public static string GetString17()
        {
            return StringPool.CachedStrings[17] ?? StringPool.GetStringCore(17, 168, 2);
        }


        public static string GetString18()
        {
            return StringPool.CachedStrings[18] ?? StringPool.GetStringCore(18, 170, 8);
        }


        public static string GetString19()
        {
            return StringPool.CachedStrings[19] ?? StringPool.GetStringCore(19, 178, 2);
        }


        public static string GetString20()
        {
            return StringPool.CachedStrings[20] ?? StringPool.GetStringCore(20, 180, 8);
        }


        public static string GetString21()
        {
            return StringPool.CachedStrings[21] ?? StringPool.GetStringCore(21, 188, 2);
        }


        public static string GetString22()
        {
            return StringPool.CachedStrings[22] ?? StringPool.GetStringCore(22, 190, 8);
        }


        public static string GetString23()
        {
            return StringPool.CachedStrings[23] ?? StringPool.GetStringCore(23, 198, 2);
        }


        public static string GetString24()
        {
            return StringPool.CachedStrings[24] ?? StringPool.GetStringCore(24, 200, 8);
        }


        public static string GetString25()
        {
            return StringPool.CachedStrings[25] ?? StringPool.GetStringCore(25, 208, 2);
        }


        public static string GetString26()
        {
            return StringPool.CachedStrings[26] ?? StringPool.GetStringCore(26, 210, 8);
        }


        public static string GetString27()
        {
            // Last slice, bytes 218 and 219, ending exactly at the end of the table.
            return StringPool.CachedStrings[27] ?? StringPool.GetStringCore(27, 218, 2);
        }
    }
}
