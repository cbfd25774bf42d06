/*
 * Tests ArcFile on a hand-built big-endian archive: reading and byte-exact rebuilding, moving
 * later data when an entry grows, refusing an empty archive without touching the target file, and
 * failing on a header that is cut short.
 */
using System;
using System.IO;
using ARC.Workers.ARC;
using Xunit;

namespace ARC.Tests
{
    public class ArcFileTests
    {
        // count 2; "a.txt" at 30, 2 bytes; "b" at 32, 1 byte; then the bytes.
        static readonly byte[] Archive = {
            0, 0, 0, 2,
            0, 5, (byte)'a', (byte)'.', (byte)'t', (byte)'x', (byte)'t', 0, 0, 0, 30, 0, 0, 0, 2,
            0, 1, (byte)'b', 0, 0, 0, 32, 0, 0, 0, 1,
            (byte)'h', (byte)'i', 7,
        };

        [Fact]
        public void ReadsBigEndianEntriesAndRebuildsTheSameBytes()
        {
            var file = Path.GetTempFileName();
            File.WriteAllBytes(file, Archive);
            var arc = new ArcFile(file);
            Assert.Equal("a.txt", arc.Entries[0].Name);
            Assert.Equal(30, arc.Entries[0].Pos);
            Assert.Equal(2, arc.Entries[0].Size);
            Assert.Equal(new byte[] { 7 }, arc.GetData(arc.Entries[1]));
            // Rebuild recomputes the same positions, 30 and 32, so an unchanged archive comes back
            // byte for byte.
            Assert.Equal(Archive, arc.Rebuild());
        }

        [Fact]
        public void RebuildMovesLaterEntriesWhenOneGrows()
        {
            var file = Path.GetTempFileName();
            File.WriteAllBytes(file, Archive);
            var arc = new ArcFile(file);
            // The first entry grows from 2 to 4 bytes, so the second must move from 32 to 34 and
            // keep its byte.
            arc.SetData(arc.Entries[0], new byte[] { 1, 2, 3, 4 });
            arc.Save(file);
            var again = new ArcFile(file);
            Assert.Equal(34, again.Entries[1].Pos);
            Assert.Equal(new byte[] { 7 }, again.GetData(again.Entries[1]));
            Assert.Equal(new byte[] { 1, 2, 3, 4 }, again.GetData(again.Entries[0]));
        }

        [Fact]
        public void EmptyArchiveIsRefusedBeforeWriting()
        {
            var file = Path.GetTempFileName();
            File.WriteAllBytes(file, Archive);
            // Save on an archive with no entries is expected to throw a plain Exception with this
            // exact message and to leave the existing file's bytes alone.
            var x = Assert.Throws<Exception>(() => new ArcFile().Save(file));
            Assert.Equal("Warning: Data was empty!", x.Message);
            Assert.Equal(Archive, File.ReadAllBytes(file));
        }

        [Fact]
        public void TruncatedHeaderThrows()
        {
            var file = Path.GetTempFileName();
            // A count of 1 followed by a single byte of the 2-byte name length, so the entry's
            // first ReadInt gets too few bytes.
            File.WriteAllBytes(file, new byte[] { 0, 0, 0, 1, 0 });
            Assert.Throws<EndOfStreamException>(() => new ArcFile(file));
        }
    }
}
