using System;

namespace ARC.Classes
{
    /// <summary>
    /// Application-wide events; the windows raise them and Program updates the presence.
    /// </summary>
    public static class AppEvents
    {
        /// <summary>
        /// True when idle, false when working on a file.
        /// </summary>
        public static event EventHandler<bool> Idle;
        public static event EventHandler MainFormClosing;
        /// <summary>
        /// The argument has the form "namePath&lt;sizePath".
        /// </summary>
        public static event EventHandler<string> FileChanged;
        public static event EventHandler Testing;

        internal static void OnIdle(object sender, bool idle) => Idle?.Invoke(sender, idle);
        internal static void OnMainFormClosing(object sender) => MainFormClosing?.Invoke(sender, EventArgs.Empty);
        internal static void OnFileChanged(object sender, string file) => FileChanged?.Invoke(sender, file + "<" + file);
        internal static void OnTesting(object sender) => Testing?.Invoke(sender, EventArgs.Empty);
    }
}
