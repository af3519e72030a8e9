/*
 * Pairs an application name with the names of its environments; ToString and EnvironmentValue both
 * give those names as one comma-separated string.
 */
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class ApplicationSummary
    {
        public ApplicationSummary()
        {
            ApplicationName = string.Empty;
            EnvironmentNames = new List<string>();
        }
        public string ApplicationName { get; set; }
        public List<string> EnvironmentNames { get; set; }

        public void AddEnvironment(string name)
        {
            EnvironmentNames.Add(name);
        }

        public string EnvironmentValue
        {
            get
            {
                return ToString();
            }
        }
        /// <summary>
        /// Builds the string with a trailing comma and then trims it, so ["Dev","Test"] becomes
        /// "Dev,Test," and then "Dev,Test"; an empty list gives "".
        /// </summary>
        public override string ToString()
        {
            string envValue = string.Empty;

            foreach (string name in EnvironmentNames)
            {
                envValue = envValue + name + ",";
            }

            if (!string.IsNullOrEmpty(envValue))
            {
                envValue = envValue.Substring(0, envValue.Length - 1);
            }
            return envValue;
        }
    }
}
