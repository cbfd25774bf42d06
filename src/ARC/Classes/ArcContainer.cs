using ARC.Properties;
using ARC.Workers;
using ARC.Workers.ARC;
using System.ExtendedTypes;
using System.Windows.Forms;

namespace ARC.Classes
{
	/// <summary>
	/// Holds fixed name lists for archive contents. The arrays are static readonly, so the
	/// references cannot change, but their elements can still be reassigned.
	/// </summary>
	public class ArcContainer
	{
		public ArcContainer(string filename)
		{
		}
		// Conts & Vars:
        /// <summary>
        /// UI files
        /// </summary>
        public static readonly string[] FUI = {
            "skin",
            "skinGraphics",
            "skinGraphicsInGame",
            "skinGraphicsHud",
            "skinPS3",
            "Intro720",
            "Intro480",
        };
        /// <summary>
        /// Files that store game data.
        /// </summary>
        public static readonly string[] Data = {
            "languages.loc",
            "splashes.txt",
            "HTMLColours.col",
        };
        /// <summary>
        /// Directories that storing game data.
        /// </summary>
        public static readonly string[] Dirs = {
            "Graphics",
            "Structures",
        };
	}
}
