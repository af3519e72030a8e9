/*
 * Holds one application's name, version and option map, and serializes the options as an XML
 * fragment whose root element is named after the application. ToXml walks Options and writes each
 * key as an element. The DefaultLanguage value is first normalized through a table that accepts
 * either a display name or a culture code, and it is dropped when it matches neither. Copy builds
 * a new instance carrying the name, version and change flags, plus a new dictionary holding the
 * same option pairs.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace DbLogin.BusinessEntities
{
    public class ApplicationInfo:EntityBase
    {
        public string Name { get; set; }
        public string Version { get; set; }
		public string UserOptionXml { get; set; }

        public Dictionary<string, string> Options {get;set;}

    	public string ToXml()
        {
            StringBuilder builder = new StringBuilder();
            // The table accepts both display names and culture codes, and each resolves to a
            // culture code or to "UseWindowsDefault", so an option saved in either form serializes
            // the same way.
            Dictionary<string, string> languageMapping = new Dictionary<string, string>();
            languageMapping.Add("[Use Windows Default]", "UseWindowsDefault");
            languageMapping.Add("English", "en-GB");
            languageMapping.Add("United States", "en-US");
            languageMapping.Add("Spanish", "es-ES");
            languageMapping.Add("French", "fr-FR");
            languageMapping.Add("German", "de-DE");
            languageMapping.Add("Portuguese", "pt-PT");
            
            languageMapping.Add("en-GB", "en-GB");
            languageMapping.Add("en-US", "en-US");
            languageMapping.Add("es-ES", "es-ES");
            languageMapping.Add("fr-FR", "fr-FR");
            languageMapping.Add("de-DE", "de-DE");
            languageMapping.Add("pt-PT", "pt-PT");
            if (this.Options != null && this.Options.Keys.Count>0)
            {
                foreach (string key in this.Options.Keys)
                {
                    if (key == "DefaultLanguage")
                    {
                        // Newlines are stripped first, and an empty value or "UseWindowsDefault"
                        // is mapped back to the "[Use Windows Default]" key. For example,
                        // "fr-FR\n" becomes "fr-FR" and writes
                        // <DefaultLanguage>fr-FR</DefaultLanguage>, while "Italian" is not a key,
                        // so no DefaultLanguage element is written.
                        string value = this.Options[key].Replace("\n", "");
                        string valueKey = (value == "" || value== "UseWindowsDefault") ? "[Use Windows Default]" : value;
                        if (languageMapping.ContainsKey(valueKey))
                        {
                            builder.Append(String.Format("<{0}>{1}</{0}>", key, languageMapping[valueKey]));
                        }
                    }
                    else
                        builder.Append(String.Format("<{0}>{1}</{0}>", key, this.Options[key]));
                }
            }
        	// Name becomes the root element's tag; with no options the result is just an empty
        	// element such as <App></App>.
        	return String.Format("<{0}>{1}</{0}>", Name, builder.ToString());
        }
        public ApplicationInfo Copy()
        {
            ApplicationInfo retVal = new ApplicationInfo();
            retVal.Name = this.Name;
            retVal.IsDeleted = this.IsDeleted;
            retVal.IsNew = this.IsNew;
            retVal.IsDirty = this.IsDirty;
            retVal.Version = this.Version;
            if (this.Options != null)
            {
                // A new dictionary is built so that adding or removing keys on the copy leaves the
                // original's Options untouched.
                Dictionary<string, string> dict = new Dictionary<string, string>();
                foreach (string key in this.Options.Keys)
                {
                    dict[key] = this.Options[key];
                }
                retVal.Options = dict;
            }

            return retVal;
        }
    }
}
