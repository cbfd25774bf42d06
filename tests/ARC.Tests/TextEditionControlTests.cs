/*
 * Drives a TextEditionControl hosted in a shown form through its named buttons: find with its
 * prompt and count box, whole-text replace, zoom in and out, inserting a colour mark, and the two
 * close requests. Also checks the plain Find extension that lists where matches start.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ARC.res.TEXT;
using DORVOVAN.Pelrifen.LOC;
using Xunit;

namespace ARC.Tests
{
    public class TextEditionControlTests
    {
        /// <summary>
        /// Searches nested controls too and takes the first match; a missing name throws when
        /// indexing the empty result.
        /// </summary>
        static T Get<T>(Control c, string name) where T : Control => (T)c.Controls.Find(name, true)[0];

        static (Form, TextEditionControl, RichTextBox) Editor(string text)
        {
            var editor = new TextEditionControl { Dock = DockStyle.Fill };
            var form = new Form();
            form.Controls.Add(editor);
            form.Show();
            var box = Get<RichTextBox>(editor, "InputTextBox");
            box.Text = text;
            return (form, editor, box);
        }

        [Fact]
        public void FindCountsAndColoursEveryMatch() => Ui.Run(() => {
            var (form, editor, box) = Editor("foo bar foobaz foo");
            string count = null;
            // Find opens two modal boxes in turn: the ValueForm prompt, answered with foo, and
            // then a result box whose text is captured.
            Ui.Answer(Get<Button>(editor, "ButtonFind").PerformClick,
                ask => { ((ValueForm)ask).InputValue.Text = "foo"; ((ValueForm)ask).ButtonOk.PerformClick(); },
                result => { count = Ui.AllText(result); result.Close(); });
            // foo starts at 0, 8 and 15 in "foo bar foobaz foo", three matches.
            Assert.Contains("3 coincidences.", count);
            // Extra pumping gives queued work time to run before the colours are read.
            for (int i = 0; i < 20; i++) Ui.Pump();
            box.Select(8, 6);
            // The six characters from index 8 are expected to read green, and "bar" at index 4 is
            // not.
            Assert.Equal(Color.Green.ToArgb(), box.SelectionColor.ToArgb());
            box.Select(4, 3);
            Assert.NotEqual(Color.Green.ToArgb(), box.SelectionColor.ToArgb());
            form.Dispose();
        });

        [Fact]
        public void EmptyOrCancelledFindDoesNothing() => Ui.Run(() => {
            var (form, editor, box) = Editor("foo");
            // An empty value and a cancelled prompt must each open no further box, because
            // Ui.Answer fails when a dialog beyond the given answers appears.
            Ui.Answer(Get<Button>(editor, "ButtonFind").PerformClick, ask => ((ValueForm)ask).ButtonOk.PerformClick());
            Ui.Answer(Get<Button>(editor, "ButtonFind").PerformClick,
                ask => { ((ValueForm)ask).InputValue.Text = "foo"; ((ValueForm)ask).ButtonCancel.PerformClick(); });
            form.Dispose();
        });

        [Fact]
        public void ReplaceZoomInsertInfoSaveAndDiscard() => Ui.Run(() => {
            var (form, editor, box) = Editor("a cat and a cat");
            Ui.Answer(Get<Button>(editor, "ButtonReplace").PerformClick, dialog => {
                var replace = (TextReplacementForm)dialog;
                replace.InputFind.Text = "cat";
                replace.InputReplace.Text = "dog";
                replace.ButtonReplaceAll.PerformClick();
            });
            Assert.Equal("a dog and a dog", box.Text);

            float size = box.Font.SizeInPoints;
            Get<Button>(editor, "ButtonZoom").PerformClick();
            // Each zoom step is 0.3 point, checked to two decimals.
            Assert.Equal(size + .3f, box.Font.SizeInPoints, 2);
            Get<Button>(editor, "ButtonZoomM").PerformClick();
            Assert.Equal(size, box.Font.SizeInPoints, 2);
            for (int i = 0; i < 40; i++) Get<Button>(editor, "ButtonZoomM").PerformClick();
            // Forty steps down would pass zero, yet the size must stay between 0.01 and 0.3 point.
            Assert.InRange(box.Font.SizeInPoints, .01f, .3f);

            string changed = null;
            editor.OnTextValueChanged += (s, t) => changed = t;
            Get<Button>(editor, "ButtonColorInsert").PerformClick();
            // Inserting a colour mark appends § and reports the new text: 15 characters plus the
            // mark gives Length:16.
            Assert.Equal("a dog and a dog§", changed);
            Assert.Contains("Length:16", Get<Label>(editor, "LabelInfo").Text);

            var results = new System.Collections.Generic.List<DialogResult>();
            editor.OnCloseRequested += (s, r) => results.Add(r);
            Get<Button>(editor, "ButtonSaveChanges").PerformClick();
            Get<Button>(editor, "ButtonDiscard").PerformClick();
            // Save Changes requests OK and Discard requests Cancel, in click order.
            Assert.Equal(new[] { DialogResult.OK, DialogResult.Cancel }, results.ToArray());
            form.Dispose();
        });

        [Fact]
        public void FindGivesTheStartOfEveryMatch()
        {
            Assert.Equal(new[] { 0, 8, 15 }, "foo bar foobaz foo".Find("foo"));
            // The search resumes after each match, so overlapping matches are not counted: "aaaa"
            // gives 0 and 2, not 0, 1 and 2.
            Assert.Equal(new[] { 0, 2 }, "aaaa".Find("aa"));
            Assert.Empty("abc".Find("x"));
        }
    }
}
