/*
 * Hosts a rich text box editor with buttons for zooming, finding, replacing, inserting a § sign,
 * saving and discarding. Every text edit raises OnTextValueChanged with the full text and
 * refreshes the info label, which mouse moves over the box also refresh. Save and Discard only
 * raise OnCloseRequested with OK or Cancel, leaving the host to act on the text.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DORVOVAN.Pelrifen.LOC;

namespace ARC.res.TEXT {
  public partial class TextEditionControl : UserControl {
    [Browsable(true),Category("Settings")]
    public decimal FontChangeIncrement {
      get; set;
    } = .3m;

    [Browsable(true), Category("Settings")]
    public Color FoundCheckColor {
      get; set;
    } = Color.Green;

    public TextEditionControl() => InitializeComponent();
    private void FindText(string check) {
      string txt = GetText();
      var progress = ProgressionForm.Instance("Please wait.", string.Format("Finding matches on {0}", txt.Length));
      // matches holds the start offset of each match within the text taken above.
      int[] matches = txt.Find(check);
      // Matches are found on the UI thread; this worker only colours them, handing each selection
      // back to the UI thread through FuiEditor.MainThread.Invoke.
      Thread t = new Thread(() => {
        try {
          int done = 0;
          foreach (var index in matches) {
            string rest = txt.Substring(index);
            // The coloured span runs from the match start to the next space, so a match at 0 in
            // "foo bar" colours 3 characters.
            int length = rest.Split(' ').First().Length;

            FuiEditor.MainThread.Invoke(this, () => {
              InputTextBox.Select(index, length);
              InputTextBox.SelectionColor = FoundCheckColor;
              // Selecting the first character afterwards moves the selection off the match,
              // leaving only its colour visible.
              InputTextBox.Select(0, 1);
            });
            done++;
            FuiEditor.MainThread.Invoke(progress, () => progress.Refresh(done, matches.Length, "Please wait.", string.Format("Finding matches... {0}/{1}", done, matches.Length)));
          }
        } catch (Exception x) {
          MessageBox.Show(x.ToInfo(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
      }) {
        Name = "text",
        Priority = ThreadPriority.Normal,
        IsBackground = true
      };
      t.Start();
      // The thread has only just started here, so this count can appear while colouring is still
      // going on.
      MessageBox.Show($"{matches.Length} coincidences.", "Match result.", MessageBoxButtons.OK);
    }
    private Font GetFont() => InputTextBox.Font;
    private string GetText() => InputTextBox.Text;
    private string SetText(string text) => InputTextBox.Text = text;
    private void PlusFont(decimal plus) {
      Font f = GetFont();
      // The step is added in points, so at 8.25pt a 0.3 increment gives 8.55pt. A step that
      // would take the size to zero or below leaves the font as it is.
      float size = f.SizeInPoints + (float)plus;
      if (size <= 0) return;
      InputTextBox.Font = new Font(f.FontFamily, size, f.Style);
      // The old font is disposed only after the box holds its replacement.
      f.Dispose();
    }
    private void ButtonZoom_Click(object sender, EventArgs e) {
      PlusFont(FontChangeIncrement);
    }

    private void ButtonZoomMinus_Click(object sender, EventArgs e) {
      PlusFont(-FontChangeIncrement);
    }

    private void ButtonReplace_Click(object sender, EventArgs e) => new TextReplacementForm(this).ShowDialog();

    private void ButtonColorInsert_Click(object sender, EventArgs e) => SetText(GetText() + "§");

    private void ButtonFind_Click(object sender, EventArgs e) {
      var r = ValueForm.Show("Type a phrase or word to find in the editor..", "Find", out ValueForm f, "Find", "Cancel");
      // An empty entry returns before the cancel and OK checks.
      if (r.Value == string.Empty) return;
      if (!r.Cancelled && r.Result == DialogResult.OK) {
        FindText(r.Value);
      }
    }

    public event EventHandler<string> OnTextValueChanged;
    public event EventHandler<DialogResult> OnCloseRequested;

    private void InputTextBox_TextChanged(object sender, EventArgs e) {
      // Also raises this control's own TextChanged, so subscribers to it see every edit in the
      // box.
      base.OnTextChanged(e);
      OnTextValueChanged?.Invoke(sender, GetText());
      UpdateInfo();
    }

    private void UpdateInfo() {
      try {
        const string format = "Index:{0}, SelLength:{1}\r\nLength:{2}, B: {3}b";
        // The byte count is for the text in Encoding.Default, not for its character length.
        string bytes = Encoding.Default.GetBytes(GetText()).Length.ToBytesRepresentationString();
        LabelInfo.Text = string.Format(format, InputTextBox.SelectionStart, InputTextBox.SelectionLength, InputTextBox.TextLength, bytes);
      } catch (Exception x) {
        MessageBox.Show(x.ToInfo(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
      }
    }

    private void ButtonDiscard_Click(object sender, EventArgs e) {
      OnCloseRequested?.Invoke(sender, DialogResult.Cancel);
    }

    private void ButtonSaveChanges_Click(object sender, EventArgs e) {
      OnCloseRequested?.Invoke(sender, DialogResult.OK);
    }

    private void InputTextBox_MouseMove(object sender, MouseEventArgs e) => UpdateInfo();
  }
}
