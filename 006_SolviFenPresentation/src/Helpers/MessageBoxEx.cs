using System.Windows.Forms;

namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// MessageBoxEx
    /// </summary>
    public static class MessageBoxEx
    {
        #region public static methods
        /// <summary>
        /// Shows the warning message.
        /// </summary>
        /// <param name="message">The message.</param>
        public static void ShowWarningMessage(string message)
        {
            // The one-argument overloads all use "SolviFen" as the caption, so every dialog shows the
            // same title.
            MessageBoxEx.ShowWarningMessage(message, "SolviFen");
        }

        /// <summary>
        /// Shows the warning message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="title">The title.</param>
        public static void ShowWarningMessage(string message, string title)
        {
            // Only an OK button is shown, so the result is not returned.
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// Shows the error message.
        /// </summary>
        /// <param name="message">The message.</param>
        public static void ShowErrorMessage(string message)
        {
            MessageBoxEx.ShowErrorMessage(message, "SolviFen");
        }

        /// <summary>
        /// Shows the error message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="title">The title.</param>
        public static void ShowErrorMessage(string message, string title)
        {
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Shows the information message.
        /// </summary>
        /// <param name="message">The message.</param>
        public static void ShowInformationMessage(string message)
        {
            MessageBoxEx.ShowInformationMessage(message, "SolviFen");
        }

        /// <summary>
        /// Shows the information message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="title">The title.</param>
        public static void ShowInformationMessage(string message, string title)
        {
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Shows the OK cancel confirmation.
        /// </summary>
        /// <param name="message">The message.</param>
        public static DialogResult ShowOKCancelConfirmation(string message)
        {
            return MessageBoxEx.ShowOKCancelConfirmation(message, "SolviFen");
        }

        /// <summary>
        /// Shows the OK cancel confirmation.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="title">The title.</param>
        public static DialogResult ShowOKCancelConfirmation(string message, string title)
        {
            // Button2 makes Cancel the default, so pressing Enter does not confirm. Callers should
            // test for DialogResult.OK.
            return MessageBox.Show(message, title, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
        }

        /// <summary>
        /// Shows the yes no confirmation.
        /// </summary>
        /// <param name="message">The message.</param>
        public static DialogResult ShowYesNoConfirmation(string message)
        {
            return MessageBoxEx.ShowYesNoConfirmation(message, "SolviFen");
        }

        /// <summary>
        /// Shows the yes no confirmation.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="title">The title.</param>
        public static DialogResult ShowYesNoConfirmation(string message, string title)
        {
            // No is the default button, so pressing Enter declines. Only DialogResult.Yes or
            // DialogResult.No comes back.
            return MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
        }
        #endregion
    }
}
