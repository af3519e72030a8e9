/*
 * Static text helpers: number and date tests through TryParse, Left and Right slices that clamp
 * the length, and zero padding. Two modem-name functions build on Right and
 * SolviFenConstants.MODEM_IDENTITY.
 */
namespace SolviFen.BusinessEntities
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using GUIDbACm;

    public class StringHelper
    {
        /// <summary>
        /// True only when the whole text parses as a long under the current culture, with a sign
        /// and surrounding spaces allowed. 42 and -7 pass; 12.5, null and values beyond the long
        /// range fail.
        /// </summary>
        public static bool IsNumeric(string text)
        {
            long l = 0;
            return long.TryParse(text, out l);
        }

        /// <summary>
        /// Uses DateTime.TryParse with the current culture, so whether a text counts as a date
        /// depends on the machine's settings.
        /// </summary>
        public static bool IsDate(string text)
        {
            DateTime dt = DateTime.MinValue;
            return DateTime.TryParse(text, out dt);
        }

        /// <summary>
        /// Returns the right most end of the text
        /// If text = abcdef and length = 2
        /// Then ef is returned
        /// </summary>
        /// <param name="text"></param>
        /// <param name="length"></param>
        /// <returns></returns>
        public static string Right(string text, int length)
        {
            if (text == null || text == string.Empty)
            {
                return string.Empty;
            }

            // Clamping makes a length beyond the text return the whole text. A negative length
            // still reaches Substring, which throws.
            if (length > text.Length)
            {
                length = text.Length;
            }

            return text.Substring(text.Length - length, length);
        }

        /// <summary>
        /// Returns the left most end of the text
        /// If text = abcdef and length = 2
        /// Then ab is returned
        /// </summary>
        /// <param name="text"></param>
        /// <param name="length"></param>
        /// <returns></returns>
        public static string Left(string text, int length)
        {
            if (text == null || text == string.Empty)
            {
                return string.Empty;
            }

            if (length > text.Length)
            {
                length = text.Length;
            }

            return text.Substring(0, length);
        }

        /// <summary>
        /// Left-pads with zeros to lenPad characters: 42 with lenPad 5 gives 00042, and a text
        /// already lenPad long or longer comes back unchanged. strIn must not be null.
        /// </summary>
        public static string PadToNDigits(int lenPad, string strIn)
        {
            string sout = String.Empty;
            string strInLocal = strIn;
            int copyLen = strInLocal.Length;
            int hakLen = 0;
            if( copyLen < lenPad ) 
            {
                hakLen = lenPad-copyLen;
                sout = Replicate("0", hakLen)+strInLocal;
            }
            else
            {
                sout = strInLocal;
            }
            return sout;
        }

        private static string Replicate(string item, int repeat)
        {
            if (item == null)
            {
                item = string.Empty;
            }

            if (repeat < 0)
            {
                repeat = 0;
            }

            if (repeat == 0)
            {
                return string.Empty;
            }

            // Sized up front to the final length so the builder never grows.
            StringBuilder stuff = new StringBuilder(repeat * item.Length);
            for (int I = 0; I < repeat; I++)
            {
                stuff.Append(item);
            }
            return stuff.ToString();
        }

        /// <summary>
        /// Returns the index of the first entry whose last three characters match MODEM_IDENTITY
        /// ignoring case. Returns -1 when none matches or the list is empty.
        /// </summary>
        public static int FindModemString(List<string> list, string value)
        {
            for (int i = 0; i < list.Count; i++)
            {
                if (StringHelper.Right(list[i].ToString(), 3).ToUpper() == SolviFenConstants.MODEM_IDENTITY.ToUpper())
                {
                    return i;
                }
            }
            return -1;
        }

        public static string ExtractModemName(string fullModemName)
        {
            string modemName = fullModemName;

            // The 3 equals MODEM_IDENTITY's length. For example, default (G) has 11 characters, so
            // Left keeps 8, default plus a space, and Trim reduces that to default. fullModemName
            // must not be null, since Trim is called on it.
            if (StringHelper.Right(fullModemName, 3).ToUpper() == SolviFenConstants.MODEM_IDENTITY.ToUpper())
            {
                modemName = StringHelper.Left(fullModemName, 
                    fullModemName.Length - SolviFenConstants.MODEM_IDENTITY.Length);
            }

            return modemName.Trim();
        }
    }
}
