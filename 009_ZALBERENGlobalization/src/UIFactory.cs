/*
 * Localizes a WinForms user interface by loading a per-culture satellite resource assembly and
 * writing its strings into registered forms through reflection. The static resourceManager and
 * cultureInfo fields hold the loaded resources and their culture. The static string lookups and
 * the singleton instance share them, and InitializeResource, LoadResource, ApplyCulture and
 * ApplyDefaultCulture replace them. Forms enter through AddForm, which translates them at once and
 * hooks FormClosed so they leave the list when closed; ApplyCulture and ApplyDefaultCulture later
 * retranslate every listed form. Static helpers convert dates and numbers between the current
 * culture's text and a neutral day/month/year, dot-decimal form, and build input masks from the
 * culture's number settings.
 */
using System;
using System.Resources;
using System.Globalization;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Reflection;
using System.Configuration;
using System.IO;
using System.Threading;

using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;

namespace ZALBEREN.Globalization
{
    /// <summary>
    /// Singleton whose per-form work uses instance members, while resource state and the format
    /// helpers are static and shared across the process.
    /// </summary>
    public class UIFactory
    {
        /// <summary>
        /// Null until InitializeResource or LoadResource succeeds. While it is null, GetString(key,
        /// default) returns the default and GetString(key) triggers a load.
        /// </summary>
        private static ResourceManager resourceManager;
        /// <summary>
        /// Culture the current resourceManager was built for. InitializeResource compares it with
        /// CurrentUICulture using != on CultureInfo, which compares references, so a different
        /// CultureInfo object with the same name also forces a reload.
        /// </summary>
        private static CultureInfo cultureInfo;

        /// <summary>
        /// Created on first read of Instance; syncRoot serialises only InitializeResource.
        /// </summary>
        private static UIFactory instance = null;
        private static object syncRoot = new Object();

        private static string _languagessembly = string.Empty;
        /// <summary>
        /// The getter reads "LanguageAssemblyName" from AppSettings, and only when that returns
        /// null does it open the executable's configuration file and read the same key there.
        /// </summary>
        public static string LanguageAssembly
        {

            get
            {
                string strValue = string.Empty;
                strValue = ConfigurationManager.AppSettings["LanguageAssemblyName"];
                if (strValue == null)
                {
                    Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
                    strValue = config.AppSettings.Settings["LanguageAssemblyName"].Value;
                    return strValue;
                }
                else
                {
                    return strValue;
                }
            }
            set
            {
                _languagessembly = value;
            }
        }

        private static string _messageAssembly = string.Empty;
        /// <summary>
        /// The key depends on the UI culture, e.g. "Message.fr-FR" under fr-FR. The getter returns
        /// null when neither AppSettings nor the opened exe configuration has that key.
        /// </summary>
        public static string MessageAssembly
        {

            get
            {
                string strValue = string.Empty;
                string strKey="Message." +  Thread.CurrentThread.CurrentUICulture.Name ;
                strValue = ConfigurationManager.AppSettings[strKey];
                if (strValue == null)
                {
                    Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
                    strValue = config.AppSettings.Settings[strKey] != null ? config.AppSettings.Settings[strKey].Value : null;
                    return strValue;
                    
                }
                else
                {
                    return strValue;
                }
            }
            set
            {
                _messageAssembly = value;
            }
        }

        private UIFactory() { }

        /// <summary>
        /// Lazily creates the single instance on first access.
        /// </summary>
        public static  UIFactory Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new UIFactory();
                }
                return instance;
            }
        }
        /// <summary>
        /// Forms that get retranslated when the culture changes. AddForm appends without checking
        /// for duplicates, and RemoveForm or the FormClosed handler takes forms out.
        /// </summary>
        protected List<Form> forms = new System.Collections.Generic.List<Form>();

        /// <summary>
        /// Never loads resources itself. Returns strdefault when nothing is loaded yet, when the
        /// key is missing or maps to an empty string, or when the lookup throws.
        /// </summary>
        public static string GetString(string key,string strdefault)
        {
            string ret = string.Empty;
            if (resourceManager == null) return strdefault;
            try
            {
                ret = resourceManager.GetString(key);
                if (string.IsNullOrEmpty(ret)) ret = strdefault;
            }
            catch
            {
                ret = strdefault  ;
            }
            return ret;
        }


        /// <summary>
        /// Loads resources on demand through InitializeResource, which also reloads when the UI
        /// culture object has changed. A missing key yields an empty string, and any failure,
        /// including a failed assembly load, is rethrown as ApplicationException naming the key.
        /// </summary>
        public static string GetString(string key)
        {
            string strResult = string.Empty;
            try
            {
                if (resourceManager == null)
                {
                    Instance.InitializeResource();
                }
                // Looks the key up twice: once to test for null and once for the value.
                strResult = resourceManager.GetString(key) != null ? resourceManager.GetString(key) : string.Empty;
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Error when reading from resource file with key " + key, ex);
            }

            return strResult;
        }

        /// <summary>
        /// The type is matched by substring in the order date, currency, float, and the first match
        /// wins; any other type returns the value unchanged. Date input is taken as day, month,
        /// year and rebuilt in the current culture's ShortDatePattern order.
        /// </summary>
        public static string GetCurrentFormat(string type, string value)
        {
            if (type.Contains("date"))
            {
                // An empty date stays empty, while the numeric branches below turn empty input
                // into "0".
                if (value.Length == 0)
                {
                    return "";
                }
                
                // Normalises "-" and "." to "/" so "25-12-2020" and "25.12.2020" both split into
                // day, month and year parts.
                value = value.Replace("-", "/");
                value = value.Replace(".", "/");
                string[] arValue = value.Split('/');
                string strMusk = "0000";
                string strSch = Thread.CurrentThread.CurrentCulture.DateTimeFormat.DateSeparator;
                // Pattern parts follow the culture's order, e.g. en-US "M/d/yyyy" splits into M,
                // d, yyyy, so "25-12-2020" becomes "12/25/2020".
                string[] arFormat = Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Split(new string[] { strSch }, StringSplitOptions.None);
                try
                {
                    for (int i = 0; i < arFormat.Length; i++)
                    {
                        if (arFormat[i].ToLower().Contains("y")) arFormat[i] = string.Format("{0:" + strMusk.Substring(0, arFormat[0].Length) + " }", arValue[2]);
                        else if (arFormat[i].ToLower().Contains("m")) arFormat[i] = string.Format("{0:" + strMusk.Substring(0, arFormat[i].Length) + " }", arValue[1]);
                        else if (arFormat[i].ToLower().Contains("d")) arFormat[i] = string.Format("{0:" + strMusk.Substring(0, arFormat[0].Length) + " }", arValue[0]);
                    }
                    // Joins exactly three parts. Input with fewer than three parts throws inside
                    // the loop, the exception is swallowed, and the value is returned with the "/"
                    // separators already substituted, e.g. "25-12" gives "25/12".
                    value = arFormat[0] + strSch + arFormat[1] + strSch + arFormat[2];
                }
                catch
                {
                }
            }
            else if (type.Contains("currency"))
            {
                if (value.Length == 0)
                {
                    return "0";
                }
                // A dot is treated as the decimal point and mapped to the culture's separator
                // before parsing. Under de-DE, "1234.5" becomes "1234,5", parses to 1234.5 and
                // prints "1234,5". If parsing fails, the substituted text is returned.
                value = value.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator);
                try
                {
                    value = Decimal.Parse(value, NumberStyles.Currency, Thread.CurrentThread.CurrentCulture.NumberFormat).ToString();
                }
                catch
                {
                }
            }
            else if (type.Contains("float"))
            {
                if (value.Length == 0)
                {
                    return "0";
                }
                // Same conversion as the currency branch, but using the number decimal separator
                // and NumberStyles.Number.
                value = value.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator);
                try
                {
                    value = Decimal.Parse(value, NumberStyles.Number, Thread.CurrentThread.CurrentCulture.NumberFormat).ToString();
                }
                catch
                {
                }
            }
            return value;
        }

        /// <summary>
        /// Placeholder mask of "n" characters. A single currency group size gives three groups of
        /// three, and any other group-size array gives groups of two, two and three. One "n" per
        /// currency decimal digit follows the decimal separator, so en-US gives "nnn,nnn,nnn.nn".
        /// </summary>
        public static string GetCurrencyMask()
        {
            System.Text.StringBuilder strMask = new System.Text.StringBuilder();
            string strDecimalSeparator = Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator;
            string strGroupSeparator = Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator;
            int nDecimalDigits = Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalDigits;
            int[] nGroupSizes = Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSizes;
            if (nGroupSizes.Length == 1)
            {
                strMask.Append("nnn" + strGroupSeparator + "nnn" + strGroupSeparator + "nnn");
            }
            else
            {
                strMask.Append("nn" + strGroupSeparator + "nn" + strGroupSeparator + "nnn");
            }
            strMask.Append(strDecimalSeparator);
            for (int i = 0; i < nDecimalDigits; i++)
            {
                strMask.Append("n");
            }
            return strMask.ToString();
        }

        /// <summary>
        /// Same construction as GetCurrencyMask but from the Number* settings of the current
        /// culture, e.g. en-US gives "nnn,nnn,nnn.nn".
        /// </summary>
        public static string GetNumberMask()
        {
            System.Text.StringBuilder strMask = new System.Text.StringBuilder();
            string strDecimalSeparator = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            string strGroupSeparator = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;
            int nDecimalDigits = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalDigits;
            int[] nGroupSizes = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSizes;
            if (nGroupSizes.Length == 1)
            {
                strMask.Append("nnn" + strGroupSeparator + "nnn" + strGroupSeparator + "nnn");
            }
            else
            {
                strMask.Append("nn" + strGroupSeparator + "nn" + strGroupSeparator + "nnn");
            }
            strMask.Append(strDecimalSeparator);
            for (int i = 0; i < nDecimalDigits; i++)
            {
                strMask.Append("n");
            }
            return strMask.ToString();
        }

        /// <summary>
        /// Turns displayed text back into a culture-neutral form. Only types containing "date",
        /// "currency" or "floating" are converted; all others are just trimmed.
        /// </summary>
        public static string GetCorrectValue(string Type, string strvalue)
        {
            if (Type.Contains("date"))
            {
                DateTime dttemp;
                try
                {

                    // DateTime.Parse uses the current culture, and the result is written day first
                    // without zero padding: "12/5/2020" under en-US becomes "5/12/2020".
                    // Unparseable text is left as given.
                    dttemp = DateTime.Parse(strvalue);
                    strvalue = string.Format("{0}/{1}/{2}", dttemp.Day, dttemp.Month, dttemp.Year);

                }
                catch
                {
                }
            }
            else if (Type.Contains("currency") || Type.Contains("floating"))
            {
                if (Type.Contains("floating"))
                {
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol, "");
                    // Group separators are removed before the decimal separator is replaced. Under
                    // de-DE the group separator is ".", so reversing the order would delete the
                    // new decimal point. Example: "1.234,50" becomes "1234,50" and then "1234.50".
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator, "");
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");
                }
                else
                {
                    // Currency values use the currency separators. Under de-DE, "1.234,50 €" loses
                    // "€", then ".", has "," replaced, and Trim leaves "1234.50".
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol, "");
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator, "");
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator, ".");
                }
            }
            strvalue = strvalue.Trim();
            return strvalue;
        }

        /// <summary>
        /// Valid only when the text parses in the current culture and round-trips exactly through
        /// ToShortDateString, ignoring case. Under en-US "1/5/2020" passes but "01/05/2020" fails.
        /// Empty text counts as valid.
        /// </summary>
        public static bool IsValidFormat(string dateString)
        {
            if (dateString == "")
                return true;
            // If parsing fails, theDate keeps the current time, so unparseable text fails the
            // comparison below.
            DateTime theDate= DateTime.Now;
            try
            {
                theDate = Convert.ToDateTime(dateString, new CultureInfo(Thread.CurrentThread.CurrentCulture.Name));
            }
            catch
            {
            }
            if (theDate.ToShortDateString().ToLower() == dateString.ToLower())
                return true;
            else 
                return false;
        }

        /// <summary>
        /// Rewrites a date typed in the current culture as unpadded day/month/year, e.g.
        /// "12/25/2020" under en-US gives "25/12/2020". Empty text and the en-GB culture return the
        /// input unchanged.
        /// </summary>
        public static string ReturnFormatDate(string dateString) 
        {
            if (!Thread.CurrentThread.CurrentCulture.Name.Equals("en-GB") && !string.IsNullOrEmpty(dateString))
            {
                try
                {
                    DateTime theDate = Convert.ToDateTime(dateString, new CultureInfo(Thread.CurrentThread.CurrentCulture.Name));
                    DateTime dt2 = Convert.ToDateTime(theDate, new CultureInfo("en-GB"));
                    return string.Format("{0}/{1}/{2}", dt2.Day, dt2.Month, dt2.Year);
                }
                catch
                {
                    try
                    {
                        // When the current culture cannot parse the text, it is read as en-GB and
                        // written day first as above: "25/12/2020" under en-US gives "25/12/2020".
                        // Text that parses in neither culture is returned as given.
                        DateTime theDate = Convert.ToDateTime(dateString, new CultureInfo("en-GB"));
                        return string.Format("{0}/{1}/{2}", theDate.Day, theDate.Month, theDate.Year);
                    }
                    catch
                    {
                    }
                }
                return dateString;
            }
            else
                return dateString;
        }
        /// <summary>
        /// Chooses the UI culture without loading resources. On OS major version 5 or lower it
        /// follows the current input language, on later versions it keeps the current UI culture,
        /// and in both cases it falls back to en-GB when no satellite assembly exists. Any
        /// exception leaves the culture as it was.
        /// </summary>
        public static void SetLocalization()
        {
            try
            {
                // Cached culture data is cleared before the culture name is read below.
                System.Threading.Thread.CurrentThread.CurrentUICulture.ClearCachedData() ;
                if (System.Environment.OSVersion.Version.Major <= 5)
                {
                    if (!IsLanguageExisted(InputLanguage.CurrentInputLanguage.Culture.Name))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                    else
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo(InputLanguage.CurrentInputLanguage.Culture.Name);
                    }
                }
                else
                {
                    if (!IsLanguageExisted(System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }

            }
            catch
            {

            }

        }

        /// <summary>
        /// Checks that "&lt;StartupPath&gt;\&lt;culture name&gt;\&lt;LanguageAssemblyName&gt;"
        /// loads as an assembly, e.g. "fr-FR" resolves to a file in the "fr-FR" subfolder. An
        /// invalid culture name, a missing setting or an unloadable file all give false, and a
        /// successful check leaves the assembly loaded in the process.
        /// </summary>
        public static bool IsLanguageExisted(string cultureName)
        {
            try
            {
                CultureInfo ci = new CultureInfo(cultureName);
                string strFile = Path.Combine(ci.Name, ConfigurationManager.AppSettings["LanguageAssemblyName"]);
                strFile = Path.Combine(Application.StartupPath, strFile);
                Assembly ass = Assembly.LoadFile(strFile);
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Languages come back in appSettings order, and repeated values are listed repeatedly.
        /// </summary>
        public IList<string> GetSupportedLanguages()
        {
            string strLanguage = "";
            IList<string> Langs = new List<String>();
            string strTmp = "";

            for (int i = 0; i < ConfigurationManager.AppSettings.Count; i++)
            {
                // AppSettings[i] returns the value, not the key. A value such as
                // "ZALBEREN.Languages.String.fr-FR" yields "fr-FR", the text after its last dot.
                strTmp = ConfigurationManager.AppSettings[i].ToString();
                if (strTmp.Contains("ZALBEREN.Languages.String."))
                {
                    strLanguage = strTmp.Substring(strTmp.LastIndexOf(".") + 1);
                    Langs.Add(strLanguage);
                }
            }
            return Langs;
        }

        /// <summary>
        /// Rebuilds the shared ResourceManager when none exists or when the UI culture object has
        /// changed since the last build. The assembly path is built as in IsLanguageExisted, and
        /// the resource base name comes from the "String.&lt;culture&gt;" setting. Exceptions
        /// propagate to the caller, which is how GetString(key) wraps them.
        /// </summary>
        public void InitializeResource()
        {
            lock (syncRoot)
            {
                if (null == cultureInfo)
                {
                    cultureInfo = Thread.CurrentThread.CurrentUICulture;
                }
                else
                {
                    if (cultureInfo != Thread.CurrentThread.CurrentUICulture)
                    {
                        cultureInfo = Thread.CurrentThread.CurrentUICulture;
                        resourceManager = null;
                    }
                }
                if (null == resourceManager)
                {
                    // Open Resource assembly
                    string strFile = Path.Combine(cultureInfo.Name, ConfigurationManager.AppSettings["LanguageAssemblyName"]);
                    strFile = Path.Combine(Application.StartupPath, strFile);
                    Assembly ass = Assembly.LoadFile(strFile);
                    string strName = ConfigurationManager.AppSettings["String." + cultureInfo.Name];
                    resourceManager = new ResourceManager(strName, ass);
                }
            }
        }

        /// <summary>
        /// Forces a rebuild for the given culture, or for the current UI culture when ci is null,
        /// without taking syncRoot. Failures are swallowed and the previous resourceManager is
        /// kept.
        /// </summary>
        private void LoadResource(CultureInfo ci)
        {
            if (ci == null) ci = Thread.CurrentThread.CurrentUICulture;
            // Open Resource assembly
            try
            {
                string strFile = Path.Combine(ci.Name, ConfigurationManager.AppSettings["LanguageAssemblyName"]);
                strFile = Path.Combine(Application.StartupPath, strFile);
                Assembly ass = Assembly.LoadFile(strFile);

                // cultureInfo changes only after the assembly has loaded, so a missing assembly
                // leaves both shared fields untouched.
                cultureInfo = ci;
                string strName =ConfigurationManager.AppSettings["String."+ ci.Name];
                resourceManager = new ResourceManager(strName, ass);
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// Reloads resources for the current UI culture and retranslates every registered form,
        /// then lets forms implementing IChangeLanguage refresh themselves. A failed reload keeps
        /// any earlier manager, so the early return happens only if nothing was ever loaded.
        /// </summary>
        public void ApplyDefaultCulture()
        {

            LoadResource(Thread.CurrentThread.CurrentUICulture);
            if (null == resourceManager) return;
            for (int i = 0; i < forms.Count; i++)
            {
                ApplyCultureToForm(forms[i]);
                if (forms[i] is IChangeLanguage)
                {
                    ((IChangeLanguage)forms[i]).ChangeLanguage();
                }
            }

        }
        /// <summary>
        /// An empty culture name, as on InvariantCulture, selects a culture automatically with the
        /// same rules as SetLocalization. Any other name is applied without checking that its
        /// satellite assembly exists.
        /// </summary>
        public void ApplyCulture(CultureInfo ci)
        {

            if (ci.Name == "")
            {
                if (System.Environment.OSVersion.Version.Major <= 5)
                {
                    if (!IsLanguageExisted(InputLanguage.CurrentInputLanguage.Culture.Name))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                    else
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(InputLanguage.CurrentInputLanguage.Culture.Name);
                    }
                }
                else
                {
                    if (!IsLanguageExisted(System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }
            }
            else Thread.CurrentThread.CurrentUICulture = new CultureInfo(ci.Name);
            // Re-reads the culture actually in effect, since the automatic branch may have chosen
            // en-GB or the input language.
            ci = System.Threading.Thread.CurrentThread.CurrentUICulture;
            try
            {
                LoadResource(ci);

                // Turns the never-loaded case into an exception that the empty catch swallows. An
                // exception from any form also stops the loop, so later forms keep their old text.
                if (null == resourceManager) throw new Exception("Can not load resource file");

                for (int i = 0; i < forms.Count; i++)
                {
                    ApplyCultureToForm(forms[i]);
                    if (forms[i] is IChangeLanguage)
                    {
                        ((IChangeLanguage)forms[i]).ChangeLanguage();
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Immutable name, value and type triple describing one form field, or the form itself, for
        /// the reflection pass.
        /// </summary>
        private class ChangeInfo
        {
            string name;
            public string Name
            {
                get { return name; }
            }
            object value;
            public object Value
            {
                get { return value; }
            }
            Type type;
            public Type Type
            {
                get { return type; }
            }

            public ChangeInfo(string name, object value, Type type)
            {
                this.name = name;
                this.value = value;
                this.type = type;
            }
        }


        /// <summary>
        /// Change control language according resource file by reflection
        /// Find all control which have suspend case to update all control at once time when the hosting form resume
        /// Get all tool manager in form, group and update the latest language infomation
        /// Get all grid control in form, and update the latest language infomation
        /// </summary>
        /// <param name="form">Specific form</param>
        private void ApplyCultureToForm(Form form)
        {
            {
                string strKey = string.Empty;
                string strName = string.Empty;
                #region Fields
                // DeclaredOnly limits the scan to private and protected instance fields declared
                // by the form's own class; fields inherited from base forms are not translated.
                FieldInfo[] fieldInfos = form.GetType().GetFields(BindingFlags.Instance | BindingFlags.DeclaredOnly | BindingFlags.NonPublic);
                List<ChangeInfo> fieldNameInfo = new List<ChangeInfo>(fieldInfos.Length + 1); // Field name list in current form
                for (int j = 0; j < fieldInfos.Length; j++)
                {
                    // A leading underscore is dropped from the field name, so a field "_btnSave"
                    // is looked up under "<FormName>.btnSave.Text".
                    strName = fieldInfos[j].Name[0] == '_' ? fieldInfos[j].Name.Substring(1, fieldInfos[j].Name.Length - 1) : fieldInfos[j].Name;
                    fieldNameInfo.Add(new ChangeInfo(strName, fieldInfos[j].GetValue(form), fieldInfos[j].FieldType));
                }
                #endregion

                // The form is appended last under its Name, so in the loops below index i matches
                // fieldInfos[i] for every entry except this one.
                fieldNameInfo.Add(new ChangeInfo(form.Name, form , form.GetType() ));

                fieldNameInfo.TrimExcess();
                for (int i = 0; i < fieldNameInfo.Count; i++)
                {
                    // Layout is suspended on every Control-typed entry, the form included, so all
                    // the text changes are laid out once on resume. A null field makes
                    // InvokeMember throw, which is ignored here.
                    if (fieldNameInfo[i].Type.IsSubclassOf(typeof(Control)))
                    {
                        try
                        {
                            fieldNameInfo[i].Type.InvokeMember("SuspendLayout", BindingFlags.InvokeMethod, null, fieldNameInfo[i].Value, null);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                strKey = string.Empty;
                string strValue;
                for (int i = 0; i < fieldNameInfo.Count; i++)
                {
                    // Control Text


                    if (form.Name.Equals(fieldNameInfo[i].Name))
                    {
                        // The form caption is first set from "<FormName>.Text". The generic Text
                        // step below then also tries "<FormName>.<FormName>.Text" for the same
                        // entry and overwrites the caption if that key exists.
                        strValue = resourceManager.GetString(string.Format("{0}.Text", form.Name));
                        // Missing or empty resource strings leave the current text in place, here
                        // and for HeaderText and Caption.
                        if (strValue != null && strValue != "")
                            fieldNameInfo[i].Type.InvokeMember("Text", BindingFlags.SetProperty, null, fieldNameInfo[i].Value, new object[] { strValue });
                    }
                    if (fieldNameInfo[i].Type.GetProperty("Text", typeof(string)) != null && fieldNameInfo[i].Type.GetProperty("Text", typeof(string)).CanWrite)
                    {
                        strKey = string.Format("{0}.{1}.Text", form.Name, fieldNameInfo[i].Name);
                        strValue = resourceManager.GetString(strKey);

                        if (strValue != null && strValue != "")
                            fieldNameInfo[i].Type.InvokeMember("Text", BindingFlags.SetProperty, null, fieldNameInfo[i].Value, new object[] { strValue });
                    }

                    // Control HeaderText
                    if (fieldNameInfo[i].Type.GetProperty("HeaderText", typeof(string)) != null && fieldNameInfo[i].Type.GetProperty("HeaderText", typeof(string)).CanWrite)
                    {
                        strKey = string.Format("{0}.{1}.HeaderText", form.Name, fieldNameInfo[i].Name);
                        strValue = resourceManager.GetString(strKey);

                        if (strValue != null && strValue != "")
                            fieldNameInfo[i].Type.InvokeMember("HeaderText", BindingFlags.SetProperty, null, fieldNameInfo[i].Value, new object[] { strValue });
                    }

                    // Control Caption
                    if (fieldNameInfo[i].Type.GetProperty("Caption", typeof(string)) != null && fieldNameInfo[i].Type.GetProperty("Caption", typeof(string)).CanWrite)
                    {
                        strKey = string.Format("{0}.{1}.Caption", form.Name, fieldNameInfo[i].Name);
                        strValue = resourceManager.GetString(strKey);

                        if (strValue != null && strValue != "")
                            fieldNameInfo[i].Type.InvokeMember("Caption", BindingFlags.SetProperty, null, fieldNameInfo[i].Value, new object[] { strValue });
                    }
                    // Restricts the component-specific handling to real fields and skips the
                    // appended form entry.
                    if (i < fieldInfos.Length)
                    {

                        #region UltraToolBarManager
                        // Type checks use exact equality, so subclasses of these components are
                        // not matched. Toolbar tool keys omit the manager name:
                        // "<FormName>.<ToolKey>.Caption".
                        if (fieldInfos[i].FieldType == typeof(UltraToolbarsManager))
                        {
                            UltraToolbarsManager toolManager = fieldInfos[i].GetValue(form) as UltraToolbarsManager;
                            foreach (ToolBase toolBase in toolManager.Tools)
                            {
                                strKey = string.Format("{0}.{1}.{2}", form.Name, toolBase.Key, "Caption");
                                // Unlike the Text, HeaderText and Caption steps, these component
                                // checks only test for null, so an empty resource string blanks
                                // the caption.
                                if (resourceManager.GetString(strKey) != null)
                                {
                                    toolBase.SharedProps.Caption = resourceManager.GetString(strKey);
                                }
                            }
                        }
                        #endregion
                        #region UltraGrid
                        if (fieldInfos[i].FieldType == typeof(UltraGrid))
                        {
                            UltraGrid gridLocal = fieldInfos[i].GetValue(form) as UltraGrid;
                            // Only band 0 is translated, and hidden columns are skipped; keys look
                            // like "<FormName>.<GridName>.<ColumnKey>.Caption".
                            foreach (UltraGridColumn column in gridLocal.DisplayLayout.Bands[0].Columns)
                            {
                                if (column.Hidden ) continue;
                                strKey = string.Format("{0}.{1}.{2}.Caption", form.Name, gridLocal.Name, column.Key);
                                if (resourceManager.GetString(strKey) != null) column.Header.Caption = resourceManager.GetString(strKey);
                            }
                        }
                        #endregion 
                        #region UltraGridCustom
                        if (fieldInfos[i].FieldType == typeof(ZALBEREN.CustomControls.UltraGridCustom ))
                        {
                            ZALBEREN.CustomControls.UltraGridCustom gridLocal = fieldInfos[i].GetValue(form) as ZALBEREN.CustomControls.UltraGridCustom;
                            foreach (UltraGridColumn column in gridLocal.DisplayLayout.Bands[0].Columns)
                            {
                                if (column.Hidden) continue;
                                strKey = string.Format("{0}.{1}.{2}.Caption", form.Name, gridLocal.Name, column.Key);
                                if (resourceManager.GetString(strKey) != null) column.Header.Caption = resourceManager.GetString(strKey);
                            }
                        }
                        #endregion
                        #region UltraTabControl
                        if (fieldInfos[i].FieldType == typeof(UltraTabControl))
                        {
                            UltraTabControl tabControl = fieldInfos[i].GetValue(form) as UltraTabControl;

                            // Each tab is looked up by its key:
                            // "<FormName>.<TabControlName>.<TabKey>.Text".
                            foreach (UltraTab tab in tabControl.Tabs)
                            {
                                strKey = string.Format("{0}.{1}.{2}.Text", form.Name, tabControl.Name, tab.Key);
                                if (resourceManager.GetString(strKey) != null) tab.Text = resourceManager.GetString(strKey);
                            }
                        }
                        #endregion
                        #region UltraListView
                        if (fieldInfos[i].FieldType == typeof(UltraListView))
                        {
                            UltraListView listViewLocal = fieldInfos[i].GetValue(form) as UltraListView;
                            // The main column and each sub-item column are translated with the
                            // same "<FormName>.<ListViewName>.<ColumnKey>.Text" key scheme.
                            strKey = string.Format("{0}.{1}.{2}.Text", form.Name, listViewLocal.Name, listViewLocal.MainColumn.Key);
                            if (resourceManager.GetString(strKey) != null)
                            {
                                listViewLocal.MainColumn.Text = resourceManager.GetString(strKey);
                            }
                            foreach (UltraListViewSubItemColumn column in listViewLocal.SubItemColumns)
                            {
                                strKey = string.Format("{0}.{1}.{2}.Text", form.Name, listViewLocal.Name, column.Key);
                                if (resourceManager.GetString(strKey) != null)
                                {
                                    column.Text = resourceManager.GetString(strKey);
                                }
                            }
                        }
                        #endregion
                        #region UltraOptionSet
                        if (fieldInfos[i].FieldType == typeof(UltraOptionSet))
                        {
                            UltraOptionSet optionSet = fieldInfos[i].GetValue(form) as UltraOptionSet;
                            foreach (ValueListItem item in optionSet.Items)
                            {
                                // The item's Tag is tried first. Only when that key is missing is
                                // the current DisplayText used as the key, so once an item has
                                // been translated the DisplayText key changes on later passes.
                                strKey = string.Format("{0}.{1}.{2}.Tag", form.Name, optionSet.Name, item.Tag);
                                strValue = resourceManager.GetString(strKey);
                                if (strValue != null)
                                {
                                    item.DisplayText = strValue;
                                    object value = item.DataValue;
                                    item.DataValue = value;

                                }
                                else
                                {
                                    strKey = string.Format("{0}.{1}.{2}.DisplayText", form.Name, optionSet.Name, item.DisplayText);
                                    strValue = resourceManager.GetString(strKey);
                                    if (strValue != null)
                                    {
                                        item.DisplayText = strValue;
                                        object value = item.DataValue;
                                        item.DataValue = value;

                                    }
                                }
                            }
                        }
                        #endregion
                    }
                }

                // Layout is resumed in reverse order of suspension, with ResumeLayout(true), so
                // the form entry, which was added last, resumes first.
                for (int i = fieldNameInfo.Count - 1; i >= 0; i--)
                {
                    if (fieldNameInfo[i].Type.IsSubclassOf(typeof(Control)))
                    {
                        fieldNameInfo[i].Type.InvokeMember("ResumeLayout", BindingFlags.InvokeMethod, null, fieldNameInfo[i].Value, new object[] { true });
                    }

                }

            }
        }

        /// <summary>
        /// Walks backwards because RemoveForm deletes from the list being walked.
        /// </summary>
        public void Dispose()
        {
            for (int i = forms.Count - 1; i >= 0; i--)
            {
                RemoveForm(forms[i]);
            }
        }

        /// <summary>
        /// Exposes the shared manager, which can be null before any load has succeeded.
        /// </summary>
        public ResourceManager Resource
        {
            get
            {
                return resourceManager;
            }
        }

        #region ** FORM MANAGEMENT, FROM RESOURCE
        /// <summary>
        /// add a hosting form to resource management
        /// </summary>
        /// <param name="form">hosting form</param>
        public void AddForm(Form form)
        {
            // Any exception is shown in a message box instead of being thrown. A failure after the
            // Add leaves the form listed but without the FormClosed handler.
            try
            {
                if (form != null)
                {
                    forms.Add(form);
                    if (resourceManager == null)
                    {
                        // LoadResource swallows failures. If no manager exists afterwards,
                        // ApplyCultureToForm throws and the catch below reports it.
                        LoadResource(null);
                    }
                    ApplyCultureToForm(form);
                    if (form is IChangeLanguage)
                    {
                        ((IChangeLanguage)form).ChangeLanguage();
                    }
                    // Removal on close keeps the list free of closed forms, so later culture
                    // changes do not touch them.
                    form.FormClosed += new FormClosedEventHandler(Form_FormClosed);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "AddForm.Exception!");
            }

        }
        /// <summary>
        /// remove a hosting form out of resource management
        /// </summary>
        /// <param name="form">hosting form</param>
        /// <returns>true:success,false:fail</returns>
        public bool RemoveForm(Form form)
        {
            if (form == null)
            {
                return false;
            }
            // A newly created delegate unsubscribes the earlier one because delegates compare
            // equal by target and method. Returns false when the form was not listed.
            form.FormClosed -= new FormClosedEventHandler(Form_FormClosed);

            return forms.Remove(form);
        }

        /// <summary>
        /// Fires when a registered form closes and drops it from management through RemoveForm.
        /// </summary>
        private void Form_FormClosed(object sender, FormClosedEventArgs e)
        {
            Form form = sender as Form;
            if (form != null)
            {
                RemoveForm(form);
            }
        }

        #endregion
    }
}
