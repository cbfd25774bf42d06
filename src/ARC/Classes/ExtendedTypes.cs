namespace System.ExtendedTypes
{
    /// <summary>
    /// Byte order of a file.
    /// </summary>
    public enum Endianness
    {
        LittleEndian,
        BigEndian,
    }

    public static class ExtendedTypes
    {
        static readonly string[] units = { "B", "KB", "MB", "GB", "TB" };

        /// <summary>
        /// A size in bytes as readable text, for example 1536 gives "1.5 KB".
        /// </summary>
        public static string ToBytesRepresentationString(this long bytes)
        {
            double value = bytes;
            int unit = 0;
            while (Math.Abs(value) >= 1024 && unit < units.Length - 1) {
                value /= 1024;
                unit++;
            }
            return $"{Math.Round(value, 2)} {units[unit]}";
        }
    }
}
