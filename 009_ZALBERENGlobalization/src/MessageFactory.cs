/*
 * Loads localized message strings from a per-culture satellite assembly under the application's
 * startup folder and copies selected strings into the Infragistics grid's resource customizer.
 * ApplyCulture sets the thread's UI culture and calls LoadResource, which builds the shared
 * ResourceManager; ApplyInfragisticsCulture then pushes grid strings through GetString. The
 * assembly path is the culture name joined with the LanguageAssemblyName app setting, and the
 * resource base name comes from the "Message.<culture>" app setting. The manager and culture are
 * static, so every caller reads the same strings whichever instance loaded them.
 */
using System.Configuration;
using System.Resources;
using System.Reflection;
using System.Threading;
using System.Globalization;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Shared;
using System;
using System.Windows.Forms;
using System.Text;
using System.IO;

namespace ZALBEREN.Globalization
{
    /// <summary>
    /// Summary description for MessageFactory.
    /// </summary>
    public class MessageFactory
    {
        /// <summary>
        /// Shared by all callers and null until InitializeResource or LoadResource succeeds; both
        /// GetString overloads read it directly.
        /// </summary>
        private static ResourceManager resourceManager;
        /// <summary>
        /// Culture recorded when resources were loaded; InitializeResource compares it with the
        /// thread's UI culture to decide whether to discard the manager.
        /// </summary>
        private static CultureInfo cultureInfo;
        private static MessageFactory instance = null;
        /// <summary>
        /// Lock object, taken only inside InitializeResource.
        /// </summary>
        private static object syncRoot = new Object();

        public static MessageFactory Instance
        {
            get
            {
                // Created on first access; the constructor does no loading, so InitializeResource
                // or ApplyCulture must still run before strings are available.
                if (instance == null)
                {
                    instance = new MessageFactory();
                }

                return instance;
            }
        }        
        #region fields
        /// <summary>
        /// Only stored and returned here; nothing in this class reads it.
        /// </summary>
        bool enableUIMessage;       
        #endregion Fields

        #region Properties
        /// <summary>
        /// 是否启用消息过滤器 true 表示启用 false 表示不启用
        /// </summary>
        public bool EnableUIMessage
        {
            get
            {
                return this.enableUIMessage;
            }
            set
            {
                enableUIMessage = value;
            }
        }        
        #endregion Properties

        /// <summary>
        /// To chekc if a culture is supported
        /// </summary>
        /// <param name="cultureName"></param>
        /// <returns> true = supported</returns>
        public static bool IsLanguageExisted(string cultureName)
        {
            // A culture counts as supported only if its name parses and its satellite assembly
            // file loads, e.g. "fr-FR" becomes StartupPath\fr-FR\<LanguageAssemblyName>. Any
            // exception, whether an unknown culture name, a missing app setting or a missing file,
            // returns false.
            try
            {
                CultureInfo ci = new CultureInfo(cultureName);
                
                //Get language assemblies name
                string la = System.IO.Path.Combine(ci.Name, System.Configuration.ConfigurationManager.AppSettings["LanguageAssemblyName"]);

                //if language assembliy exists              
                la = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, la);

                Assembly resourceAssembly = Assembly.LoadFile(la);
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 将资源文件装入该类系根据当前语言文化自动检索装入相应语言的资源
        /// </summary>
        public void InitializeResource()
        {            
            lock (syncRoot)
            {
                #region set default language culture
                // The first call simply records the current UI culture.
                if (null==cultureInfo)
                {
                    cultureInfo = Thread.CurrentThread.CurrentUICulture;
                }
                else
                {
                    //If the language culture has change then reload the resource
                    if (cultureInfo != Thread.CurrentThread.CurrentUICulture)
                    {
                        resourceManager = null;
                    }
                }
                #endregion

                #region Load Resource
                // Runs on first use or after a culture change cleared the manager above.
                if (null == resourceManager)
                {
                    try
                    {
                        string la1 = Path.Combine(Thread.CurrentThread.CurrentUICulture.Name, ConfigurationManager.AppSettings["LanguageAssemblyName"]);
                          string la = System.IO.Path.Combine(Application.StartupPath, la1);

                        Assembly resourceAssembly = Assembly.LoadFile(la);                     
                        
                        // For UI culture de-DE, the base name is read from app setting
                        // "Message.de-DE".
                        resourceManager = new ResourceManager(ConfigurationManager.AppSettings["Message." + Thread.CurrentThread.CurrentUICulture.Name], resourceAssembly);
                    }
                    catch (Exception ex)
                    {
                        // Wraps any load failure, so GetString(key) surfaces it as the inner
                        // exception of its own ApplicationException.
                        throw new Exception("Fail when initialize resource file", ex);
                    }
                }                    
                #endregion
            }
        }
        /// <summary>
        /// 获取现在的资源管理器
        /// </summary>
        public static ResourceManager Resources
        {
            get
            {
                return resourceManager;
            }
        }

        /// <summary>
        /// 后补的，用于取默认值
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string GetString(string key, string strdefault)
        {
            // Never triggers loading and never throws from the lookup: the default is returned
            // when no manager exists, when the key is missing or empty, or when the lookup throws.
            string str = string.Empty;

            if (resourceManager == null)
                return strdefault;

            try
            {
                str = resourceManager.GetString(key);

                if (string.IsNullOrEmpty(str))
                    str = strdefault;
            }
            catch
            {
                str = strdefault;
            }
            return str;
        }

        /// <summary>
        /// 从当前的资源管理器中返回以某个键值索引的字符串
        /// </summary>
        /// <param name="key">需要获取的字符串的键值</param>
        /// <returns></returns>
        public static string GetString(string key)
        {
            // Loads resources on demand; a missing key yields an empty string rather than null.
            string str = string.Empty;
            try
            {
                if (resourceManager == null)
                {                    
                    Instance.InitializeResource();
                }

                str = (resourceManager.GetString(key) != null) ? resourceManager.GetString(key) : string.Empty;                
            }
            catch (Exception ex)
            {
                // Failures from InitializeResource or the lookup are rewrapped here with the key
                // in the message.
                throw new ApplicationException("Error when reading from resource file with key " + key, ex);
            }
            return str;
        }

        private void LoadResource(System.Globalization.CultureInfo ci)
        {
            // A null culture means load for the thread's current UI culture.
            if (ci == null) ci = System.Threading.Thread.CurrentThread.CurrentUICulture;           
          
            try
            {
                //Get language resource assemblies
                string la1 = Path.Combine(ci.Name, ConfigurationManager.AppSettings["LanguageAssemblyName"]);
                string la = System.IO.Path.Combine(Application.StartupPath, la1);

                // cultureInfo is assigned only after this load succeeds, so a missing assembly
                // leaves both static fields as they were.
                Assembly resourceAssembly = Assembly.LoadFile(la);
                
                // Load Resource
                cultureInfo = ci;
                // If this setting is missing, v is null and the ResourceManager constructor
                // throws, which the empty catch below swallows.
                string v = ConfigurationManager.AppSettings["Message." + ci.Name];
                resourceManager = new ResourceManager(v, resourceAssembly);                                
            }
            catch (Exception)
            {                
            }
        }

        /// <summary>
        /// An empty culture name means choose automatically; any other name is applied directly
        /// without checking that its assembly exists.
        /// </summary>
        public void ApplyCulture(CultureInfo ci)
        {
            if (ci.Name == "")
            {
                // On OS major version 5 or below, the keyboard input language's culture is tried
                // first; otherwise the current UI culture is kept when its assembly exists, and
                // en-GB is the fallback in both cases.
                if (Environment.OSVersion.Version.Major <= 5)
                {
                    if (IsLanguageExisted(InputLanguage.CurrentInputLanguage.Culture.Name))
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(InputLanguage.CurrentInputLanguage.Culture.Name);
                    }
                    else
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }
                else
                {
                    if (IsLanguageExisted(Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        //Do nothing
                    }
                    else
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }
            }
            else
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(ci.Name);
            // Re-read so loading uses the culture actually set, not the empty one passed in.
            ci = Thread.CurrentThread.CurrentUICulture;
            
            try
            {
                    LoadResource(ci);
                    // When loading fails and no manager existed before, this skips the grid
                    // strings; the catch below ignores the exception, so ApplyCulture never
                    // reports failure.
                    if (null == resourceManager) throw new Exception("Can not load resource file");
                
                    ApplyInfragisticsCulture();             
            }
            catch (Exception)
            {               
                 //Do nothing
            }
        }

        /// <summary>
        /// Each grid key is looked up under the resource name "IFG_Grid_" plus the key, e.g.
        /// RowFilterDropDownEquals reads IFG_Grid_RowFilterDropDownEquals.
        /// </summary>
        public static void ApplyInfragisticsCulture()
        {
            ResourceCustomizer rc = Infragistics.Win.UltraWinGrid.Resources.Customizer;
            foreach (string s in Infragistic_UltraWinGrid_Keys)
            {
                ApplyInfragisticsString(rc, s, "IFG_Grid_" + s);
            }
        }
        private static void ApplyInfragisticsString(ResourceCustomizer rc, string ifg_name, string resource_name)
        {
            // Uses the one-argument GetString, so this may load resources and may throw
            // ApplicationException.
            string str = GetString(resource_name);
            // A missing or empty resource leaves the grid's built-in text for that key unchanged.
            if(str != "")
            rc.SetCustomizedString(ifg_name, str);
        }

        /// <summary>
        /// String names passed to the grid's ResourceCustomizer; each also forms part of the
        /// resource key read from the satellite assembly.
        /// </summary>
        private static string[] Infragistic_UltraWinGrid_Keys =
        {
            "RowFilterDropDown_Operator_StartsWith",
            "RowFilterDropDown_Operator_Contains",
            "RowFilterDropDown_Operator_EndsWith",
            "RowFilterDropDown_Operator_DoesNotStartWith",
            "RowFilterDropDown_Operator_DoesNotContain",
            "RowFilterDropDown_Operator_DoesNotEndWith",
            "RowFilterDropDown_Operator_DoesNotMatch",

            "RowFilterDropDown_Operator_NotLike",
            "RowFilterDropDown_Operator_Like",
            "RowFilterDropDown_Operator_Match",

            "FilterClearButtonToolTip_FilterCell",
            "FilterClearButtonToolTip_RowSelector",

            "RowFilterDialogBlanksItem",
            "RowFilterDialogDBNullItem",
            "RowFilterDialogEmptyTextItem",

            "RowFilterDropDownAllItem",
            "RowFilterDropDownBlanksItem",
            "RowFilterDropDownCustomItem",
            "RowFilterDropDownEquals",
            "RowFilterDropDownErrorsItem",
            "RowFilterDropDownGreaterThan",
            "RowFilterDropDownGreaterThanOrEqualTo",
            "RowFilterDropDownLessThan",
            "RowFilterDropDownLessThanOrEqualTo",
            "RowFilterDropDownLike",
            "RowFilterDropDownMatch",
            "RowFilterDropDownNonBlanksItem",
            "RowFilterDropDownNonErrorsItem",
            "RowFilterDropDownNotEquals",

            "RowFilterLogicalOperator_And",
            "RowFilterLogicalOperator_Or",

            "RowFilterPatternCaption",
            "RowFilterPatternError",
            "RowFilterPatternException",
            "RowFilterRegexError",
            "RowFilterRegexErrorCaption",
            "RowFilterRegexException",

            "ColumnChooserDialogCaption",
            "ColumnChooserButtonToolTip"
        };
    }
}
