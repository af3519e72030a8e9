/*
 * Builds the whole dialog in its constructor without a designer: one label holds all the text, and
 * one OK button is both the accept and the cancel button, so Enter and Esc each close it with
 * DialogResult.OK.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace DbDeposit
{
    /// <summary>
    /// Shows the program's name, version and copyright from its assembly.
    /// </summary>
    public class AboutBox : Form
    {
        public AboutBox()
        {
            Assembly assembly = Assembly.GetExecutingAssembly();
            AssemblyCopyrightAttribute copyright = (AssemblyCopyrightAttribute)Attribute.GetCustomAttribute(assembly, typeof(AssemblyCopyrightAttribute));
            Label lblText = new Label();
            lblText.Text = Application.ProductName + "\r\nVersion " + Application.ProductVersion
                + (copyright != null ? "\r\n" + copyright.Copyright : "") + "\r\n\r\nDeposits documents with their index values into DbArchive.";
            lblText.SetBounds(12, 12, 320, 90);
            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            btnOK.SetBounds(257, 110, 75, 25);
            Controls.AddRange(new Control[] { lblText, btnOK });
            AcceptButton = CancelButton = btnOK;
            Text = "About " + Application.ProductName;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            // This size fits the bounds set above with a 12 px margin: the label and button end at
            // x 332 and the button's bottom is at 135, giving 344 by 147.
            ClientSize = new Size(344, 147);
            Name = "AboutBox";
        }
    }
}
