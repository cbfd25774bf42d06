/*
 * Small form with Find and Replace fields that rewrites the whole text of the given editor's box
 * in one step and then closes.
 */
using System.Drawing;
using System.Windows.Forms;
using ARC.res.TEXT;

namespace DORVOVAN.Pelrifen.LOC
{
    /// <summary>
    /// Find and replace in the text of a <see cref="TextEditionControl"/>.
    /// </summary>
    public class TextReplacementForm : Form
    {
        internal readonly TextBox InputFind = new TextBox { Dock = DockStyle.Top };
        internal readonly TextBox InputReplace = new TextBox { Dock = DockStyle.Top };
        internal readonly Button ButtonReplaceAll = new Button { Text = "Replace all", Dock = DockStyle.Bottom };

        public TextReplacementForm(TextEditionControl editor)
        {
            Text = "Replace";
            ClientSize = new Size(360, 110);
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(ButtonReplaceAll);
            Controls.Add(InputReplace);
            Controls.Add(new Label { Text = "Replace with:", Dock = DockStyle.Top });
            Controls.Add(InputFind);
            Controls.Add(new Label { Text = "Find:", Dock = DockStyle.Top });
            ButtonReplaceAll.Click += (s, e) => {
                // String.Replace throws on an empty search string, so an empty Find only closes
                // the form. Matching is ordinal and case-sensitive: "a cat and a cat" with cat→dog
                // gives "a dog and a dog", while "Cat" would stay.
                if (InputFind.Text.Length > 0)
                    editor.InputTextBox.Text = editor.InputTextBox.Text.Replace(InputFind.Text, InputReplace.Text);
                Close();
            };
        }
    }
}
