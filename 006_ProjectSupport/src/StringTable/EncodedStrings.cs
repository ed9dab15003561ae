/*
 * Keeps a table of strings as masked UTF-8 bytes and hands out each one through its own getter,
 * decoding it on first use. The static constructor unmasks the whole array once. Each getter then
 * returns its cached string or calls Decode with its slot, byte offset and length, and Decode
 * caches the result.
 */
using System.Text;

namespace StringTable
{
    internal class EncodedStrings
    {

        static EncodedStrings()
        {
            cache = new string[7];
            encodedBytes = new byte[] { 238, 194, 219, 200, 204, 195, 201, 254, 199, 208, 211, 200, 201, 201, 241, 203, 219, 206, 204, 214, 204, 214, 198, 216, 214, 158, 195, 212, 197, 196, 221, 218, 228, 207, 225, 250, 239, 237, 224, 232, 193, 226, 227, 233, 227, 198, 244, 245, 201, 254, 236, 237, 247, 241, 251, 238, 209, 252, 229, 253, 242, 183, 250, 250, 158, 203, 155, 136, 152, 138, 204, 158, 135, 151, 148, 136, 136, 128 };
            // Decode reads encodedBytes directly, so this runs in place before any getter. Each
            // byte is XORed with its own index and with 170.
            for (var i = 0; i <= encodedBytes.Length - 1; i++)
                encodedBytes[i] = (byte)((uint)encodedBytes[i] ^ (uint)i ^ 170U);
        }

        internal static byte[] encodedBytes;
        internal static string[] cache;
        static string Decode(int index, int offset, int length)
        {
            var value = System.Text.Encoding.UTF8.GetString(encodedBytes, offset, length);
            cache[index] = value;
            return value;
        }
        public static string GetStringZero()
        {
            return cache[0] ?? Decode(0, 0, 0);
        }

        public static string GetStringOne()
        {
            return cache[1] ?? Decode(1, 0, 14);
        }

        public static string GetStringTwo()
        {
            // Slot two reads 11 bytes from offset 14, right after slot one's 14 bytes. Slots one
            // to six cover the 78-byte array end to end.
            return cache[2] ?? Decode(2, 14, 11);
        }

        public static string GetStringThree()
        {
            return cache[3] ?? Decode(3, 25, 8);
        }

        public static string GetStringFour()
        {
            return cache[4] ?? Decode(4, 33, 12);
        }

        public static string GetStringFive()
        {
            return cache[5] ?? Decode(5, 45, 11);
        }

        public static string GetStringSix()
        {
            return cache[6] ?? Decode(6, 56, 22);
        }


    }

}
