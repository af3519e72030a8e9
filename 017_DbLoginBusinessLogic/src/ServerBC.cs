/*
 * Manages database login sessions and the master environment/application configuration on top of
 * ServerDAC and the DbLoginIf interop calls. Login and session calls go straight to a per-instance
 * ServerDAC. Most environment queries fetch the master environment XML again on each call and walk
 * ENVIRONMENTS/<env>, reading its DESCRIPTION and APPLICATIONS/<app> children with XmlDocument or
 * XPath. Two static Hashtables, shared by every instance, cache environment descriptions by name
 * and schema versions under the key envName_appName; the FromCache methods fill them on a miss and
 * the delete methods drop entries. Application schemas arrive as XSD text and are compiled with
 * XmlSchema to find the root element name, the USERDATA fields and the default option values kept
 * in an annotation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Schema;
using System.Xml.XPath;
using ZALBEREN.Infrastructure.Common.Exceptions;
using SyriRia;
using DbLogin.BusinessEntities;
using DbLogin.DataAccess;


namespace DbLogin.BusinessLogic
{
    /// <summary>
    /// Each instance owns its own ServerDAC, but the two caches are static, so an entry written
    /// through one ServerBC is seen by every other one for the life of the process.
    /// </summary>
    public class ServerBC
    {
        //holds a mapping of application names and their schema versions for
        //all the applications in a single environment (e.g. "TRAFFIC_Offline560")
        private static Hashtable m_AppVersion = null;
        //holds a mapping of environment names and their descriptions
        private static Hashtable m_EnvDescription = null;

        /// <summary>
        /// Session calls and most data calls go through this object. GetApplicationVersion,
        /// GetParamValue and CopyEnvironment call DbLoginIf directly instead.
        /// </summary>
        private ServerDAC _dac = new ServerDAC();

        #region Properties

        /// <summary>
        /// Creates the shared table on first read. Assigning replaces the table seen by every
        /// instance, and assigning null makes the next read or cache method start an empty one.
        /// </summary>
        public Hashtable AppVersions
        {
            get
            {
                if (m_AppVersion == null)
                {
                    m_AppVersion = new Hashtable();
                }
                return m_AppVersion;
            }
            set
            {
                m_AppVersion = value;
            }

        }

        /// <summary>
        /// Same lazy creation as AppVersions: a set replaces the description table shared by every
        /// instance, and null makes the next read start an empty one.
        /// </summary>
        public Hashtable EnvDescriptions
        {
            get
            {
                if (m_EnvDescription == null)
                {
                    m_EnvDescription = new Hashtable();
                }
                return m_EnvDescription;
            }
            set
            {
                m_EnvDescription = value;
            }

        }
        #endregion

        #region Server Related Methods
        /// <summary>
        /// Get the default server from registry
        /// </summary>
        /// <returns></returns>
        public ServerInfo GetDefault()
        {
            // Every method in this region passes its arguments to the ServerDAC and returns its
            // result unchanged; no caching or error translation happens at this level.
            return _dac.GetDefault();
        }

        /// <summary>
        /// Start the Oracle Interface library
        /// </summary>
        /// <returns></returns>
        public int StartIF()
        {
            return _dac.StartIF();
        }

        /// <summary>
        /// Stop the Oracle Interface library
        /// </summary>
        /// <returns></returns>
        public int StopIF()
        {
            return _dac.StopIF();
        }

        /// <summary>
        /// From the specified server, call CSM to get a DB name, then open the Oracle connection,
        /// then call into DbLogin.dll to get the client id.
        /// </summary>
        /// <returns></returns>
        public int Connect(string server, string port)
        {
            return _dac.Connect(server, port);
        }

        /// <summary>
        /// Close the Oracle connection
        /// </summary>
        public void Disconnect()
        {
            _dac.Disconnect();
        }

        /// <summary>
        /// Set the Client Id
        /// </summary>
        /// <param name="newId"></param>
        public int SetClientID(uint newId, uint key)
        {
            return _dac.SetClientID(newId, key);
        }

        /// <summary>
        /// AD Token logon
        /// </summary>
        /// <returns></returns>
        public int ADTokenLogon()
        {
            return _dac.ADTokenLogon();
        }

        /// <summary>
        /// Internal Logon (from username and password)
        /// </summary>
        /// <param name="userName"></param>
        /// <param name="password"></param>
        /// <returns></returns>
        public int InternalLogon(string userName, string password)
        {
            return _dac.InternalLogon(userName, password);
        }

        /// <summary>
        /// Sets various variables in the Oracle.
        /// </summary>
        /// <param name="server"></param>
        public void Update(ServerInfo server)
        {
            _dac.UpdateServer(server);
        }

        /// <summary>
        /// Convert an error code returned from OCI to a String
        /// </summary>
        /// <param name="result"></param>
        /// <returns></returns>
        public string ConvertErrorCodeToString(int result)
        {
            return _dac.ConvertErrorCodeToString(result);
        }

        public void Logoff()
        {
            _dac.Logoff();
        }
        #endregion

        #region Environment Related Methods
        /// <summary>
        /// Re-reads the master XML on every call and returns null when no element named envName
        /// exists. The path '//' + envName matches at any depth and takes the first hit in document
        /// order, so envName must be a valid XML name or SelectSingleNode throws.
        /// </summary>
        public EnvironmentInfo GetEnvironment(string envName)
        {
            string desc = string.Empty;
            string xml = _dac.DbCSGetMasterEnvXML();
            List<EnvironmentInfo> envLst = new List<EnvironmentInfo>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNode node = doc.DocumentElement.SelectSingleNode("//" + envName);
            if (node == null)
            {
                return null;
            }
            else
            {
                EnvironmentInfo env = new EnvironmentInfo();
                env.Name = node.Name;
                XmlNodeList nodeList = node.ChildNodes;
                foreach (XmlNode childNode in nodeList)
                {
                    // The text is held in desc and assigned only after the loop, so the last
                    // DESCRIPTION child wins and an environment without one gets an empty
                    // description.
                    if (childNode.Name == "DESCRIPTION")
                    {
                        desc = childNode.InnerText;
                    }
                    else if (childNode.Name == "APPLICATIONS")
                    {
                        foreach (XmlNode appNode in childNode.ChildNodes)
                        {
                            // A name already in Applications is skipped, so duplicate application
                            // elements give a single entry.
                            if (env.Applications[appNode.Name] == null)
                            {
                                ApplicationInfo appInfo = new ApplicationInfo();
                                appInfo.Name = appNode.Name;
                                // Each new application costs a cache lookup and, on a miss, a
                                // DbLoginIf call plus an XML parse, so loading an environment can
                                // make one interop call per uncached application.
                                appInfo.Version = GetApplicationVersionFromCache(env.Name, appNode.Name);
                                env.Applications.Add(appInfo);
                            }
                        }
                    }
                }
                env.Description = desc;
                return env;
            }
        }

        /// <summary>
        /// Builds every environment under any ENVIRONMENTS element in one XPathNavigator pass.
        /// Unlike GetEnvironment it makes no version lookups, so it leaves each Version empty for
        /// RefreshApplicationVersionNew to fill later.
        /// </summary>
        public List<EnvironmentInfo> GetEnvironmentInfoList()
        {
            string desc = string.Empty;
            string xml = _dac.DbCSGetMasterEnvXML();
            List<EnvironmentInfo> envLst = new List<EnvironmentInfo>();
            using (XmlReader reader = XmlReader.Create(new StringReader(xml)))
            {
                XPathDocument xpDoc = new XPathDocument(reader);
                XPathNavigator nav = xpDoc.CreateNavigator();
                XPathNodeIterator it = nav.Select("//ENVIRONMENTS/*");
                while (it.MoveNext())
                {
                    EnvironmentInfo env = new EnvironmentInfo();
                    env.Name = it.Current.Name;
                    // desc is reset for each environment so that a description does not carry over
                    // into a following environment that has none.
                    desc = string.Empty;
                    XPathNodeIterator it1 = it.Current.SelectChildren(XPathNodeType.Element);
                    while (it1.MoveNext())
                    {
                        if (it1.Current.Name == "DESCRIPTION") { desc = it1.Current.Value; }
                        if (it1.Current.Name == "APPLICATIONS")
                        {
                            XPathNodeIterator it2 = it1.Current.SelectChildren(XPathNodeType.Element);
                            while (it2.MoveNext())
                            {
                                if (env.Applications[it2.Current.Name] == null)
                                {
                                    ApplicationInfo appInfo = new ApplicationInfo();
                                    appInfo.Name = it2.Current.Name;

                                    //Assume application version should be come from cache, 
                                    //please call Env Application schema version cache method 
                                    //after return this method before show to user
                                    appInfo.Version = "";
                                    env.Applications.Add(appInfo);
                                }
                            }
                        }
                    }
                    env.Description = desc;
                    envLst.Add(env);
                }
            }
            return envLst;
        }

        //This function should be called wisely, because of the performance issue
        public string GetEnvironmentDescription(string envName)
        {
            string desc = string.Empty;
            // Always asks the data layer and overwrites the cached entry. Any exception is
            // swallowed and yields an empty string without touching the cache, so a later
            // FromCache call tries again.
            try
            {
                desc = _dac.GetEnvironmentDescription(envName);
                if (m_EnvDescription == null)
                {
                    m_EnvDescription = new Hashtable();
                }
                m_EnvDescription[envName] = desc;
            }
            catch
            {
                desc = string.Empty;
            }
            return desc;
        }

        /// <summary>
        /// Returns the stored description when there is one, and an empty string counts as stored.
        /// A missing key or a stored null falls through to GetEnvironmentDescription, which fetches
        /// the description and stores it.
        /// </summary>
        public string GetEnvironmentDescriptionFromCache(string envName)
        {
            if (m_EnvDescription != null)
            {
                if (m_EnvDescription[envName] != null)
                {
                    return m_EnvDescription[envName].ToString();
                }
                else
                {
                    return GetEnvironmentDescription(envName);
                }
            }
            else
            {
                m_EnvDescription = new Hashtable();
                return GetEnvironmentDescription(envName);
            }
        }
        //assume this function is must be called, it would not be too many times
        public string GetApplicationVersion(string envName, string appName)
        {
            // The first call offers a 132000-character buffer. returnStatus goes in as the buffer
            // capacity and is passed by ref, so the interop call can report a size back.
            StringBuilder version = new StringBuilder(132000);
            int returnStatus = version.Capacity;
            int rtn = SyriRia.DbLoginIf.DbCSGetEnvAppXML(envName, appName, version, ref returnStatus);
            // On return code 13 the call is repeated once with a buffer sized returnStatus + 1000;
            // for example, a reported 150000 gives a 151000-character buffer.
            if (rtn == 13)
            {
                version = new StringBuilder(returnStatus + 1000);
                returnStatus = returnStatus + 1000;
                rtn = SyriRia.DbLoginIf.DbCSGetEnvAppXML(envName, appName, version, ref returnStatus);
            }
            // An empty buffer returns empty without caching, so the next FromCache call asks
            // again. Non-empty text must be well-formed XML, or LoadXml throws to the caller.
            if (!string.IsNullOrEmpty(version.ToString()))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(version.ToString());
                // The first SchemaVersion element anywhere in the document supplies the version.
                // CR and LF are stripped, so 5.2 followed by CR LF becomes 5.2, while surrounding
                // spaces are kept.
                XmlNode node = doc.DocumentElement.SelectSingleNode("//SchemaVersion");
                if (node != null)
                {
                    // The key joins the names with an underscore; for example, ENV1 and APP1 give
                    // ENV1_APP1. DeleteApplication and GetApplicationVersionFromCache build the
                    // same key.
                    string appKey = envName + "_" + appName;
                    if (m_AppVersion == null)
                    {
                        m_AppVersion = new Hashtable();
                    }
                    m_AppVersion[appKey] = node.InnerText.Replace("\n", "").Replace("\r", "");
                    return node.InnerText.Replace("\n", "").Replace("\r", "");
                }
                else
                {
                    // Without a SchemaVersion node an empty string is cached. The FromCache lookup
                    // treats that as a hit, so this application is not queried again until the
                    // entry is removed or refreshed.
                    string appKey = envName + "_" + appName;
                    if (m_AppVersion == null)
                    {
                        m_AppVersion = new Hashtable();
                    }
                    m_AppVersion[appKey] = string.Empty;
                    return string.Empty;
                }
            }
            else
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// Such as Provide Version
        /// </summary>
        /// <param name="envName"></param>
        /// <param name="appName"></param>
        /// <returns></returns>
        public string GetApplicationVersionFromCache(string envName, string appName)
        {
            // Lookup uses the same envName_appName key that GetApplicationVersion writes. Both the
            // null-table branch and the missing-key branch end in that method, which fills the
            // entry when the interop call returns text.
            string appKey = envName + "_" + appName;
            if (m_AppVersion != null)
            {
                if (m_AppVersion[appKey] != null)
                {
                    return m_AppVersion[appKey].ToString();
                }
                else
                {
                    return GetApplicationVersion(envName, appName);
                }
            }
            else
            {
                m_AppVersion = new Hashtable();
                return GetApplicationVersion(envName, appName);
            }
        }

        /// <summary>
        /// Reads one node parameter as text into a 32000-character buffer and returns whatever text
        /// the buffer holds afterwards, whatever the interop call's return code.
        /// </summary>
        private string GetParamValue(uint nodeUID)
        {
            StringBuilder info = new StringBuilder(32000);
            int returnStatus = info.Capacity;
            SyriRia.DbLoginIf.DbCSGetNodeParamValueAsString(nodeUID, info, ref returnStatus);
            return info.ToString();
        }

        /// <summary>
        /// Matches name against GetEnvironmentNames exactly and case-sensitively, unlike
        /// CheckEnvironmentExisted. On a hit the description comes straight from the data layer
        /// without reading or filling the description cache, and Applications is left as
        /// constructed. Returns null when nothing matches.
        /// </summary>
        public EnvironmentInfo GetEnvironmentByName(string name)
        {
            string newName = string.Empty;
            List<string> envNames = GetEnvironmentNames();
            EnvironmentInfo envInfo = null;
            foreach (string localName in envNames)
            {
                if (name == localName)
                {
                    newName = localName;
                    break;
                }
            }
            if (!string.IsNullOrEmpty(newName))
            {
                envInfo = new EnvironmentInfo();
                envInfo.Name = newName;
                envInfo.Description = _dac.GetEnvironmentDescription(newName);
            }
            return envInfo;
        }

        /// <summary>
        /// Splits the data layer's text on LF only and keeps every piece. A trailing newline
        /// therefore gives a final empty name, and CRLF text leaves a CR on each name; for example,
        /// A LF B LF yields A, B and an empty string.
        /// </summary>
        public List<string> GetApplicationsByEnvironment(string envName)
        {
            List<string> appList = new List<string>();
            string appNames = _dac.GetApplicationNamesByEnvironment(envName);
            string[] applicationArr = appNames.Split('\n');
            foreach (string app in applicationArr)
            {
                appList.Add(app);
            }
            return appList;

        }

        public string GetUserName()
        {
            return _dac.GetUserName();
        }
        public void SaveUserName(string userName)
        {
            _dac.SaveUserName(userName);
        }

        /// <summary>
        /// A nonzero return code becomes an exception carrying the data layer's text for that code,
        /// so callers such as CopyEnvironment stop before doing anything further.
        /// </summary>
        public void AddEnvironment(string envName, string description)
        {
            int rtn = _dac.AddEnvironment(envName, description);
            if (rtn != 0)
            {
                throw new Exception(_dac.ConvertErrorCodeToString(rtn));
            }
        }

        /// <summary>
        /// Takes the direct child nodes of every ENVIRONMENTS element in the master XML and keeps
        /// the first occurrence of each name in document order. Names come from the node names, not
        /// from attributes or text.
        /// </summary>
        public List<string> GetEnvironmentNames()
        {
            string xml = _dac.DbCSGetMasterEnvXML();

            List<string> environmentNames = new List<string>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNodeList nodeList = doc.GetElementsByTagName("ENVIRONMENTS");
            
            foreach (XmlNode node in nodeList)
            {
                XmlNodeList environmentChildList=node.ChildNodes;
                foreach (XmlNode environment in environmentChildList)
                {
                    if (!environmentNames.Contains(environment.Name))
                    {
                        environmentNames.Add(environment.Name);
                    }
                }
            }

            return environmentNames;
           
        }

        /// <summary>
        /// Returns the union of application names across all environments, de-duplicated in
        /// first-seen order; an application listed by three environments appears once.
        /// </summary>
        public List<string> GetApplications()
        {
            string xml = _dac.DbCSGetMasterEnvXML();
            List<string> applicationNames = new List<string>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNodeList nodeList = doc.GetElementsByTagName("APPLICATIONS");

            foreach (XmlNode node in nodeList)
            {
                XmlNodeList applicationChildList= node.ChildNodes;
                foreach(XmlNode application in applicationChildList)
                {
                    if (!applicationNames.Contains(application.Name))
                    {
                        applicationNames.Add(application.Name);
                    }
                }
                
            }

            return applicationNames;
           
        }

        /// <summary>
        /// Groups applications by name and records each environment that lists them, taking the
        /// environment name from the APPLICATIONS element's parent. For example, ENV1 listing A and
        /// B plus ENV2 listing A give A with ENV1 and ENV2, and B with ENV1. AddEnvironment is
        /// called once per listing, so a name repeated inside one environment is passed twice.
        /// </summary>
        public List<ApplicationSummary> GetAllExistingApplications()
        {
            List<ApplicationSummary> ret = new List<ApplicationSummary>();
            string xml = _dac.DbCSGetMasterEnvXML();
            Dictionary<string, ApplicationSummary> dict = new Dictionary<string, ApplicationSummary>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNodeList nodeList = doc.GetElementsByTagName("APPLICATIONS");

            foreach (XmlNode node in nodeList)
            {
                XmlNodeList applicationList = node.ChildNodes;
                foreach (XmlNode application in applicationList)
                {
                    if (!dict.ContainsKey(application.Name))
                    {
                        dict[application.Name] = new ApplicationSummary();
                        dict[application.Name].ApplicationName = application.Name;
                    }
                    dict[application.Name].AddEnvironment(node.ParentNode.Name);
                }
            }

            foreach (string key in dict.Keys)
            {
                ApplicationSummary app = dict[key];
                ret.Add(app);
            }
            return ret;
        }
        /// <summary>
        /// Each non-empty line is read as name.version and split at its first dot, so APP.1.2 gives
        /// Name APP and Version 1.2. A line with no dot makes Substring throw
        /// ArgumentOutOfRangeException and ends the whole list.
        /// </summary>
        public List<ApplicationInfo> DbCSGetSchemaList()
        {
            List<ApplicationInfo> schemaList = new List<ApplicationInfo>();
            string schemaNames = _dac.DbCSGetSchemaList();
            string[] schemaArray = schemaNames.Split('\n');
            int dotIndex = -1;
            foreach (string schema in schemaArray)
            {
                if (!string.Empty.Equals(schema))
                {
                    dotIndex = schema.IndexOf(".");
                    ApplicationInfo info = new ApplicationInfo();
                    info.Name = schema.Substring(0, dotIndex);
                    info.Version = schema.Substring(dotIndex + 1);
                    schemaList.Add(info);
                }
            }
            return schemaList;
        }
        public void AddApplication(string envName, string appName)
        {

            _dac.AddApplication(envName, appName);

        }


        /// <summary>
        /// Case-insensitive counterpart of the exact match in GetEnvironmentByName; it compares
        /// upper-cased strings, and a null name throws NullReferenceException.
        /// </summary>
        public bool CheckEnvironmentExisted(string name)
        {
            bool retVal = false;
            List<string> envNames = GetEnvironmentNames();

            foreach (string localName in envNames)
            {
                if (name.ToUpper() == localName.ToUpper())
                {
                    retVal = true;
                    break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Deletes through the data layer and then drops only the description cache entry. Cached
        /// versions keyed with this environment remain, and the method returns true whenever the
        /// data-layer call does not throw.
        /// </summary>
        public bool DeleteEnvironment(string envName)
        {
            bool returnResult = true;
            _dac.DbCSDeleteEnvironment(envName);
            if (m_EnvDescription != null)
            {
                m_EnvDescription.Remove(envName);
            }
            return returnResult;
        }

        /// <summary>
        /// Adds the target environment first, so if AddEnvironment throws, no schema is set. Each
        /// source application is then bound to the new environment with the Version its
        /// ApplicationInfo holds, so versions must be filled beforehand, since
        /// GetEnvironmentInfoList leaves them empty.
        /// </summary>
        public void CopyEnvironment(EnvironmentInfo sourceEnv, EnvironmentInfo envInfo)
        {
            AddEnvironment(envInfo.Name, envInfo.Description);
            foreach (ApplicationInfo appInfo in sourceEnv.Applications)
            {
                SyriRia.DbLoginIf.SetApplicationSchema(envInfo.Name, appInfo.Name, appInfo.Version);
            }
        }

        #endregion
        #region Application Related Methods
        /// <summary>
        /// Failures from the data layer are passed to ExceptionHelper under the BusinessLogic
        /// category and then rethrown to the caller.
        /// </summary>
        public void ImportApplicationSchema(string applicationName, string version, string schema )
        {
            try
            {
                _dac.ImportApplicationSchema(applicationName, version, schema);
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "BusinessLogic");
                throw ex;
            }
        }
        /// <summary>
        /// Removes the envName_appName cache entry after the delete so that a later FromCache call
        /// fetches afresh. Returns true whenever the delete does not throw.
        /// </summary>
        public bool DeleteApplication(string envName, string appName)
        {
            _dac.DbCSDeleteApplication(envName, appName);
            if (m_AppVersion != null)
            {
                string appKey = envName + "_" + appName;
                m_AppVersion.Remove(appKey);
            }
            return true;
        }


        public void DbCSSetAppParamStringValue(string envName, string appName,
            string paramName, string paramValue)
        {
            _dac.DbCSSetAppParamStringValue(envName, appName, paramName, paramValue);
        }

        /// <summary>
        /// Wraps each option in an element named by its key, inside an element named by the
        /// application; for example, APP with MODE=X gives
        /// &lt;APP&gt;&lt;MODE&gt;X&lt;/MODE&gt;&lt;/APP&gt;. Keys and values are inserted as
        /// given, and with no options nothing is saved.
        /// </summary>
        public void AddApplicationIntoEnvironment(string targerUser, string targetEnv, string applicationToAdd, Dictionary<string, string> options)
        {
            string xmlContent = string.Empty;
            StringBuilder sb = new StringBuilder();
            foreach (string key in options.Keys)
            {
                string value = options[key];
                sb.Append(string.Format("<{0}>{1}</{0}>", key,value));
            }
            if(!string.IsNullOrEmpty(sb.ToString()))
            {
                xmlContent = string.Format("<{0}>{1}</{0}>",applicationToAdd,sb.ToString());
                new UserDAC().SetUserAppSettingsXML(targerUser,targetEnv,applicationToAdd,xmlContent);

            }
        }

        /// <summary>
        /// Fetches the XSD text for the application and version, compiles it with external
        /// resolution turned off, and returns the name of the first global element with a non-empty
        /// name. An empty schema returns empty, and a schema that fails to parse or compile throws,
        /// because no validation handler is supplied.
        /// </summary>
        public string GetApplicationNameFromSchema(string appName, string version)
        {
            string applicationName = string.Empty;
            //Get application schema by app named version
            string schema=_dac.GetApplicationSchema(appName, version);
            if (string.IsNullOrEmpty(schema))
            {
                return string.Empty;
            }
            using (StringReader sr = new StringReader(schema))
            {
                XmlTextReader rd = new XmlTextReader(sr);
                rd.XmlResolver = null;
                XmlSchema xmlSchema = XmlSchema.Read(rd, null);
                xmlSchema.Compile(null);
                if (xmlSchema.IsCompiled)
                {
                    foreach (XmlSchemaElement el in xmlSchema.Elements.Values)
                    {
                        applicationName = el.Name;
                        if (applicationName != string.Empty)
                        {
                            break;
                        }
                    }
                }
            }
            return applicationName;
        }

        /// <summary>
        /// Scans each global element that has a complex type and passes every direct child element
        /// named USERDATA to TraceUserDataField, which appends to the shared Fields list.
        /// </summary>
        public Fields GetFieldsFromSchema(XmlSchema applicationSchema, string dataName)
        {
            Fields fields = new Fields();
            foreach (XmlSchemaElement oLElemet in applicationSchema.Elements.Values)
            {
                XmlSchemaComplexType oLChType = oLElemet.ElementType as XmlSchemaComplexType;
                if (oLChType != null)
                {
                    // A complex type whose content is not an xs:sequence, for example xs:all or
                    // empty content, fails this cast with InvalidCastException.
                    XmlSchemaSequence oLSeq = (XmlSchemaSequence)oLChType.ContentTypeParticle;
                    FieldInfo fieldInfo = new FieldInfo();
                    foreach (XmlSchemaObject item in oLSeq.Items)
                    {
                        XmlSchemaParticle oLParticle = (XmlSchemaParticle)item;
                        if (oLParticle is XmlSchemaElement)
                        {
                            XmlSchemaElement element = oLParticle as XmlSchemaElement;
                            if (element.Name == "USERDATA")
                            {
                                TraceUserDataField(element, ref fields);
                            }
                        }
                    }
                }
            }
            return fields;
        }

        /// <summary>
        /// Only an anonymous USERDATA type (Name null) is read, and each child element becomes a
        /// FieldInfo named by its local name. Every item of the sequence must be an element, since
        /// a choice or a nested sequence fails the cast.
        /// </summary>
        private void TraceUserDataField(XmlSchemaElement elem, ref Fields fields)
        {
            XmlSchemaType stype = elem.ElementSchemaType;

            if (stype != null && stype.Name == null)
            {
                XmlSchemaComplexType scp = stype as XmlSchemaComplexType;
                XmlSchemaSequence seq = scp.ContentTypeParticle as XmlSchemaSequence;
                foreach (XmlSchemaObject obj in seq.Items)
                {
                    XmlSchemaElement sub = (XmlSchemaElement)obj;
                    FieldInfo field = new FieldInfo();
                    field.FieldName = sub.QualifiedName.Name;
                    // TypeName is set only for complex-typed children, resolved to a built-in
                    // primitive by GetBaseType; children with a simple type keep whatever default
                    // TypeName FieldInfo has.
                    if (!(sub.ElementSchemaType is XmlSchemaSimpleType) && sub.ElementSchemaType is XmlSchemaComplexType)
                    {
                        XmlSchemaComplexType type = sub.ElementSchemaType as XmlSchemaComplexType;
                        XmlSchemaContentModel model = type.ContentModel;
                        XmlSchemaDatatype basetype = GetBaseType(type);
                        field.TypeName = basetype.TypeCode.ToString();
                    }
                    fields.Add(field);
                }
            }
        }

        /// <summary>
        /// Climbs the base-type chain and stops at the type whose own base is anyAtomicType, which
        /// is the primitive. For simple content extending xs:int the chain int, long, integer,
        /// decimal stops at decimal, so TypeName becomes Decimal.
        /// </summary>
        private XmlSchemaDatatype GetBaseType(XmlSchemaComplexType ctc)
        {
            XmlSchemaType stc = ctc.BaseXmlSchemaType;
            while (stc.BaseXmlSchemaType.TypeCode != XmlTypeCode.AnyAtomicType)
            {
                stc = stc.BaseXmlSchemaType;
            }
            return stc.Datatype;
        }
        /// <summary>
        /// Maps every USERDATA field name to an empty string, then overwrites entries from the
        /// schema's DefaultValues/USERDATA annotation. For example, fields A and B with default
        /// &lt;A&gt;1&lt;/A&gt; give A=1 and B empty. Any parse, compile or walk error is caught
        /// and yields an empty dictionary, dropping partial results.
        /// </summary>
        public Dictionary<string, string> GetApplicationOptionsFromSchema(string appName, string version)
        {
            Dictionary<string, string> ret = new Dictionary<string, string>();
            
            string schema = _dac.GetApplicationSchema(appName, version);
            string applicationName = string.Empty;
            if (string.IsNullOrEmpty(schema))
            {
                return ret;
            }
            try
            {
                using (StringReader sr = new StringReader(schema))
                {
                    XmlTextReader rd = new XmlTextReader(sr);
                    rd.XmlResolver = null;
                    XmlSchema xmlSchema = XmlSchema.Read(rd, null);
                    xmlSchema.Compile(null);
                    if (xmlSchema.IsCompiled)
                    {
                        Fields fields = GetFieldsFromSchema(xmlSchema, "USERDATA");
                        foreach (FieldInfo fieldInfo in fields)
                        {
                            ret[fieldInfo.FieldName] = string.Empty;
                        }
                        foreach (XmlSchemaElement el in xmlSchema.Elements.Values)
                        {
                            applicationName = el.Name;
                            if (applicationName != string.Empty)
                            {
                                break;
                            }
                        }
                        //get lately option setting
                        foreach (XmlSchemaObject item in xmlSchema.Items)
                        {
                            // Only top-level annotations are read, and only their first item,
                            // which must be an appinfo block for its markup to be scanned.
                            if (item is XmlSchemaAnnotation)
                            {
                                XmlSchemaAnnotation annotation = item as XmlSchemaAnnotation;
                                if (annotation.Items[0] is XmlSchemaAppInfo)
                                {
                                    XmlSchemaAppInfo info = annotation.Items[0] as XmlSchemaAppInfo;

                                    XmlNode[] markups = info.Markup;
                                    foreach (XmlNode node in markups)
                                    {
                                        // A DefaultValues node without a USERDATA child ends the
                                        // scan of this appinfo's markup. Option names from the
                                        // defaults that are not schema fields are still added.
                                        if (node != null && node.Name == "DefaultValues")
                                        {
                                            XmlNode userDataNode = node.SelectSingleNode("USERDATA");
                                            if (userDataNode == null)
                                            {
                                                break;
                                            }
                                            foreach (XmlNode optionNode in userDataNode.ChildNodes)
                                            {
                                                ret[optionNode.Name] = optionNode.InnerText;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
                ret = new Dictionary<string, string>();
            }
            return ret;

        }

        /// <summary>
        /// Collects, across the selected users, each application in their environmentExisting entry
        /// whose name and version both match an application of targetEnvironment, and adds a copy
        /// each time. The same application held by two users appears twice. If targetEnvironment is
        /// absent or a user lacks environmentExisting, a null is dereferenced.
        /// </summary>
        public ApplicationInfoList GetApplicationsWithMasterContraints(string environmentExisting, string targetEnvironment, List<UserDataInfo> selectedUsers)
        {
            ApplicationInfoList retLst = new ApplicationInfoList();
            ApplicationInfoList masterApps = GetEnvironment(targetEnvironment).Applications;
            foreach (UserDataInfo userInfo in selectedUsers)
            {
                EnvironmentInfo userEnv = userInfo.Environments[environmentExisting];
                foreach (ApplicationInfo app in userEnv.Applications)
                {
                    // Master versions come from GetEnvironment, which reads them through the
                    // version cache, so the match compares against cached SchemaVersion text.
                    if (masterApps.Exists(delegate(ApplicationInfo obj) { return obj.Name == app.Name && obj.Version == app.Version; }))
                    {
                        ApplicationInfo remainApp = new ApplicationInfo();
                        remainApp = app.Copy();
                        retLst.Add(remainApp);
                    }
                }
            }
            return retLst;
        }

        /// <summary>
        /// Same filter applied to an explicit list: keeps copies of the copyApps entries whose name
        /// and version exist in targetEnvironment, in their original order.
        /// </summary>
        public ApplicationInfoList GetApplicationsWithMasterContraints(string targetEnvironment, ApplicationInfoList copyApps)
        {
            ApplicationInfoList retLst = new ApplicationInfoList();
            ApplicationInfoList masterApps = GetEnvironment(targetEnvironment).Applications;
            foreach (ApplicationInfo app in copyApps)
            {

                if (masterApps.Exists(delegate(ApplicationInfo obj) { return obj.Name == app.Name && obj.Version == app.Version; }))
                {
                    ApplicationInfo remainApp = new ApplicationInfo();
                    remainApp = app.Copy();
                    retLst.Add(remainApp);
                }

            }
            return retLst;
        }
        /// <summary>
        /// Looks the user up through UserBC and returns that user's application list for
        /// targetEnvName only when exactly one user entry is built. Otherwise, or when the user has
        /// no such environment, an empty list is returned. The returned list is the user entry's
        /// own object. Exceptions are logged through ExceptionHelper and rethrown.
        /// </summary>
        public ApplicationInfoList GetApplicationsByUserAndEnvName(string userName, string targetEnvName)
        {
            ApplicationInfoList tmpApps = new ApplicationInfoList();
            UserDataInfo user = new UserDataInfo();
            XmlNodeList selectedList = null;
            try
            {
                selectedList = new UserBC().GetUserXmlNodeByName(new List<string>() { userName });
                if (selectedList != null)
                {
                    UserDataInfoList localUserList = new UserBC().GetFullUserDataFromNodes(selectedList);
                    if(localUserList!=null && localUserList.Count==1)
                    {
                        user = localUserList[0];
                        if(user.Environments[targetEnvName]!=null)
                        {
                            tmpApps = user.Environments[targetEnvName].Applications;
                        }
                    }


                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "BusinessLogic");
                throw ex;
            }
            return tmpApps;

        }

        /// <summary>
        /// True when any element anywhere in the users XML has the environment's name as its tag,
        /// at any depth.
        /// </summary>
        public bool CheckEnvironmentInUsed(string envName)
        {
            string user = new UserDAC().DbCSGetUsersXML();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(user);
            XmlNodeList nodes = doc.GetElementsByTagName(envName);
            if (nodes.Count > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Narrower than CheckEnvironmentInUsed: appName must be a direct child of an element named
        /// envName. Both names go into the XPath text, so they must be valid XML names.
        /// </summary>
        public bool CheckApplicationInUsed(string envName, string appName)
        {
            string user = new UserDAC().DbCSGetUsersXML();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(user);
            XmlNodeList nodes = doc.SelectNodes(string.Format("//{0}/{1}", envName, appName));
            if (nodes != null && nodes.Count > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Matches by application name only; Version is not consulted. For each
        /// APPLICATIONS/&lt;name&gt; hit, the environment is the APPLICATIONS element's parent. Its
        /// description is read only when DESCRIPTION is that environment's first child node, and an
        /// environment listing the name twice is returned twice.
        /// </summary>
        public List<EnvironmentInfo> GetEnvironmentByApplicationInfo(ApplicationInfo appInfo)
        {
            List<EnvironmentInfo> ret = new List<EnvironmentInfo>();
            string xml = _dac.DbCSGetMasterEnvXML();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNodeList appNodeLst = doc.DocumentElement.SelectNodes("//*/APPLICATIONS/" + appInfo.Name);
            foreach (XmlNode appNode in appNodeLst)
            {
                XmlNode oLEnviNode=null;
                if (appNode.ParentNode != null && appNode.ParentNode.Name == "APPLICATIONS")
                {
                    oLEnviNode = appNode.ParentNode;
                    if (oLEnviNode.ParentNode != null)
                    {
                        string enviDesc=string.Empty;
                        string version = string.Empty;
                        EnvironmentInfo enviInfo = new EnvironmentInfo();
                        enviInfo.Name = oLEnviNode.ParentNode.Name;
                        if (oLEnviNode.ParentNode.FirstChild != null && oLEnviNode.ParentNode.FirstChild.Name == "DESCRIPTION")
                        {
                            enviInfo.Description = oLEnviNode.ParentNode.FirstChild.InnerText;
                        }
                        ret.Add(enviInfo);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Bypasses the cache, so every application costs an interop call. GetApplicationVersion
        /// rewrites the cache entry for each application that returns text, so this also refreshes
        /// the shared version cache.
        /// </summary>
        public void RefreshApplicationVersion(EnvironmentInfo envObj)
        {
            foreach (ApplicationInfo app in envObj.Applications)
            {
                app.Version = GetApplicationVersion(envObj.Name, app.Name);
            }

        }
        /// <summary>
        /// Cached variant: only applications missing from the version cache cost an interop call,
        /// which makes this the step that fills in versions left empty by GetEnvironmentInfoList.
        /// </summary>
        public void RefreshApplicationVersionNew(EnvironmentInfo envObj)
        {
            foreach (ApplicationInfo app in envObj.Applications)
            {
                app.Version = GetApplicationVersionFromCache(envObj.Name, app.Name);
            }
        }
        /// <summary>
        /// Takes the version from the file name and the application name from the schema's first
        /// named global element. schemaContent receives the raw file text, read separately.
        /// </summary>
        public ApplicationInfo ReadApplicationElement(string filePath, out string schemaContent)
        {
            ApplicationInfo appInfo = new ApplicationInfo();
            string appVersion = string.Empty;
            int dotIndex = -1;
            string[] nameParts = new string[2];
            FileInfo oLFileInfo = new FileInfo(filePath);
            // Splits at the first '.' or '_' into at most two parts, so APP_1.0.xsd gives APP and
            // 1.0.xsd, and the last dot then cuts out 1.0. A name with neither separator leaves
            // one part, and indexing nameParts[1] throws.
            nameParts = oLFileInfo.Name.Split(new char[] { '.', '_' }, 2);
            //the second value is like Tr456546.0.xsd,so remove the extension name .xsd,and get the version
            dotIndex = nameParts[1].LastIndexOf('.');
            appVersion = nameParts[1].Substring(0, dotIndex);
            using (StreamReader sr = new StreamReader(filePath))
            {
                schemaContent = sr.ReadToEnd();
                sr.Close();
            }
            using (XmlTextReader rd = new XmlTextReader(filePath))
            {
                rd.XmlResolver = null;
                // The schema is parsed again from the file with external resolution off. A file
                // that is not a compilable XSD throws here, and if no element has a name,
                // appInfo.Name stays as ApplicationInfo left it.
                XmlSchema schema = XmlSchema.Read(rd, null);
                schema.Compile(null);
                if (schema.IsCompiled)
                {
                    foreach (XmlSchemaElement el in schema.Elements.Values)
                    {
                        if (el.Name != string.Empty)
                        {
                            appInfo.Name = el.Name;
                            break;
                        }
                    }
                }
                rd.Close();
            }
            appInfo.Version = appVersion;

            return appInfo;
        }


        #endregion
    }
}
