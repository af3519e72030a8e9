/*
 * Loads localized UI strings from a satellite assembly at <startup folder>\<culture
 * name>\DbLoginLib.resources.dll and writes them onto registered forms. One shared instance holds
 * the list of forms, while the ResourceManager is a static field shared by every instance. AddForm
 * only registers a form once a resource manager exists, so SetResource or ApplyCulture has to run
 * first. ApplyCulture picks the thread UI culture, reloads the resources and retranslates every
 * registered form. ApplyCultureToForm reflects over a form's fields and sets Text, HeaderText and
 * Caption from keys built from the form and field names, and forms drop out of the list when they
 * close.
 */
using System;
using System.Collections.Generic;
using System.Resources;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Text;
using System.IO;

namespace DbLoginLib
{
    public class UIStrings
    {
        /// <summary>
        /// Static, so every UIStrings object reads and replaces the same manager; while it is null,
        /// AddForm ignores forms.
        /// </summary>
        private static ResourceManager resourceManager = null;
        private static UIStrings instance = null;
        /// <summary>
        /// Forms that ApplyCulture retranslates; AddForm adds them, and FormClosed or RemoveForm
        /// removes them.
        /// </summary>
        protected List<Form> forms = new List<Form>();

        public ResourceManager GetResource()
        {
            return resourceManager;
        }

        /// <summary>
        /// A culture counts as available when its name makes a valid CultureInfo and the satellite
        /// assembly under the startup folder loads; any exception from either step gives false. For
        /// example "de-DE" tests &lt;startup&gt;\de-DE\DbLoginLib.resources.dll.
        /// </summary>
        public static bool IsLanguageExisted(string cultureName)
        {
            try
            {
                CultureInfo ci = new CultureInfo(cultureName);

                string satteliteAssemblyPath = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                satteliteAssemblyPath = Path.Combine(Application.StartupPath, satteliteAssemblyPath);
                Assembly satteliteAssembly = Assembly.LoadFile(satteliteAssemblyPath);
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Sets the thread UI culture to one whose satellite resources exist, falling back to
        /// en-GB; exceptions are caught, so the current culture simply stays.
        /// </summary>
        public static void SetLocalization()
        {
            try
            {
                #region Windows CE localization

                // Drops cached culture data so the names read below reflect current system
                // settings.
                System.Threading.Thread.CurrentThread.CurrentUICulture.ClearCachedData();

                // On OS major version 5 or lower the keyboard input language chooses the culture;
                // on later versions the existing UI culture is kept when its resources exist.
                if (Environment.OSVersion.Version.Major <= 5)
                {
                    if (false == IsLanguageExisted(InputLanguage.CurrentInputLanguage.Culture.Name))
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
                    if (false == IsLanguageExisted(System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }

                #endregion Windows CE localization
            }
            catch
            {
            }
        }

        /// <summary>
        /// Loads resources for the current thread UI culture with base name "DbLoginLib.String."
        /// plus the culture name, e.g. "DbLoginLib.String.fr-FR"; on any failure the manager
        /// becomes null, so later AddForm calls register nothing.
        /// </summary>
        public void SetResource()
        {
            try
            {
                CultureInfo ci = System.Threading.Thread.CurrentThread.CurrentUICulture;

                string strResPath = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                strResPath = Path.Combine(Application.StartupPath, strResPath);

                Assembly satteliteAssembly = Assembly.LoadFile(strResPath);

                string strResKeyName = "DbLoginLib.String." + ci.Name;
                resourceManager = new ResourceManager(strResKeyName, satteliteAssembly);
            }
            catch (System.Exception)
            {
                //don't allow to change language.
                resourceManager = null;
            }
        }

        /// <summary>
        /// Because the field is static, this replaces the manager for all callers, and passing null
        /// makes AddForm ignore forms.
        /// </summary>
        public void SetResource(ResourceManager resources)
        {
            resourceManager = resources;
        }

        public static UIStrings Instance
        {
            get
            {
                // Creates the shared instance on first access and returns that same object
                // afterwards.
                if (null == instance)
                {
                    instance = new UIStrings();
                }
                return instance;
            }
        }

        /// <summary>
        /// Registers a form and translates it at once; a null form, or any form while no manager is
        /// loaded, is ignored and not listed. The FormClosed handler takes the form out again so
        /// closed forms are not kept.
        /// </summary>
        public void AddForm(Form form)
        {
            if (null == form)
                return;
            if (null == resourceManager)
                return;

            forms.Add(form);

            ApplyCultureToForm(form);
            form.FormClosed += new FormClosedEventHandler(Form_FormClosed);
        }

        /// <summary>
        /// Builds the key prefix for an entry: the form's own entry keeps the bare form name, a
        /// field is qualified by it. E.g. field "btnOK" on form "frmLogin" gives "frmLogin.btnOK",
        /// while "frmLogin" stays "frmLogin".
        /// </summary>
        private string FullObjectRef(string strin, string strroot)
        {
            string strout = "";
            strout = strin;
            if (strin != strroot)
                strout = strroot + "." + strout;
            return strout;
        }

        /// <summary>
        /// A culture with an empty name triggers the same choice as SetLocalization; any other name
        /// is set directly, without checking that its resources exist. Failures while loading or
        /// applying are caught.
        /// </summary>
        public void ApplyCulture(CultureInfo ci)
        {
            int i;

            if(ci.Name == "")
            {
                if (Environment.OSVersion.Version.Major <= 5)
                {
                    if (false == IsLanguageExisted(InputLanguage.CurrentInputLanguage.Culture.Name))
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
                    if (false == IsLanguageExisted(System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                    {
                        System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-GB");
                    }
                }
            }
            else
                System.Threading.Thread.CurrentThread.CurrentUICulture = new CultureInfo(ci.Name);

            // Reread so that LoadResource gets the culture actually chosen above rather than the
            // argument.
            ci = System.Threading.Thread.CurrentThread.CurrentUICulture;

            try
            {
                // If loading fails, LoadResource leaves the previous manager in place, so the null
                // check below only stops when none was ever loaded, and forms then keep the
                // earlier language.
                LoadResource(ci);

                if (null == resourceManager)
                    throw new System.Exception("Can not load resource file");

                for (i = 0; i < forms.Count; i++)
                {
                    ApplyCultureToForm(forms[i]);
                }
            }
            catch(System.Exception)
            {
            }
        }

        /// <summary>
        /// Same loading as SetResource, but a failure leaves resourceManager unchanged instead of
        /// clearing it; a null culture means the current thread UI culture.
        /// </summary>
        private void LoadResource(CultureInfo ci)
        {
            if (null == ci)
                ci = System.Threading.Thread.CurrentThread.CurrentUICulture;

            try
            {
                string satteliteAssemblyPath = Path.Combine(ci.Name, "DbLoginLib.resources.dll");
                satteliteAssemblyPath = Path.Combine(Application.StartupPath, satteliteAssemblyPath);


                Assembly satteliteAssembly = Assembly.LoadFile(satteliteAssemblyPath);

                string strResKeyName = "DbLoginLib.String." + ci.Name;
                resourceManager = new ResourceManager(strResKeyName, satteliteAssembly);
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// One translatable object: its key name, the instance, and the declared type of its field,
        /// which is the type queried by reflection below.
        /// </summary>
        class ChangeInfo
        {
            private string name;
            private object value;
            private Type type;

            public string Name
            {
                get
                {
                    return name;
                }
            } 

            public object Value
            {
                get
                {
                    return value;
                }
            } 

            public Type Type
            {
                get
                {
                    return type;
                }
            }

            public ChangeInfo(string name, object value, Type type)
            {
                this.name = name;
                this.value = value;
                this.type = type;
            }
        }

        /// <summary>
        /// Collects the form and its fields, suspends layout on controls, sets each writable string
        /// Text, HeaderText or Caption that has a resource, then resumes layout. Properties are
        /// looked up on the field's declared type, not on the runtime type of its value.
        /// </summary>
        private void ApplyCultureToForm(Form form)
        {
            FieldInfo[] fieldInfos;
            List<ChangeInfo> changeInfos;
            string fieldName = string.Empty, text;
            int i;

            Type fromType = form.GetType();
            // DeclaredOnly keeps only fields declared on the form's own class, so controls held in
            // fields of a base form are not translated.
            fieldInfos = fromType.GetFields(BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.NonPublic);
            changeInfos = new List<ChangeInfo>(fieldInfos.Length + 1);

            //Add from's itself to this list, by root name

            changeInfos.Add(new ChangeInfo(form.Name, form, form.GetType()));

            for (i = 0; i < fieldInfos.Length; i++)
            {
                // Only a leading underscore is stripped, so field "_btnOK" maps to key name
                // "btnOK".
                fieldName = fieldInfos[i].Name.IndexOf("_") == 0 ? fieldInfos[i].Name.Substring(1, fieldInfos[i].Name.Length - 1) : fieldInfos[i].Name;
                changeInfos.Add(new ChangeInfo(fieldName, fieldInfos[i].GetValue(form), fieldInfos[i].FieldType));
            }
            changeInfos.TrimExcess();

            //suspend layout
            for (i = 0; i < changeInfos.Count; i++)
            {
                // IsSubclassOf is false for Control itself, so a field declared exactly as Control
                // is skipped; the form entry qualifies because Form derives from Control.
                if (changeInfos[i].Type.IsSubclassOf(typeof(Control)))
                {
                    changeInfos[i].Type.InvokeMember("SuspendLayout", BindingFlags.InvokeMethod, null, changeInfos[i].Value, null);
                }
            }

            //Change the text
            for (i = 0; i < changeInfos.Count; i++)
            {
                if (null != changeInfos[i].Type.GetProperty("Text", typeof(string)) && changeInfos[i].Type.GetProperty("Text", typeof(string)).CanWrite)
                {
                    //get the text.
                    text = resourceManager.GetString(FullObjectRef(changeInfos[i].Name, form.Name) + ".Text");
                    // A missing or empty resource string leaves the designer text unchanged.
                    if (null != text && text != "")
                    {
                        //set the text
                        changeInfos[i].Type.InvokeMember("Text", BindingFlags.SetProperty, null, changeInfos[i].Value, new object[] { text });
                    }
                }

                if(null != changeInfos[i].Type.GetProperty("HeaderText", typeof(string)) && changeInfos[i].Type.GetProperty("HeaderText", typeof(string)).CanWrite)
                {
                    text = resourceManager.GetString(FullObjectRef(changeInfos[i].Name, form.Name) + ".HeaderText");
                    if (null != text && text != "")
                    {
                        changeInfos[i].Type.InvokeMember("HeaderText", BindingFlags.SetProperty, null, changeInfos[i].Value, new object[] { text });
                    }
                }

                if(null != changeInfos[i].Type.GetProperty("Caption", typeof(string)) && changeInfos[i].Type.GetProperty("Caption", typeof(string)).CanWrite)
                {
                    text = resourceManager.GetString(FullObjectRef(changeInfos[i].Name, form.Name) + ".Caption");
                    if (null != text && text != "")
                    {
                        changeInfos[i].Type.InvokeMember("Caption", BindingFlags.SetProperty, null, changeInfos[i].Value, new object[] { text });
                    }
                }
            }

            //resume layout
            for (i = changeInfos.Count - 1; i >= 0; i--)
            {
                // Runs in reverse, so children resume before the form, which was added first;
                // passing true performs the pending layout.
                if (changeInfos[i].Type.IsSubclassOf(typeof(Control)))
                {
                    changeInfos[i].Type.InvokeMember("ResumeLayout", BindingFlags.InvokeMethod, null, changeInfos[i].Value, new object[] { true });
                }
            }
        }

        /// <summary>
        /// Sender is cast to Form; RemoveForm also detaches this handler.
        /// </summary>
        private void Form_FormClosed(object sender, FormClosedEventArgs e)
        {
            Form form = sender as Form;
            if (null != form)
            {
                RemoveForm(form);
            }
        }

        public bool RemoveForm(Form form)
        {
            if (null == form)
            {
                return false;
            }

            // A new delegate with the same target and method is equal to the one added in AddForm,
            // so this detaches it.
            form.FormClosed -= new FormClosedEventHandler(Form_FormClosed);
            // False when the form was never listed, e.g. one passed to AddForm while no manager
            // was loaded.
            return forms.Remove(form);
        }
    }
}
