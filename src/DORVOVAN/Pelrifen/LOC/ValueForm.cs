/*
 * Modal prompt for one line of text, created only through the static Show, which runs the dialog
 * to completion and keeps its result for Value and Cancelled.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DORVOVAN.Pelrifen.LOC
{
    /// <summary>
    /// Asks the user for one value.
    /// </summary>
    public class ValueForm : Form
    {
        internal readonly TextBox InputValue = new TextBox { Dock = DockStyle.Top };
        internal readonly Button ButtonOk = new Button { DialogResult = DialogResult.OK, Dock = DockStyle.Right };
        internal readonly Button ButtonCancel = new Button { DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };

        public string Value => InputValue.Text;
        /// <summary>
        /// Anything but OK counts as cancelled, including closing the window from its title bar.
        /// </summary>
        public bool Cancelled => Result != DialogResult.OK;
        public DialogResult Result { get; private set; } = DialogResult.None;

        ValueForm(string prompt, string title, string okText, string cancelText)
        {
            Text = title;
            ClientSize = new Size(360, 80);
            StartPosition = FormStartPosition.CenterParent;
            ButtonOk.Text = okText;
            ButtonCancel.Text = cancelText;
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 26 };
            buttons.Controls.Add(ButtonOk);
            buttons.Controls.Add(ButtonCancel);
            Controls.Add(buttons);
            Controls.Add(InputValue);
            Controls.Add(new Label { Text = prompt, Dock = DockStyle.Top });
            // Enter presses OK and Escape presses Cancel; each button's DialogResult closes the
            // modal form.
            AcceptButton = ButtonOk;
            CancelButton = ButtonCancel;
        }

        /// <summary>
        /// Returns the same form it puts in f. A modal form is hidden, not disposed, when it
        /// closes, so Value is still readable afterwards.
        /// </summary>
        public static ValueForm Show(string prompt, string title, out ValueForm f, string okText, string cancelText)
        {
            f = new ValueForm(prompt, title, okText, cancelText);
            f.Result = f.ShowDialog();
            return f;
        }
    }
}
