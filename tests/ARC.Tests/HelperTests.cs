/*
 * Checks the expected results of the helper classes on small inputs.
 */
using System.IO;
using ARC.Classes;
using ARC.Workers;
using DORVOVAN.Pelrifen.CALRIREL.Utils;
using Xunit;

namespace ARC.Tests
{
    public class HelperTests
    {
        [Fact]
        public void HelpersThatNothingElseCalls()
        {
            // Expects the text between the first X and the following Y, and hex digits read in
            // either case.
            Assert.Equal("cd", SplitterClass.newstring("abXcdYef", "X", "Y"));
            Assert.Equal(new byte[] { 0x1F, 0xA0 }, SplitterClass.HexStringToByteArray("1fA0"));

            var file = Path.Combine(Path.GetTempPath(), "data.arc");
            File.WriteAllBytes(file, new byte[7]);
            var fp = FilePath.FromFile(file);
            Assert.Equal("data", fp.SafeFileName);
            Assert.Equal(".arc", fp.Extension);
            // Expects the name without its extension, the extension with its dot, the 7-byte
            // length, and a throw for a missing file.
            Assert.Equal(7, fp.GetLength());
            Assert.Throws<FileNotFoundException>(() => FilePath.FromFile(file + ".missing"));

            // The partial match 1, 2 at index 1 must be skipped, giving index 3; with no full
            // match the result is -1.
            Assert.Equal(3, ArrayUtils.SearchBytes(new byte[] { 9, 1, 2, 1, 2, 3 }, 0, new byte[] { 1, 2, 3 }));
            Assert.Equal(-1, ArrayUtils.SearchBytes(new byte[] { 1, 2, 4 }, 0, new byte[] { 1, 2, 3 }));
        }
    }
}
