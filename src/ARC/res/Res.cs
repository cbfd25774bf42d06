using System.IO;

namespace ARC.res
{
    public static class Res
    {
        /// <summary>
        /// The program's temp folder.
        /// </summary>
        public static string TempPath { get; } = Path.Combine(Path.GetTempPath(), "ARC");

        /// <summary>
        /// Creates the program's temp folder if it is missing.
        /// </summary>
        public static void InvokeTempPath() => Directory.CreateDirectory(TempPath);
    }
}
