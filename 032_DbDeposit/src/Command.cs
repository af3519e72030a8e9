using System;
using System.Collections.Generic;

namespace DbDeposit
{
    /// <summary>
    /// Command-line switches: each switch and its value are one argument ("-sHOST", "-t\tags.tag").
    /// </summary>
    public static class Command
    {
        /// <summary>Switches that take a value and may be given apart from it ("-t" "tags.tag").</summary>
        private static readonly string[] valueSwitches = { "-t", "-s", "-o", "-u", "-p", "-d", "-b", "-y", "-x", "-i", "-g", "-v" };

        /// <summary>
        /// The value of the first argument that starts with name and is longer than it; null when none.
        /// bcomparecase compares the switch with its case. For "-s", arguments starting "-sid" are not it.
        /// </summary>
        public static string GetSwitch(string[] args, string name, bool bcomparecase)
        {
            if (args == null)
                return null;
            foreach (string item in args)
            {
                if (item == null || item.Length <= name.Length)
                    continue;
                if (string.Compare(item.Substring(0, name.Length), name, bcomparecase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase) != 0)
                    continue;
                if (name.ToUpper() == "-S" && item.ToUpper().StartsWith("-SID"))
                    continue;
                return item.Substring(name.Length);
            }
            return null;
        }

        /// <summary>Joins a value switch given alone with the argument after it, so "-t" "x.tag" becomes "-tx.tag".</summary>
        public static void ReviseArgs(ref string[] args)
        {
            if (args == null)
                return;
            List<string> revised = new List<string>();
            for (int i = 0; i < args.Length; i++)
            {
                if (Array.IndexOf(valueSwitches, args[i]) >= 0 && i + 1 < args.Length && !args[i + 1].StartsWith("-"))
                    revised.Add(args[i] + args[++i]);
                else
                    revised.Add(args[i]);
            }
            args = revised.ToArray();
        }

        /// <summary>The arguments separated by spaces; null when there are none.</summary>
        public static string ToString(string[] args)
        {
            if (args == null || args.Length == 0)
                return null;
            return string.Join(" ", args);
        }
    }
}
