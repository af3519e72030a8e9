// Stand-in for Infragistics.Shared.ResourceCustomizer: the table of replaced built-in control strings (set by the program, read by the controls).
using System.Collections.Generic;

namespace Infragistics.Shared
{
    public partial class ResourceCustomizer
    {
        private readonly Dictionary<string, string> strings = new Dictionary<string, string>();

        public void SetCustomizedString(string resourceName, string customizedText) { strings[resourceName] = customizedText; }
        public string GetCustomizedString(string resourceName) { string s; return strings.TryGetValue(resourceName, out s) ? s : null; }
        public void ResetCustomizedString(string resourceName) { strings.Remove(resourceName); }
        public void ResetAllCustomizedStrings() { strings.Clear(); }
    }
}
