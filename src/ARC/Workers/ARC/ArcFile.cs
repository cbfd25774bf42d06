/*
 * Reads and writes a flat archive and holds every entry's bytes in memory, keyed by entry, with
 * Entries giving the write order. Read replaces all state from a file, SetData changes or adds an
 * entry, and Rebuild recomputes every position and size from the held bytes and lays the data out
 * back to back after the header. Integers use the Endian setting, which is big-endian unless
 * changed.
 */
using System;
using System.Collections.Generic;
using System.ExtendedTypes;
using System.IO;
using System.Text;

namespace ARC.Workers.ARC
{
    /// <summary>
    /// An .arc archive: an int32 count; for each entry a 16-bit name length, the name, an int32
    /// position and an int32 size; then the entries' bytes.
    /// </summary>
    public class ArcFile : FileBase
    {
        /// <summary>
        /// Filled by Read and SetData. GetData and Rebuild index into it, so an entry missing from
        /// it makes them throw KeyNotFoundException.
        /// </summary>
        readonly Dictionary<ArcEntry, byte[]> data = new Dictionary<ArcEntry, byte[]>();

        public override Endianness Endian { get; set; } = Endianness.BigEndian;

        public List<ArcEntry> Entries { get; } = new List<ArcEntry>();

        public ArcFile()
        {
        }

        /// <summary>
        /// Reads at once, so the default big-endian order applies; for little-endian, use the empty
        /// constructor, set Endian, then call Read.
        /// </summary>
        public ArcFile(string filename) => Read(filename);

        public byte[] GetData(ArcEntry entry) => data[entry];

        public void SetData(ArcEntry entry, byte[] bytes)
        {
            // A new entry is appended and so is written last; an existing entry keeps its place.
            if (!Entries.Contains(entry)) Entries.Add(entry);
            data[entry] = bytes;
            entry.Size = bytes.Length;
        }

        public override void Read(string filename)
        {
            var file = File.ReadAllBytes(filename);
            // State is cleared before parsing, so if parsing throws part way, the entries read so
            // far remain.
            Entries.Clear();
            data.Clear();
            using (var reader = new BinaryReader(new MemoryStream(file))) {
                int count = ReadInt(reader, 4);
                for (int i = 0; i < count; i++) {
                    string name = Encoding.UTF8.GetString(reader.ReadBytes(ReadInt(reader, 2)));
                    var entry = new ArcEntry(name, 0, ReadInt(reader, 4)) { Size = ReadInt(reader, 4) };
                    Entries.Add(entry);
                    var bytes = new byte[entry.Size];
                    // Positions are absolute offsets into the whole file, not into the data area.
                    Array.Copy(file, entry.Pos, bytes, 0, entry.Size);
                    data[entry] = bytes;
                }
            }
        }

        public override byte[] Rebuild()
        {
            // No entries gives an empty array rather than a lone zero count.
            if (Entries.Count == 0) return new byte[0];
            var names = Entries.ConvertAll(e => Encoding.UTF8.GetBytes(e.Name));
            // Header size is 4 for the count plus, per entry, 2 for the name length, the name, 4
            // for the position and 4 for the size. With "a.txt" and "b" that is 4 + 15 + 11 = 30,
            // so the data starts at 30.
            int pos = 4;
            foreach (var name in names) pos += 2 + name.Length + 8;
            using (var stream = new MemoryStream()) {
                WriteInt(stream, Entries.Count, 4);
                for (int i = 0; i < Entries.Count; i++) {
                    var entry = Entries[i];
                    // Positions are reassigned on every rebuild, so an entry that grows pushes
                    // later ones back: growing a 2-byte first entry to 4 bytes moves the next
                    // entry from 32 to 34.
                    entry.Pos = pos;
                    entry.Size = data[entry].Length;
                    pos += entry.Size;
                    WriteInt(stream, names[i].Length, 2);
                    stream.Write(names[i], 0, names[i].Length);
                    WriteInt(stream, entry.Pos, 4);
                    WriteInt(stream, entry.Size, 4);
                }
                foreach (var entry in Entries) stream.Write(data[entry], 0, entry.Size);
                return stream.ToArray();
            }
        }

        /// <summary>
        /// Builds the int with the first byte most significant for big-endian, or the last byte
        /// most significant for little-endian: {0, 5} with length 2 gives 5 big-endian and 1280
        /// little-endian. A short read throws EndOfStreamException instead of returning a partial
        /// value.
        /// </summary>
        int ReadInt(BinaryReader reader, int length)
        {
            var bytes = reader.ReadBytes(length);
            if (bytes.Length < length) throw new EndOfStreamException();
            int value = 0;
            for (int i = 0; i < length; i++)
                value |= bytes[Endian == Endianness.BigEndian ? i : length - 1 - i] << (8 * (length - 1 - i));
            return value;
        }

        /// <summary>
        /// Writes the low length bytes of value in the chosen order. The byte cast keeps the low 8
        /// bits of each shifted value, so a number written with length 2 keeps only its low 16
        /// bits.
        /// </summary>
        void WriteInt(Stream stream, int value, int length)
        {
            for (int i = 0; i < length; i++) {
                int shift = Endian == Endianness.BigEndian ? 8 * (length - 1 - i) : 8 * i;
                stream.WriteByte((byte)(value >> shift));
            }
        }
    }
}
