/*
 * Loads one archive into an ArcFile, shows its entries as name and size rows, lets the user edit
 * entries whose name ends in .txt in a separate window, and writes the whole archive back to the
 * same path. The constructor raises the working signal, reads the file and lists it, and closing
 * the form raises the idle signal. Edits change only the in-memory archive until SaveArchive runs,
 * which rebuilds and writes the file and then raises FileChanged again.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using ARC.Classes;
using ARC.res.TEXT;
using ARC.Workers.ARC;

namespace ARC
{
    /// <summary>
    /// Lists the entries of an archive, edits its text entries and saves it.
    /// </summary>
    public class MainArcEditor : Form
    {
        /// <summary>
        /// Path the archive was read from; SaveArchive writes back to the same path.
        /// </summary>
        readonly string file;
        internal readonly ArcFile Archive;
        internal readonly ListView ListEntries = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false };
        readonly Button ButtonSave = new Button { Text = "Save archive", Dock = DockStyle.Bottom };

        public MainArcEditor(string file)
        {
            this.file = file;
            Text = "ARC - " + Path.GetFileName(file);
            ClientSize = new Size(480, 360);
            ListEntries.Columns.Add("Name", 300);
            ListEntries.Columns.Add("Size", 120);
            Controls.Add(ListEntries);
            Controls.Add(ButtonSave);
            // Each row's Tag holds its ArcEntry, and MultiSelect is off, so the first selected
            // item is the activated row.
            ListEntries.ItemActivate += (s, e) => OpenEntry((ArcEntry)ListEntries.SelectedItems[0].Tag);
            ButtonSave.Click += (s, e) => SaveArchive();
            FormClosed += (s, e) => AppEvents.OnIdle(this, true);

            // Working is signalled before the file is read, and FileChanged is raised only after
            // the rows are listed, so presence handlers see the busy state first and then the
            // file.
            AppEvents.OnIdle(this, false);
            Archive = new ArcFile(file);
            ListArchive();
            AppEvents.OnFileChanged(this, file);
        }

        void ListArchive()
        {
            ListEntries.Items.Clear();
            foreach (var entry in Archive.Entries)
                ListEntries.Items.Add(new ListViewItem(new[] { entry.Name, entry.Size.ToString() }) { Tag = entry });
        }

        /// <summary>
        /// Opens a text entry in a <see cref="TextEditionControl"/>; Save Changes puts the text back.
        /// </summary>
        internal Form OpenEntry(ArcEntry entry)
        {
            // The extension check is an exact ordinal comparison, so "notes.TXT" is refused like a
            // binary entry and the caller gets null.
            if (Path.GetExtension(entry.Name) != ".txt") {
                MessageBox.Show($"{entry.Name} is not a text entry.", "ARC", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return null;
            }
            var editor = new TextEditionControl { Dock = DockStyle.Fill };
            // Entry bytes are decoded as UTF-8 and encoded the same way on save, so plain ASCII
            // text keeps its byte count.
            editor.InputTextBox.Text = Encoding.UTF8.GetString(Archive.GetData(entry));
            var window = new Form { Text = entry.Name, ClientSize = new Size(640, 480) };
            window.Controls.Add(editor);
            editor.OnCloseRequested += (s, result) => {
                // Only Save Changes (OK) writes back, and re-listing refreshes the size column,
                // e.g. "New splash" then shows 10. Discard only closes the window.
                if (result == DialogResult.OK) {
                    Archive.SetData(entry, Encoding.UTF8.GetBytes(editor.InputTextBox.Text));
                    ListArchive();
                }
                window.Close();
            };
            // Shown modeless and owned by the editor, so several entries can be open at once, and
            // each Save Changes replaces only its own entry's bytes.
            window.Show(this);
            return window;
        }

        internal void SaveArchive()
        {
            // Any exception from rebuilding or writing, including the refusal of an empty archive,
            // ends in an error box; FileChanged is raised only after a successful write.
            try {
                Archive.Save(file);
                AppEvents.OnFileChanged(this, file);
            } catch (Exception x) {
                MessageBox.Show(x.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
