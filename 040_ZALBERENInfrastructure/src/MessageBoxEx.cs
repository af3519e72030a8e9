/*
 * Shows modal message boxes with warning, error or information icons and an OK button, or a
 * question icon with Yes and No buttons. Each one-argument overload captions the box with the
 * program's product name by passing it to the matching two-argument overload, so the two differ
 * only in the caption.
 */
using System.Windows.Forms;

namespace ZALBEREN.Infrastructure.Common.MessageBoxEx
{
    /// <summary>
    /// MessageBoxEx
    /// </summary>
    public static class MessageBoxEx
    {
        /// <summary>
        /// Shows the warning message, captioned with the product name of the program.
        /// </summary>
        public static void ShowWarningMessage(string message)
        {
            MessageBoxEx.ShowWarningMessage(message, Application.ProductName);
        }

        /// <summary>
        /// The caller's title replaces the product name as the caption, and the call returns only
        /// after the user closes the box.
        /// </summary>
        public static void ShowWarningMessage(string message, string title)
        {
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        public static void ShowErrorMessage(string message)
        {
            MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
        }

        public static void ShowErrorMessage(string message, string title)
        {
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public static void ShowInformationMessage(string message)
        {
            MessageBoxEx.ShowInformationMessage(message, Application.ProductName);
        }

        public static void ShowInformationMessage(string message, string title)
        {
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// No is the default button, so pressing Enter declines.
        /// </summary>
        public static DialogResult ShowYesNoConfirmation(string message)
        {
            // Callers check for DialogResult.Yes, since Button2 here is the No button.
            return MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
        }
    }
}
