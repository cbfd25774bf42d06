using ARC.Classes;
using System;
using System.ExtendedTypes;
using System.IO;
using System.Windows.Forms;

namespace ARC.Workers
{
    /// <summary>
    /// Subclasses supply the byte order, the parsing and the rebuild; Save is shared.
    /// </summary>
    public abstract class FileBase
    {
        /// <summary>
        /// Byte order
        /// </summary>
	    public abstract Endianness Endian { get; set; }

        /// <summary>
        /// Reads the file specified as <paramref name="filename"/> .
        /// </summary>
        /// <param name="filename">The file path</param>
        public abstract void Read(string filename);

        /// <summary>
        /// Rebuilds the array into the corresponding binary array.
        /// </summary>
        public abstract byte[] Rebuild();

        /// <summary>
        /// Saves a file to the specified path.
        /// </summary>
        /// <param name="filename"></param>
        public void Save(string filename) {
            var arr = Rebuild();
            // Throwing before the write leaves any existing file at that path unchanged when the
            // rebuild produced no bytes.
            if (arr.Length == 0) throw new Exception($"Warning: Data was empty!");
            File.WriteAllBytes(filename, arr);
        }
    }
}
