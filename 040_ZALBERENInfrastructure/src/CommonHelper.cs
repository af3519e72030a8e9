using System.Text.RegularExpressions;

namespace ZALBEREN.Infrastructure.Common
{
    public static class CommonHelper
    {
        /// <summary>
        /// Text that is not a whole number gives 0.
        /// </summary>
        public static int ToInt32(string value)
        {
            int result;
            return int.TryParse(value, out result) ? result : 0;
        }

        /// <summary>
        /// True for one address of the form name@domain.tld, without spaces.
        /// </summary>
        public static bool IsEmail(this string value)
        {
            return value != null && Regex.IsMatch(value.Trim(), @"^[^@\s]+@[^@\s]+\.[^@\s]+$");
        }
    }
}
