/*
 * Runs Program's start-up through Ui.StartProgram on the shared UI thread. Checks that window
 * events drive the rich presence, that archives open, edit and save through the editor, and that
 * an empty archive is refused. Each UI test resets the event handlers first so handlers from
 * earlier runs do not fire.
 */
using System;
using System.ExtendedTypes;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ARC.Classes;
using ARC.Properties;
using ARC.Workers.ARC;
using Xunit;

namespace ARC.Tests
{
    public class ProgramTests
    {
        [Fact]
        public void MainFormIsIdleOpensArchivesAndClearsPresenceOnClose() => Ui.Run(() => {
            Ui.StartProgram();
            var form = new MainForm();
            form.Show();
            // Pumping lets Shown fire, which sets the idle state.
            Ui.Pump();
            Assert.Equal(ArcResources.appIdleString, Ui.State);

            var editor = form.OpenArchive(Ui.SampleArchive());
            Assert.Equal(2, editor.ListEntries.Items.Count);
            editor.Close();
            // Closing the editor signals idle again after opening it signalled work.
            Assert.Equal(ArcResources.appIdleString, Ui.State);

            form.Close();
            // Closing the main window raises MainFormClosing, after which no presence is set.
            Assert.Null(Program.RichPresence.Client.CurrentPresence);
        });

        [Fact]
        public void EditorListsEntriesAndPresenceShowsNameAndSize() => Ui.Run(() => {
            Ui.StartProgram();
            var file = Ui.SampleArchive();
            string changed = null;
            // A handler attached only around construction captures the FileChanged argument of
            // this one editor.
            EventHandler<string> seen = (s, e) => changed = e;
            AppEvents.FileChanged += seen;
            var editor = new MainArcEditor(file);
            AppEvents.FileChanged -= seen;

            var rows = editor.ListEntries.Items.Cast<ListViewItem>().Select(i => i.SubItems[0].Text + "=" + i.SubItems[1].Text);
            Assert.Equal(new[] { "splashes.txt=23", "languages.loc=3" }, rows);
            Assert.Equal(file + "<" + file, changed);
            // The sample file has 49 header bytes (4 + 22 for splashes.txt + 23 for languages.loc)
            // plus 26 data bytes, 75 in all, which is below 1024 and so reads as "75 B".
            Assert.Equal($"{Path.GetFileName(file)} ({new FileInfo(file).Length} B)", Ui.State);
            editor.Dispose();
        });

        [Fact]
        public void MissingFileOpensNoWindow() => Ui.Run(() => {
            int before = Application.OpenForms.Count;
            Ui.StartProgram();
            Assert.Equal(before, Application.OpenForms.Count);
        });

        [Fact]
        public void EditedTextEntryIsSavedAndDiscardLeavesIt() => Ui.Run(() => {
            Ui.StartProgram();
            var file = Ui.SampleArchive();
            var editor = new MainArcEditor(file);
            var entry = editor.Archive.Entries[0];

            var window = editor.OpenEntry(entry);
            var text = (RichTextBox)window.Controls.Find("InputTextBox", true)[0];
            text.Text = "Changed";
            ((Button)window.Controls.Find("ButtonDiscard", true)[0]).PerformClick();
            Assert.Equal("Hello world foo bar foo", Encoding.UTF8.GetString(editor.Archive.GetData(entry)));

            window = editor.OpenEntry(entry);
            text = (RichTextBox)window.Controls.Find("InputTextBox", true)[0];
            Assert.Equal("Hello world foo bar foo", text.Text);
            text.Text = "New splash";
            ((Button)window.Controls.Find("ButtonSaveChanges", true)[0]).PerformClick();
            // Save Changes writes the text into the archive and closes the window, which disposes
            // it; the file itself changes only when SaveArchive runs.
            Assert.True(window.IsDisposed);
            editor.SaveArchive();
            editor.Dispose();

            var reopened = new MainArcEditor(file);
            Assert.Equal("New splash", Encoding.UTF8.GetString(reopened.Archive.GetData(reopened.Archive.Entries[0])));
            // "New splash" is 10 UTF-8 bytes, so the reopened list shows 10.
            Assert.Equal("10", reopened.ListEntries.Items[0].SubItems[1].Text);
            reopened.Dispose();
        });

        [Fact]
        public void EmptyArchiveIsRefusedAndTheOldFileStays() => Ui.Run(() => {
            Ui.StartProgram();
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".arc");
            // Four zero bytes read as a count of 0, an archive with no entries.
            File.WriteAllBytes(file, new byte[4]);
            var editor = new MainArcEditor(file);
            string shown = null;
            // The save error appears in a modal message box, answered here by reading its text and
            // closing it.
            Ui.Answer(editor.SaveArchive, box => { shown = Ui.AllText(box); box.Close(); });
            Assert.Contains("Warning: Data was empty!", shown);
            Assert.Equal(new byte[4], File.ReadAllBytes(file));
            editor.Dispose();
        });

        [Fact]
        public void EveryHandlerUpdatesThePresence() => Ui.Run(() => {
            Ui.StartProgram();
            // Before any window exists, the presence holds the default state and details.
            Assert.Equal(ArcResources.appDefaultStateString, Ui.State);
            Assert.Equal(ArcResources.appDefaultDetails, Program.RichPresence.Client.CurrentPresence.Details);
            AppEvents.OnIdle(null, false);
            Assert.Equal(ArcResources.appWorkingOnString, Ui.State);
            AppEvents.OnTesting(null);
            Assert.Equal("Testing Console Edit", Ui.State);
            AppEvents.OnIdle(null, true);
            Assert.Equal(ArcResources.appIdleString, Ui.State);
            Assert.Equal("https://images.example/profile.png", Program.RichPresence.Client.CurrentPresence.Assets.LargeImageKey);
        });

        [Fact]
        public void SizesReadAsText()
        {
            // 1536 / 1024 = 1.5 KB, and 2097152 divided twice by 1024 is exactly 2, printed
            // without decimals.
            Assert.Equal("512 B", 512L.ToBytesRepresentationString());
            Assert.Equal("1.5 KB", 1536L.ToBytesRepresentationString());
            Assert.Equal("2 MB", (2L * 1024 * 1024).ToBytesRepresentationString());
        }
    }
}
