using System.ExtendedTypes;

namespace ARC.Workers.ARC
{
    /// <summary>
	/// A file entry class
	/// </summary>
	public class ArcEntry
    {
        // Data
        string name;
        /// <summary>
        /// The parameterless constructor leaves Name null and Size and Pos at zero.
        /// </summary>
        int size;
        int pos;

        //.ctor
        public ArcEntry()
        {
        }
        /// <summary>
        /// Values are stored as given, with no checks. Being int, Size and Pos cannot exceed
        /// Int32.MaxValue.
        /// </summary>
        public ArcEntry(string name, int size, int pos)
        {
            this.name = name;
            this.size = size;
            this.pos = pos;
        }

        // Props
        /// <summary>
        /// Name of this entry
        /// </summary>
        public string Name { get => name; set => name = value; }
        /// <summary>
        /// Uncompressed size
        /// </summary>
        public int Size { get => size; set => size = value; }
        /// <summary>
        /// Pos within the file
        /// </summary>
        public int Pos { get => pos; set => pos = value; }
    }
}
