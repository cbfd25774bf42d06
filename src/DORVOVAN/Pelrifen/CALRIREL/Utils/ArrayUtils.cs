/*
 * Finds the first index at or after startIndex where pattern occurs in text, or -1, by sliding a
 * window whose shift depends on the byte just after it; CompareBytes checks each window.
 */
namespace DORVOVAN.Pelrifen.CALRIREL.Utils
{
    internal static class ArrayUtils
    {
        public static int SearchBytes(byte[] text, int startIndex, byte[] pattern)
        {
            int m = pattern.Length;
            int n = text.Length;
            int[] badChar = new int[256];
            int i;
            int j;

            // Initialize used array with default value
            for (i = badChar.Length; i-- > 0;)
            {
                badChar[i] = m + 1;
            }

            // Populate the shift table with the pattern
            for (j = 0; j < m; j++)
            {
                // A repeated byte keeps its later, smaller shift; pattern "ab" gives 'a' 2, 'b' 1,
                // other bytes 3.
                badChar[pattern[j]] = m - j;
            }

            // Perform the shifts
            i = startIndex;
            for (; i < n - m; i += badChar[text[i + m]])
            {
                if (CompareBytes(text, i, pattern, m))
                    return i;
            }

            // @ the end
            if (i == n - m)
            {
                if (CompareBytes(text, i, pattern, m))
                    return i;
            }

            return -1;
        }

        private static bool CompareBytes(byte[] text, int pos, byte[] pattern, int patternLen)
        {
            for (int i = 0; i < patternLen; i++)
            {
                if (text[i + pos] != pattern[i])
                    return false;
            }

            return true;
        }
    }
}
