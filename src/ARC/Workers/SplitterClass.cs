using System;
using System.ExtendedTypes;

namespace ARC.Workers {
    /// <summary>
    /// String functions
    /// </summary>
    public class SplitterClass {
        /// <summary>
        /// Splits new string out of source string between <paramref name="start"/> and <paramref name="end"/>
        /// </summary>
        /// <param name="St">Source string</param>
        /// <param name="start">Start out substring with this text</param>
        /// <param name="end">End out substring with this text</param>
        /// <returns>Returns a new string between <paramref name="start"/> and <paramref name="end"/></returns>
        public static string newstring(string St, string start, string end) {
            // The start marker is found by its first occurrence and the end marker by its last.
            // For example, "abXcdYef" with "X" and "Y" gives "cd".
            int from = St.IndexOf(start) + start.Length;
            int to = St.LastIndexOf(end);
            // If the end marker comes before the start marker, the length is negative and
            // Substring throws.
            return St.Substring(from, to - from);
        }

        /// <summary>
        /// Give me an Hex string and back you a byte array.
        /// </summary>
        /// <param name="Hex">Hex string</param>
        public static byte[] HexStringToByteArray(string Hex) {
            byte[] bytes = new byte[Hex.Length / 2];

            // Indexed by character minus '0'. The seven zero entries cover ':' to '@', which lie
            // between '9' and 'A'.
            int[] hexDigitValues =
                {
                    // 0   1   2   3   4   5   6   7   8   9
                    0x0, 0x1, 0x2, 0x3, 0x4, 0x5, 0x6, 0x7, 0x8, 0x9,
                    0x0, 0x0, 0x0, 0x0, 0x0, 0x0, 0x0,
                    // A   B   C   D   E   F
                    0xA, 0xB, 0xC, 0xD, 0xE, 0xF
                };

            for (int Iteration = 0, Start = 0; Start < Hex.Length; Start += 2, Iteration++) {
                // Lowercase digits are upper-cased first. For example, "1f" gives 0x1F, which is
                // 31. Odd lengths or characters past 'F' throw IndexOutOfRangeException.
                bytes[Iteration]
                    = (byte)((hexDigitValues[char.ToUpper(Hex[Start + 0]) - '0'] << 4) | hexDigitValues[char.ToUpper(Hex[Start + 1]) - '0']);
            }
            return bytes;
        }
    }
}
