using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using ZALBEREN.Globalization;

namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// Validation helper for the tables fields
    /// </summary>
    public static class ValidationHelper
    {
        #region Static Fields

        /// <summary>
        /// Allows an optional leading '+', then one or more spaces, hyphens, parentheses, x, X or
        /// digits. "+1 (555) 123-4567" matches, but "(+1) 555-123-4567" does not, because '+'
        /// counts only as the first character. No digit is required, so "x-()" also matches.
        /// </summary>
        private static Regex faxNumberPattern = new Regex(@"^[+]?([\s-()xX\d]+)$");
        /// <summary>
        /// Same pattern as fax numbers. Only the empty-input rule in IsPhoneNumberValid differs.
        /// </summary>
        private static Regex phoneNumberPattern = new Regex(@"^[+]?([\s-()xX\d]+)$");
        /// <summary>
        /// ASCII digits only, with no sign or decimal point.
        /// </summary>
        private static Regex numberPattern = new Regex("^[0-9]+$");

        /// <summary>
        /// Looked up once, when the class is first used, and kept from then on.
        /// </summary>
        public static string INVALID_FORMAT = MessageFactory.GetString("ErrorMsg_Invalid_Format");
        public static string REQUIRED_FIELD = MessageFactory.GetString("ErrorMsg_Required_Field");

        #endregion

        #region Static Public Methodss

         /// <summary>
        /// For the form KeyPress events. Only allow 0-9, backspace and delete
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void Number_KeyPress(Object sender, KeyPressEventArgs e)
        {
            // Convert.ToInt32 gives the character code, e.g. '7' is 55. Setting Handled to true
            // discards the key.
            int keyValue = Convert.ToInt32(e.KeyChar);

            // Lets through 48–57 ('0'–'9'), 8 (backspace) and 127. Ctrl+V arrives as 22 and is
            // discarded here.
            if ((keyValue >= 48 && keyValue <= 57) || keyValue == 127 || keyValue == 8)
                e.Handled = false;
            else
                e.Handled = true;
        }

        /// <summary>
        /// For the form KeyPress events. Only allow a-z 0-9 backspace and disallow punctuation.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void Nickname_KeyPress(Object sender, KeyPressEventArgs e)
        {
            int keyValue = Convert.ToInt32(e.KeyChar);

            // Lets through codes 8–13, digits, A–Z and a–z. Space, punctuation and Ctrl+V (22) are
            // discarded.
            if (((keyValue < 8 || keyValue > 13) && (keyValue < 48 || keyValue > 57)
                    && (keyValue < 65 || keyValue > 90) && (keyValue < 97 || keyValue > 122)))
                e.Handled = true;
            else
                e.Handled = false;
        }

        /// <summary>
        /// For the form KeyPress events. Disallow comma and hyphen
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void Name_KeyPress(Object sender, KeyPressEventArgs e)
        {
            int keyValue = Convert.ToInt32(e.KeyChar);
            // 44 is a comma and 45 a hyphen. Every other character, including control keys,
            // passes.
            if (keyValue == 44 || keyValue == 45)
                e.Handled = true;
            else
                e.Handled = false;

        }

        /// <summary>
        /// For the form KeyPress events. Disallow comma and hyphen
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void Company_KeyPress(Object sender, KeyPressEventArgs e)
        {
            // Same rule as Name_KeyPress.
            int keyValue = Convert.ToInt32(e.KeyChar);
            if (keyValue == 44 || keyValue == 45)
                e.Handled = true;
            else
                e.Handled = false;
        }

        /// <summary>
        /// Fax Number in the following pattern (xxx) xxx-xxxx, plus internal extension as "X|x +ext"
        /// e.g. (+1) 555-123-4567, (123) 456-7890 x234
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void FaxNumber_KeyPress(Object sender, KeyPressEventArgs e)
        {
            int keyValue = Convert.ToInt32(e.KeyChar);

            // Lets through 8–13, space (32), Ctrl+V (22), '(' and ')' (40, 41), '+' (43), '-'
            // (45), digits, 'X' (88) and 'x' (120). Pasted text is not filtered here, so
            // IsFaxNumberValid still has to check the result.
            if ((keyValue >= 8 && keyValue <= 13) || keyValue == 32 || keyValue == 22 || keyValue == 40 || keyValue == 41 ||
                keyValue == 43 || keyValue == 45 || (keyValue >= 48 && keyValue <= 57) || keyValue == 88 || keyValue == 120)
                e.Handled = false;
            else
                e.Handled = true;
        }

        /// <summary>
        /// Phone Number in the following pattern (xxx) xxx-xxxx, plus internal extension as "X|x."
        /// e.g. (+1) 555-123-4567, (123) 456-7890 x234
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        public static void PhoneNumber_KeyPress(Object sender, KeyPressEventArgs e)
        {
            int keyValue = Convert.ToInt32(e.KeyChar);

            // Same character set as FaxNumber_KeyPress.
            if ((keyValue >= 8 && keyValue <= 13) || keyValue == 32 || keyValue == 22 || keyValue == 40 || keyValue == 41 ||
                keyValue == 43 || keyValue == 45 || (keyValue >= 48 && keyValue <= 57) || keyValue == 88 || keyValue == 120)
                e.Handled = false;
            else
                e.Handled = true;
        }

        /// <summary>
        /// Determines whether [is fax number valid] [the specified fax number].
        /// </summary>
        /// <param name="faxNumber">The fax number.</param>
        /// <returns>
        ///     <c>true</c> if [is fax number valid] [the specified fax number]; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsFaxNumberValid(string faxNumber)
        {
            // A null or empty fax number is invalid.
            if (!String.IsNullOrEmpty(faxNumber) && faxNumberPattern.IsMatch(faxNumber))
            {
                return true;
            }
            else
            {
                return false;
            }

        }

        /// <summary>
        /// Determines whether [is phone number valid] [the specified phone number].
        /// </summary>
        /// <param name="phoneNumber">The phone number.</param>
        /// <returns>
        ///     <c>true</c> if [is phone number valid] [the specified phone number]; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsPhoneNumberValid(string phoneNumber)
        {
            // A null or empty phone number counts as valid, so the phone number is optional while
            // the fax number is required.
            if (String.IsNullOrEmpty(phoneNumber) || (!String.IsNullOrEmpty(phoneNumber) && phoneNumberPattern.IsMatch(phoneNumber)))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Determines whether [is number valid] [the specified number].
        /// </summary>
        /// <param name="number">The number.</param>
        /// <returns>
        ///     <c>true</c> if [is number valid] [the specified number]; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsNumberValid(string number)
        {
            // "007" is valid, while "-1", "1.5" and "" are not. There is no length limit, so a
            // valid string may not fit in an int.
            if (!String.IsNullOrEmpty(number) && numberPattern.IsMatch(number))
                return true;
            else
                return false;
        }

        #endregion
    }
}
