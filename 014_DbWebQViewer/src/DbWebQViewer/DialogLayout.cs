/*
 * Builds small fixed dialogs in code by stacking rows downward, using the form's ClientSize.Height
 * as the position of the next row. Begin must run first, since it sets the width to 400 and leaves
 * a 12-pixel top margin. Each Field call places its row at the current height and grows the form
 * below it, and OkCancel adds the button row and its 35-pixel strip last.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DbWebQViewer
{
    /// <summary>
    /// Lays out the viewer's small dialogs: labelled text boxes one under the other, then OK and
    /// Cancel (or the caller's own buttons) at the bottom right.
    /// </summary>
    internal static class DialogLayout
    {
        public static void Begin(Form form, string title)
        {
            form.Text = title;
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.StartPosition = FormStartPosition.CenterParent;
            form.MinimizeBox = false;
            form.MaximizeBox = false;
            form.ShowInTaskbar = false;
            form.ClientSize = new Size(400, 12);
        }

        public static TextBox Field(Form form, string name, string label, int lines)
        {
            Label lbl = new Label();
            lbl.Text = label;
            // The label sits 3 pixels lower than its text box so the two texts line up.
            lbl.SetBounds(12, form.ClientSize.Height + 3, 90, 17);
            TextBox txt = new TextBox();
            txt.Name = name;
            txt.Multiline = lines > 1;
            if (txt.Multiline) txt.ScrollBars = ScrollBars.Vertical;
            // Height is 20 plus 13 per extra line: one line gives 20 and six lines give 85.
            // Starting at 12, the first box spans 12 to 32 and the form becomes 40 high.
            txt.SetBounds(105, form.ClientSize.Height, 283, 20 + 13 * (lines - 1));
            form.Controls.Add(lbl);
            form.Controls.Add(txt);
            form.ClientSize = new Size(form.ClientSize.Width, txt.Bottom + 8);
            return txt;
        }

        public static Button Button(Form form, string name, string text, int right, EventHandler click)
        {
            Button btn = new Button();
            btn.Name = name;
            btn.Text = text;
            // right is the button's right edge. The button sits 4 pixels below the last row,
            // outside the client area until the caller adds the button strip.
            btn.SetBounds(right - 75, form.ClientSize.Height + 4, 75, 23);
            btn.Click += click;
            form.Controls.Add(btn);
            return btn;
        }

        /// <summary>OK runs ok and closes; Cancel closes. Enter and Esc press them.</summary>
        public static void OkCancel(Form form, EventHandler ok)
        {
            // OK runs the caller's handler before closing, so its state is already set when
            // ShowDialog returns.
            form.AcceptButton = Button(form, "btnOK", "OK", 307, delegate(object sender, EventArgs e) { ok(sender, e); form.Close(); });
            form.CancelButton = Button(form, "btnCancel", "Cancel", 388, delegate { form.Close(); });
            form.ClientSize = new Size(form.ClientSize.Width, form.ClientSize.Height + 35);
        }
    }
}
