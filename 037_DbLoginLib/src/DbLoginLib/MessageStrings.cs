using System;
using System.Globalization;
using System.IO;
using System.Resources;
using System.Threading;

namespace DbLoginLib
{
    /// <summary>
    /// Shared for all classes in the shared application
    /// </summary>
    public class MessageStrings
    {
        #region declare variable
        /// <summary>
        /// Static, so every MessageStrings instance and the static GetString overloads share one
        /// manager. The last SetResource, ApplyCulture or LoadResource call wins.
        /// </summary>
        private static ResourceManager resourceManager = null;
        #endregion

        #region Singleton
        private static MessageStrings instance = null;
        public static MessageStrings Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new MessageStrings();
                }
                return instance;
            }
        }
        #endregion Singleton
        
        #region Constructor
        public MessageStrings()
        {
        }
        #endregion Constructor
            
        #region Implement universal method
        /// <summary>
        /// Get resourceManager
        /// </summary>
        /// <returns></returns>
        public ResourceManager GetResource()
        {
            return resourceManager;
        }
 
        /// <summary>
        /// Set resourceManager
        /// </summary>
        public void SetResource()
        {
            try
            {
                CultureInfo ci = System.Threading.Thread.CurrentThread.CurrentUICulture;
                // For culture fr-FR this loads StartupPath\fr-FR\DbLoginLib.resources.dll with
                // base name DbLoginLib.Message.fr-FR. Any failure sets the manager to null, and
                // the default-taking GetString overloads then return their defaults.
                string dllfullname = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                dllfullname = Path.Combine(System.Windows.Forms.Application.StartupPath, dllfullname);
                System.Reflection.Assembly rDLL = System.Reflection.Assembly.LoadFile(dllfullname);
                string rs = "DbLoginLib.Message." + ci.Name;
                resourceManager = new System.Resources.ResourceManager(rs, rDLL);
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            {
                resourceManager = null;
            }
        }
 
        /// <summary>
        /// Set resourceManually by passing new resource
        /// </summary>
        /// <param name="resources"></param>
        public void SetResource(ResourceManager resources)
        {
            resourceManager = resources;
        }
 
        /// <summary>
        /// Get string from string resource
        /// </summary>
        /// <param name="key">Key of string</param>
        /// <returns>return stringResult="" if can not load string resource</returns>
        public static string GetString(string key)
        {
            string stringResult = string.Empty;
            try
            {
                // With no manager loaded, the null dereference is rethrown as
                // ApplicationException. A missing key returns an empty string rather than
                // throwing.
                stringResult = (resourceManager.GetString(key) != null) ? resourceManager.GetString(key) : string.Empty;
            }
            catch (System.Exception exception)
            {
                throw new System.ApplicationException("Error when reading from resource file with key " + key, exception);
            }
            return stringResult;
        }
 
        /// <summary>
        /// Get string from string resource if there is no string => return strdefault
        /// </summary>
        /// <param name="key">Key string</param>
        /// <param name="strdefault">Return string if there is no reseource string</param>
        /// <returns>string resource or strdefault if there is no resource string</returns>
        public static string GetString(string key, string strdefault)
        {
            string strFinal = string.Empty;
            if (resourceManager == null)
                return strdefault;
            try
            {
                strFinal = resourceManager.GetString(key);
                if (String.IsNullOrEmpty(strFinal))
                    strFinal = strdefault;
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            {
                strFinal = strdefault;
            }
            return strFinal;
        }

        /// <summary>
        /// Get string from string resource if there is no string => return strdefault
        /// </summary>
        /// <param name="key">Key string</param>
        /// <param name="strdefault">Return string if there is no reseource string</param>
        /// <returns>string resource or strdefault if there is no resource string</returns>
        public static string GetString(string key, string strdefault, params string[] list)
        {
            string strBufferFormat = null;
            string strFinal = string.Empty;
            if (resourceManager == null)
                return string.Format(strdefault, list); 
            try
            {
                // If formatting the resource string throws, the default is formatted instead. The
                // default is also formatted in the catch and in the null-manager branch, where a
                // FormatException propagates, so strdefault's placeholders must match list. For
                // example, "Version {0}" with { "1.2" } gives "Version 1.2".
                strBufferFormat = resourceManager.GetString(key);
                if (string.IsNullOrEmpty(strBufferFormat))
                    strFinal = string.Format(strdefault, list);
                else
                    strFinal = string.Format(strBufferFormat, list);
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            {
                strFinal = string.Format(strdefault, list); 
            }
            return strFinal;
        }

        /// <summary>
        /// Check if current language is supported by the app
        /// </summary>
        /// <param name="cultureName">currentuilanguage</param>
        /// <returns>true if correct</returns>
        public static bool IsLanguageExisted(string cultureName)
        {
            CultureInfo ci;
            try
            {
                // This only proves the satellite file exists and loads; it does not check that the
                // base name is inside it. An unknown culture name also returns false.
                ci = new CultureInfo(cultureName);
                string dllfullname = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                dllfullname = Path.Combine(System.Windows.Forms.Application.StartupPath, dllfullname);
                System.Reflection.Assembly rDLL = System.Reflection.Assembly.LoadFile(dllfullname);
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Apply culture and load resource when the app start
        /// </summary>
        /// <param name="ci">CultureInfo</param>
        public void ApplyCulture(CultureInfo ci)
        {
            // An empty name (the invariant culture) means the caller chose no language, so one is
            // picked automatically. Any other name is applied without checking for a satellite.
            if (ci.Name == "")
            {
                // Major version 5 or lower is before Vista. There the keyboard input language is
                // tried before falling back to en-GB.
                if (System.Environment.OSVersion.Version.Major <= 5)//NOT VISTA
                {
                    if (!IsLanguageExisted(System.Windows.Forms.InputLanguage.CurrentInputLanguage.Culture.Name))
                    {
                        // en-GB itself is not checked; if its satellite is missing, no resource is
                        // loaded.
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                    else
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo(System.Windows.Forms.InputLanguage.CurrentInputLanguage.Culture.Name);
                    }
                }// else use, default .net - user's current language
                else
                {
                    if (!IsLanguageExisted(System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }
            }
            else
                System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo(ci.Name);
            // The thread's UI culture has been changed as a side effect, and it stays changed for
            // the rest of the calling thread.
            ci = System.Threading.Thread.CurrentThread.CurrentUICulture;


            try
            {
                LoadResource(ci);
                // LoadResource swallows its own errors and keeps any manager loaded earlier. This
                // throw only fires when none was ever loaded, and it is caught below, so
                // ApplyCulture never reports failure.
                if (null == resourceManager)
                    throw new Exception("Can not load resource file");
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            { }
        }

        /// <summary>
        /// Load resource by CurrentUICulture
        /// </summary>
        /// <param name="ci"></param>
        private void LoadResource(CultureInfo ci)
        {
            if (ci == null)
                ci = System.Threading.Thread.CurrentThread.CurrentUICulture;
            try
            {
                string dllfullname = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                dllfullname = Path.Combine(System.Windows.Forms.Application.StartupPath, dllfullname);
                System.Reflection.Assembly rDLL = System.Reflection.Assembly.LoadFile(dllfullname);
                string rs = "DbLoginLib.Message." + ci.Name;
                resourceManager = new System.Resources.ResourceManager(rs, rDLL);
            }
#pragma warning disable 168
            catch (System.Exception ex)
#pragma warning restore 168
            {
            }
        }
        #endregion implement universal method
    }//class MessageString
}//namespace
