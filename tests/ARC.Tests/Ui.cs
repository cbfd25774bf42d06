using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ARC.Tests
{
    /// <summary>
    /// One UI thread for every test, as Windows Forms wants; modal dialogs are answered by the test.
    /// </summary>
    static class Ui
    {
        static readonly BlockingCollection<Action> work = new BlockingCollection<Action>();

        static Ui()
        {
            var thread = new Thread(() => { foreach (var a in work.GetConsumingEnumerable()) a(); }) { IsBackground = true };
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
        }

        public static void Run(Action action)
        {
            Exception error = null;
            using (var done = new ManualResetEventSlim()) {
                work.Add(() => {
                    try { action(); } catch (Exception x) { error = x; } finally { done.Set(); }
                });
                done.Wait();
            }
            if (error != null) throw new Exception(error.Message, error);
        }

        /// <summary>
        /// Runs <paramref name="show"/> and answers the modal dialogs it opens, in turn, with
        /// <paramref name="answers"/>; a dialog beyond them is closed and fails the test.
        /// </summary>
        public static void Answer(Action show, params Action<Form>[] answers)
        {
            var seen = Application.OpenForms.Cast<Form>().ToList();
            int next = 0;
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (s, e) => {
                var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && !seen.Contains(f));
                if (dialog == null) return;
                seen.Add(dialog);
                if (next < answers.Length) answers[next++](dialog);
                else { dialog.Close(); next = -1; }
            };
            timer.Start();
            show();
            timer.Dispose();
            Assert.Equal(answers.Length, next);
        }

        /// <summary>
        /// All text of a form, its controls included, and the message of Mono's message box.
        /// </summary>
        public static string AllText(Control c) => c.Text + " "
            + c.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(c) + " "
            + string.Join(" ", c.Controls.Cast<Control>().Select(AllText));

        public static void Pump()
        {
            for (int i = 0; i < 5; i++) { Application.DoEvents(); Thread.Sleep(10); }
        }

        /// <summary>
        /// Program.Main with a file that does not exist: handlers set up, no window. The events
        /// lose the handlers of earlier starts first, as in a new process.
        /// </summary>
        public static void StartProgram()
        {
            foreach (var field in typeof(Classes.AppEvents).GetFields(BindingFlags.NonPublic | BindingFlags.Static))
                if (typeof(Delegate).IsAssignableFrom(field.FieldType)) field.SetValue(null, null);
            typeof(Program).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { new[] { Path.Combine(Path.GetTempPath(), "missing-" + Guid.NewGuid() + ".arc") } });
        }

        public static string State => Program.RichPresence.Client.CurrentPresence?.State;

        /// <summary>
        /// A big-endian archive with splashes.txt and languages.loc.
        /// </summary>
        public static string SampleArchive()
        {
            var arc = new Workers.ARC.ArcFile();
            arc.SetData(new Workers.ARC.ArcEntry { Name = "splashes.txt" }, System.Text.Encoding.UTF8.GetBytes("Hello world foo bar foo"));
            arc.SetData(new Workers.ARC.ArcEntry { Name = "languages.loc" }, new byte[] { 1, 2, 3 });
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".arc");
            arc.Save(file);
            return file;
        }
    }
}
