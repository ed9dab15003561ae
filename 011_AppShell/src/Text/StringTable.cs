/*
 * Keeps two strings as encoded UTF-8 bytes, restores the bytes once in the static constructor, and
 * decodes each string on first request, caching it by slot.
 */
using System.Runtime.InteropServices;

namespace Text
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    internal class StringTable
    {
        internal static byte[] ByteData;
        internal static string[] StringCache;

        /// <summary>
        /// Decodes length bytes from offset and stores the result so later calls skip decoding.
        /// </summary>
        private static string ReadString(int slot, int offset, int length)
        {
            string value = System.Text.Encoding.UTF8.GetString(ByteData, offset, length);
            StringCache[slot] = value;
            return value;
        }

        public static string GetStringSlot0()
        {
            return StringCache[0] ?? ReadString(0, 0, 36);
        }

        public static string GetStringSlot1()
        {
            // Slot 1 follows slot 0's 36 bytes and spans the remaining 6 of the 42.
            return StringCache[1] ?? ReadString(1, 36, 6);
        }

        static StringTable()
        {
            StringCache = new string[2];
            ByteData = new byte[] { 154, 155, 152, 155, 154, 154, 156, 157, 143, 147, 144, 145, 150, 138, 148, 149, 138, 139, 149, 250, 142, 143, 140, 144, 130, 131, 128, 129, 134, 135, 132, 133, 186, 187, 188, 191, 202, 234, 224, 232, 246, 230 };
            for (int index = 0; index < ByteData.Length; index++)
            {
                // XOR with the byte's own index and 170 restores the data in place; this runs
                // once, before any slot is read.
                ByteData[index] = (byte)(ByteData[index] ^ index ^ 170);
            }
        }
    }
}
