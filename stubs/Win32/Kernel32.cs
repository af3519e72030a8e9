// Stand-in for the kernel32 private-profile (ini file) calls, which Mono cannot reach: the same
// signatures and return values, on a managed reader and writer of ini files.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Win32
{
    public static class Kernel32
    {
        /// <summary>A file name without a folder lies in the Windows folder: $WINDIR, else the working folder.</summary>
        public static string ProfilePath(string fileName)
        {
            fileName = fileName.Replace('\\', Path.DirectorySeparatorChar);
            if (Path.IsPathRooted(fileName) || fileName.IndexOf(Path.DirectorySeparatorChar) >= 0)
                return fileName;
            string windir = Environment.GetEnvironmentVariable("WINDIR");
            return Path.Combine(string.IsNullOrEmpty(windir) ? Environment.CurrentDirectory : windir, fileName);
        }

        // Sections in file order, each a list of key/value pairs in file order.
        private static List<KeyValuePair<string, List<KeyValuePair<string, string>>>> Read(string path)
        {
            var sections = new List<KeyValuePair<string, List<KeyValuePair<string, string>>>>();
            if (!File.Exists(path)) return sections;
            List<KeyValuePair<string, string>> current = null;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.IndexOf(']') > 0)
                {
                    current = new List<KeyValuePair<string, string>>();
                    sections.Add(new KeyValuePair<string, List<KeyValuePair<string, string>>>(line.Substring(1, line.IndexOf(']') - 1).Trim(), current));
                }
                else if (current != null && line.Length > 0 && line[0] != ';' && line.IndexOf('=') > 0)
                {
                    int eq = line.IndexOf('=');
                    string value = line.Substring(eq + 1).Trim();
                    // Only double quotes are stripped here; Windows also discards a pair of single
                    // quotes around a value.
                    if (value.Length > 1 && value[0] == '"' && value[value.Length - 1] == '"')
                        value = value.Substring(1, value.Length - 2);
                    current.Add(new KeyValuePair<string, string>(line.Substring(0, eq).Trim(), value));
                }
            }
            return sections;
        }

        private static void Write(string path, List<KeyValuePair<string, List<KeyValuePair<string, string>>>> sections)
        {
            var text = new StringBuilder();
            foreach (var section in sections)
            {
                text.Append('[').Append(section.Key).Append(']').AppendLine();
                foreach (var pair in section.Value)
                    text.Append(pair.Key).Append('=').Append(pair.Value).AppendLine();
            }
            File.WriteAllText(path, text.ToString());
        }

        private static List<KeyValuePair<string, string>> Find(List<KeyValuePair<string, List<KeyValuePair<string, string>>>> sections, string section)
        {
            foreach (var s in sections)
                if (string.Equals(s.Key, section, StringComparison.OrdinalIgnoreCase)) return s.Value;
            return null;
        }

        private static int IndexOf(List<KeyValuePair<string, string>> keys, string key)
        {
            for (int i = 0; i < keys.Count; i++)
                if (string.Equals(keys[i].Key, key, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        /// <summary>
        /// A null section lists the section names, a null key the section's key names, each ended by
        /// a NUL. The buffer shows what a marshalled StringBuilder shows: the text up to the first NUL.
        /// Returns the count of characters copied, without the closing NUL.
        /// </summary>
        public static int GetPrivateProfileString(string strSection, string strKeys, string strDefault, StringBuilder strReturnedValue, int size, string filePath)
        {
            var sections = Read(ProfilePath(filePath));
            string result;
            bool list = strSection == null || strKeys == null;
            if (strSection == null)
            {
                result = "";
                foreach (var s in sections) result += s.Key + "\0";
            }
            else if (strKeys == null)
            {
                result = "";
                var keys = Find(sections, strSection);
                if (keys != null) foreach (var k in keys) result += k.Key + "\0";
            }
            else
            {
                var keys = Find(sections, strSection);
                int i = keys == null ? -1 : IndexOf(keys, strKeys);
                // A default with trailing blanks keeps them in this stub; Windows strips trailing
                // blanks from the default.
                result = i >= 0 ? keys[i].Value : (strDefault ?? "");
            }
            int max = list ? size - 2 : size - 1;
            if (result.Length > max) result = result.Substring(0, Math.Max(0, max));
            strReturnedValue.Length = 0;
            int nul = result.IndexOf('\0');
            strReturnedValue.Append(nul >= 0 ? result.Substring(0, nul) : result);
            return result.Length;
        }

        /// <summary>Reads the leading whole number of the value; the default when the key is absent.</summary>
        public static int GetPrivateProfileInt(string strSection, string strKeys, int strDefault, string filePath)
        {
            var keys = Find(Read(ProfilePath(filePath)), strSection);
            int i = keys == null ? -1 : IndexOf(keys, strKeys);
            if (i < 0) return strDefault;
            string value = keys[i].Value;
            int len = 0;
            while (len < value.Length && (char.IsDigit(value[len]) || (len == 0 && value[0] == '-'))) len++;
            int result;
            return int.TryParse(value.Substring(0, len), out result) ? result : 0;
        }

        /// <summary>A null value deletes the key, a null key the whole section.</summary>
        public static bool WritePrivateProfileString(string strSection, string strKeys, string strToWrite, string filePath)
        {
            if (strSection == null) return false;
            string path = ProfilePath(filePath);
            var sections = Read(path);
            var keys = Find(sections, strSection);
            if (strKeys == null)
                sections.RemoveAll(s => string.Equals(s.Key, strSection, StringComparison.OrdinalIgnoreCase));
            else
            {
                if (keys == null && strToWrite == null) return true;
                if (keys == null)
                {
                    keys = new List<KeyValuePair<string, string>>();
                    sections.Add(new KeyValuePair<string, List<KeyValuePair<string, string>>>(strSection, keys));
                }
                int i = IndexOf(keys, strKeys);
                if (strToWrite == null) { if (i >= 0) keys.RemoveAt(i); }
                else if (i >= 0) keys[i] = new KeyValuePair<string, string>(keys[i].Key, strToWrite);
                else keys.Add(new KeyValuePair<string, string>(strKeys, strToWrite));
            }
            // The whole file is rewritten from what Read kept, so comments, blank lines, lines
            // before the first section and quotes around other values are lost; Windows changes
            // only the lines concerned.
            try { Write(path, sections); return true; }
            catch (IOException) { return false; }
            catch (UnauthorizedAccessException) { return false; }
        }
    }
}
