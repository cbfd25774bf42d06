/*
 * Starts the application and keeps its rich presence status up to date. With no arguments it opens
 * the main form; otherwise it opens an editor on the first argument. Handlers on the app events
 * reset the start time, state text and large icon each time they fire.
 */
using System;
using System.ExtendedTypes;
using System.IO;
using System.Windows.Forms;
using ARC.Classes;
using ARC.Properties;
using ARC.res;
using DiscordRPC;

namespace ARC {
    static class Program {
        public static Rpc RichPresence { get; private set; }

        [STAThread]
        static void Main(string[] args) {
            Res.InvokeTempPath();

            // The presence client and its event handlers are set up before any form runs, so
            // events raised by a form already find them attached.
            SetHandlers();

            // Only the no-argument path enables visual styles. If the given file does not exist,
            // Main returns without showing any window.
            if (args.Length == 0) {
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new MainForm());
            }
            else {
                var file = args[0];
                if (File.Exists(file)) Application.Run(SetDisposingLog(new MainArcEditor(file)));
            }
        }

        /// <summary>
        /// Adding logs for debugging.
        /// </summary>
        /// <param name="mainForm">Main form class</param>
        public static Form SetDisposingLog(Form mainForm) {
            // Checks only the form's direct child controls, and logs the name of each one that is
            // itself a Form when it is disposed. The form passed in is returned, so the call can
            // wrap a constructor.
            foreach (Control ctrl in mainForm.Controls) {
                if (ctrl is Form)
                    ctrl.Disposed += (s, e) => { Console.WriteLine($@"[sys] Disposed: {ctrl.Name}"); };
            }

            return mainForm;
        }

        public static void UpdateRpcLargeIcon() {
            RichPresence.Client.SetPresence(RichPresence.Client.UpdateLargeAsset(
                "https://images.example/profile.png",
                "Developed by the editor team, Other workers by contributors."
            ));
        }

        static DiscordRPC.RichPresence RestartRpcStartTime() =>
            RichPresence.Client.UpdateStartTime(DateTime.UtcNow);

        static void SetHandlers() {
            RichPresence = new Rpc();
            Console.WriteLine(@"[ARC] Handlers ready.");

            // The client is initialized before any presence field is set. Closing the main form
            // later clears the presence and deinitializes the client.
            RichPresence.Initialize();
            RestartRpcStartTime();
            RichPresence.Client.UpdateState(ArcResources.appDefaultStateString);
            RichPresence.Client.UpdateDetails(ArcResources.appDefaultDetails);
            UpdateRpcLargeIcon();

            AppEvents.Idle          += (s, e) => {
                RestartRpcStartTime();
                // The Idle flag picks the message: true shows the idle string, false shows the
                // working-on string.
                if (e)
                    UpdateRpcMessage(ArcResources.appIdleString);
                else
                    UpdateRpcMessage(ArcResources.appWorkingOnString);
                UpdateRpcLargeIcon();
            };
            AppEvents.MainFormClosing += (s, e) => {
                RichPresence.Client.ClearPresence();
                RichPresence.Deinitialize();
            };
            AppEvents.FileChanged     += (s, e) => OnFileChanged(e);
            AppEvents.Testing         += (s, e) => {
                RestartRpcStartTime();
                UpdateRpcMessage("Testing Console Edit");
                UpdateRpcLargeIcon();
            };
        }

        internal static void UpdateRpcMessage(string state) => RichPresence.Client.UpdateState(state);

        static void OnFileChanged(string e) {
            // The event text holds two paths joined by '<'. For example, "a.arc<b.arc" shows
            // "a.arc" with the size of b.arc.
            var args = e.Split('<');
            RestartRpcStartTime();
            UpdateRpcLargeIcon();
            Console.WriteLine(@"[ARC] File changed.");
            UpdateRpcMessage(Path.GetFileName(args[0]) + $" ({new FileInfo(args[1]).Length.ToBytesRepresentationString()})");
        }
    }
}
