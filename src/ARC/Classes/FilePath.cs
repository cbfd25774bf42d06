/*
 * Wraps a path to an existing file. The path is split once into directory, base name and
 * extension, and only the FromFile factory can build an instance because the constructor is
 * private.
 */
using System.IO;

namespace ARC.Classes
{
    class FilePath
    {
        public string FileName { get; private set; }
        public string DirectoryName { get; private set; }
        public DirectoryInfo DirectoryInfo => new DirectoryInfo(DirectoryName);
        public string SafeFileName { get; private set; }
        public string Extension { get; private set; }

        private FilePath()
        {
        }

        /// <summary>
        /// Gets the length by reading the whole file into memory, so each call reads it from disk
        /// again.
        /// </summary>
        public long GetLength()
        {
            return File.ReadAllBytes(FileName).Length;
        }
        public static FilePath FromFile(string filename)
        {
            // Only a file that exists at call time gets a wrapper; any other path throws
            // FileNotFoundException with no message.
            if (File.Exists(filename)) {
                var fp = new FilePath();

                fp.FileName = filename;
                fp.DirectoryName = Path.GetDirectoryName(filename);
                fp.SafeFileName = Path.GetFileNameWithoutExtension(filename);
                fp.Extension = Path.GetExtension(filename);

                return fp;
            }

            throw new FileNotFoundException();
        }
    }
}
