using System;
using System.Collections.Generic;

namespace DbCapCommon
{
    /// <summary>
    /// The profiles a server offers a client, as the (name, display name) pairs that
    /// ClientIf.TryfileGetProfiles and TryDbLIGetProfiles return.
    /// </summary>
    public class Profiles
    {
        private List<string[]> m_profiles = new List<string[]>();

        public int Count
        {
            get { return m_profiles.Count; }
        }

        /// <summary>
        /// Replaces the list; entries with fewer than two strings are skipped.
        /// </summary>
        public void LoadProfiles(List<string[]> profiles)
        {
            m_profiles.Clear();
            foreach (string[] profile in profiles)
            {
                if (profile != null && profile.Length >= 2)
                    m_profiles.Add(profile);
            }
        }

        public string GetProfileName(int idx)
        {
            return m_profiles[idx][0];
        }

        public string GetProfileDisplayName(int idx)
        {
            return m_profiles[idx][1];
        }
    }
}
