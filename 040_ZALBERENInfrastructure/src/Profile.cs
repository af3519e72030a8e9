using System.Windows.Forms;

namespace ZALBEREN.ProfileUtilities
{
    /// <summary>
    /// A store of settings addressed by section and entry.
    /// </summary>
    public abstract class Profile
    {
        /// <summary>
        /// Null when the section or entry is absent.
        /// </summary>
        public abstract object GetValue(string section, string entry);

        public abstract void SetValue(string section, string entry, object value);
    }

    /// <summary>
    /// Settings kept in the registry: each section is a subkey of the profile's key.
    /// </summary>
    public class Registry : Profile
    {
        private readonly Microsoft.Win32.RegistryKey root;
        private readonly string subKey;

        /// <summary>
        /// HKEY_CURRENT_USER\Software\company\product of the running program.
        /// </summary>
        public Registry()
            : this(Microsoft.Win32.Registry.CurrentUser, @"Software\" + Application.CompanyName + @"\" + Application.ProductName)
        {
        }

        public Registry(Microsoft.Win32.RegistryKey root, string subKey)
        {
            this.root = root;
            this.subKey = subKey;
        }

        private string SectionKey(string section)
        {
            return (subKey.TrimEnd('\\') + @"\" + section.Trim('\\')).TrimEnd('\\');
        }

        public override object GetValue(string section, string entry)
        {
            using (Microsoft.Win32.RegistryKey key = root.OpenSubKey(SectionKey(section)))
            {
                return key == null ? null : key.GetValue(entry);
            }
        }

        public override void SetValue(string section, string entry, object value)
        {
            using (Microsoft.Win32.RegistryKey key = root.CreateSubKey(SectionKey(section)))
            {
                key.SetValue(entry, value);
            }
        }
    }
}
