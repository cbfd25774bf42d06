/*
 * One reusable progress window: Instance creates it on first use or after it was closed and
 * disposed, sets its title and text, and shows it modeless; Refresh then updates the text and bar
 * in place.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DORVOVAN.Pelrifen.LOC
{
    /// <summary>
    /// A progress window; Instance shows the one window, Refresh moves its bar.
    /// </summary>
    public class ProgressionForm : Form
    {
        static ProgressionForm instance;
        readonly Label LabelText = new Label { Dock = DockStyle.Top, Height = 30 };
        readonly ProgressBar Bar = new ProgressBar { Dock = DockStyle.Top };

        ProgressionForm()
        {
            ClientSize = new Size(320, 60);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(Bar);
            Controls.Add(LabelText);
        }

        public static ProgressionForm Instance(string title, string text)
        {
            // Closing a modeless form disposes it, so a closed window is replaced rather than
            // shown again.
            if (instance == null || instance.IsDisposed) instance = new ProgressionForm();
            instance.Text = title;
            instance.LabelText.Text = text;
            instance.Show();
            return instance;
        }

        public void Refresh(int value, int max, string title, string text)
        {
            Text = title;
            LabelText.Text = text;
            // Maximum is set first so the clamped value fits the new range; e.g. 120 with a
            // maximum of 100 shows a full bar.
            Bar.Maximum = max;
            Bar.Value = System.Math.Min(value, max);
        }
    }
}
