/*
 * Start window with one button that picks a file and opens it in a new MainArcEditor owned by this
 * form. It signals idle once shown and raises MainFormClosing when closing, and the presence
 * handling listens for both.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ARC.Classes;

namespace ARC
{
    /// <summary>
    /// The main window: opens an .arc file in a <see cref="MainArcEditor"/>.
    /// </summary>
    public class MainForm : Form
    {
        readonly Button ButtonOpen = new Button { Text = "Open archive...", Dock = DockStyle.Top, Height = 40 };

        public MainForm()
        {
            Text = "ARC";
            ClientSize = new Size(320, 120);
            Controls.Add(ButtonOpen);
            ButtonOpen.Click += (s, e) => {
                using (var dialog = new OpenFileDialog { Filter = "ARC archives (*.arc)|*.arc|All files (*.*)|*.*" })
                    if (dialog.ShowDialog(this) == DialogResult.OK) OpenArchive(dialog.FileName);
            };
            // Shown fires after the first display, so idle is signalled only once the window is
            // visible.
            Shown += (s, e) => AppEvents.OnIdle(this, true);
            FormClosing += (s, e) => AppEvents.OnMainFormClosing(this);
        }

        /// <summary>
        /// Returns the editor so tests can inspect it; each call opens another window.
        /// </summary>
        internal MainArcEditor OpenArchive(string file)
        {
            var editor = new MainArcEditor(file);
            editor.Show(this);
            return editor;
        }
    }
}
