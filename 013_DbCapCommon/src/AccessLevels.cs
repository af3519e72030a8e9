/*
 * Keeps a list of named access levels, each a set of boolean permissions, and stores it in the
 * file DbCapPerms.xml in the folder of the running assembly. LoadXML clears the list and rebuilds
 * it from that file, SaveXML writes the current list back to the same path, and FindAccLevel looks
 * up one entry by name. The three methods share the one list, so lookups see whatever the last
 * load, save or AccList assignment left in it. Element names must match between LoadXML and
 * SaveXML for a saved file to read back the same.
 */
using System;
using System.IO;
using System.Xml;
using System.Reflection;
using System.Collections.Generic;

namespace DbCapCommon
{
    public class AccessLevels
    {
        /// <summary>
        /// The single list that the load, save and lookup methods share; assigning AccList swaps
        /// the instance, so a later LoadXML clears the list object the caller passed in, not a copy
        /// of it.
        /// </summary>
        private List<AccessLevel> m_list = new List<AccessLevel>();

        //Property Get/Set
        public List<AccessLevel> AccList
        {
            //Returns the list
            get { return m_list; }

            //Sets the list
            set { m_list = value; }
        }

        /// <summary>
        /// Returns the first level whose Name matches ignoring case, so where names repeat only the
        /// earliest one in list order can be found.
        /// </summary>
        public AccessLevel FindAccLevel(string name)
        {
            for (int i = 0; i < m_list.Count; i++)
            {
                // Both sides are upper-cased before comparing, so "admin" matches an entry named
                // "Admin".
                if (m_list[i].Name.ToUpper() == name.ToUpper()) return m_list[i];
            }

            // No match gives null, and callers must check for it before reading any permission.
            return (null);
        }

        /// <summary>
        /// Returns false with strerrmsg set only when the file cannot be opened or parsed; on
        /// success strerrmsg is left as the caller passed it.
        /// </summary>
        public bool LoadXML(ref string strerrmsg)
        {            
            // Holds each parsed flag in turn; a property is assigned only when its text parses, so
            // text such as "yes" leaves that property as a new AccessLevel has it.
            bool bval = false;            
            XmlNode node;                
            string strfname = string.Empty;

            //Get the executing assembly in the folder.
            string strfolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location); 

            //Append the trailing slash if required. Check to see if we are running from a shared drive. XML saving will make the path unc.
            Globals.AppendTrailingDirSeparators(ref strfolder);

            //Refresh the list
            m_list.Clear();

            //Set the file name and path
            strfname = strfolder + "DbCapPerms.xml";
            
            //Open the permissions file
            XmlDocument xmldoc = new XmlDocument();
            try
            {
                // The list has already been cleared here, so when loading fails the object ends up
                // with no levels at all.
                xmldoc.Load(strfname);
            }
            catch (Exception ex)
            {
                // The full exception goes to the server log while the caller gets only the short
                // message below.
                Globals.LogServerEvent(ex.ToString(), false, 1);
                strerrmsg = "Failed to read access level levels.";
                return (false);
            }
            
            // An absolute path to the root element gives at most one node, because an XML document
            // has a single root; a file with another root name yields an empty list and still
            // returns true.
            XmlNodeList xmlnl_list = xmldoc.SelectNodes("/DbCapturePermissions");
            foreach (XmlNode xn in xmlnl_list)
            {
                // Every child node of the root becomes one entry, in document order, and its
                // element name is not checked.
                foreach (XmlNode rn in xn.ChildNodes)
                {
                    // Each entry starts fresh, so a missing child element leaves that property
                    // unset rather than copying a value from the previous entry.
                    AccessLevel access = new AccessLevel();

                    node = rn.SelectSingleNode("Name");
                    // Name is taken as raw text with no trimming, and FindAccLevel compares
                    // against exactly this text.
                    if (node != null) if (node.InnerText != null) access.Name = node.InnerText;

                    node = rn.SelectSingleNode("Description");
                    if (node != null) if (node.InnerText != null) access.Description = node.InnerText;

                    node = rn.SelectSingleNode("AcceptDocument");
                    // bool.TryParse accepts "True" or "false" in any case, so
                    // <AcceptDocument>true</AcceptDocument> sets AcceptDocument to true.
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.AcceptDocument = bval;

                    node = rn.SelectSingleNode("AllowHiddenFields");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.AllowHiddenFields = bval;

                    node = rn.SelectSingleNode("ChangeDBCState");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ChangeDBCState = bval;

                    node = rn.SelectSingleNode("DeleteDocument");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.DeleteDocument = bval;

                    node = rn.SelectSingleNode("OnHoldDocument");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.OnHoldDocument = bval;

                    node = rn.SelectSingleNode("ReinstateDocument");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ReinstateDocument = bval;

                    node = rn.SelectSingleNode("ReprocessDocument");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ReprocessDocument = bval;

                    node = rn.SelectSingleNode("ViewAllDBCStates");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ViewAllDBCStates = bval;

                    node = rn.SelectSingleNode("ReadOnly");
                    // The element is named ReadOnly but fills ReadOnlyAccess; SaveXML writes the
                    // same element name, and the two must be changed together.
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ReadOnlyAccess = bval;

                    node = rn.SelectSingleNode("TemplateManager");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.TemplateManager = bval;

                    node = rn.SelectSingleNode("ModifyHeaderData");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ModifyHeaderData = bval;

                    node = rn.SelectSingleNode("ModifyLineData");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ModifyLineData = bval;

                    node = rn.SelectSingleNode("AddLines");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.AddLines = bval;

                    node = rn.SelectSingleNode("ReorderLines");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ReorderLines = bval;

                    node = rn.SelectSingleNode("ExtractLines");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ExtractLines = bval;

                    node = rn.SelectSingleNode("DeleteLines");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.DeleteLines = bval;

                    node = rn.SelectSingleNode("ModifyTemplateExtraction");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.ModifyTemplateExtraction = bval;

                    node = rn.SelectSingleNode("DocumentLockMaintenance");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.DocumentLockMaintenance = bval;

                    node = rn.SelectSingleNode("AdministrationAccess");
                    if (node != null) if (node.InnerText != null) if (bool.TryParse(node.InnerText, out bval)) access.AdministrationAccess = bval;

                    // The entry is added even when Name or any flag is absent.
                    m_list.Add(access);
                }
            }
            // True also covers a file with no levels, which leaves the list empty.
            return (true);
        }

        /// <summary>
        /// Writes the whole list to the same path that LoadXML reads, replacing any file already
        /// there; returns false and sets strerrmsg if the folder cannot be created or the file
        /// cannot be written.
        /// </summary>
        public bool SaveXML(ref string strerrmsg)
        {
            string strfname = string.Empty;

            //Get the executing assembly in the folder.
            string strfolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location); 

            //Append the trailing slash if required. Check to see if we are running from a shared drive. XML saving will make the path unc.
            Globals.AppendTrailingDirSeparators(ref strfolder);

            //Create the app dir if it does not exist
            if (!Directory.Exists(strfolder)) 
            {
                try
                {
                    Directory.CreateDirectory(strfolder);
                }
                catch (System.Exception ex)
                {
                    Globals.LogServerEvent(ex.ToString(), false, 1);
                    // Two log entries are written, first the exception text and then a short
                    // summary, before the caller gets its message.
                    Globals.LogServerEvent("Failed to create application data folder", true, 1);
                    strerrmsg = "Failed to write access levels";
                    return false;
                }
            }

            //Get the permissions filename and path
            strfname = strfolder + "DbCapPerms.xml";

            XmlDocument xmldoc = new XmlDocument();
            // The declaration goes in before the root so the saved file starts with an XML header
            // naming UTF-8.
            XmlNode node = xmldoc.CreateXmlDeclaration("1.0", "UTF-8", null);
            xmldoc.AppendChild(node);

            // This root name must match the path that LoadXML selects, or a saved file reads back
            // empty.
            XmlNode rootNode = xmldoc.CreateElement("DbCapturePermissions");
            xmldoc.AppendChild(rootNode);

            node = null;
            XmlNode permNode;

            foreach (AccessLevel pm in m_list)
            {
                // Each level becomes its own AccessLevel element under the root, in list order, so
                // reloading keeps the same order.
                permNode = xmldoc.CreateElement("AccessLevel");
                rootNode.AppendChild(permNode);
            
                node = xmldoc.CreateElement("Name");
                // Name is written as is; a name that differs from another only in case is saved as
                // a separate level.
                node.InnerText = pm.Name;
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("Description");
                node.InnerText = pm.Description;
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("AcceptDocument");
                // bool.ToString gives "True" or "False", which the TryParse in LoadXML reads back,
                // so each flag survives a save and reload.
                node.InnerText = pm.AcceptDocument.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("AllowHiddenFields");
                node.InnerText = pm.AllowHiddenFields.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ChangeDBCState");
                node.InnerText = pm.ChangeDBCState.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("DeleteDocument");
                node.InnerText = pm.DeleteDocument.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("OnHoldDocument");
                node.InnerText = pm.OnHoldDocument.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ReinstateDocument");
                node.InnerText = pm.ReinstateDocument.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ReprocessDocument");
                node.InnerText = pm.ReprocessDocument.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ViewAllDBCStates");
                node.InnerText = pm.ViewAllDBCStates.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ReadOnly");
                // Written as ReadOnly to match the element that LoadXML looks for.
                node.InnerText = pm.ReadOnlyAccess.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("TemplateManager");
                node.InnerText = pm.TemplateManager.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ModifyHeaderData");
                node.InnerText = pm.ModifyHeaderData.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ModifyLineData");
                node.InnerText = pm.ModifyLineData.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("AddLines");
                node.InnerText = pm.AddLines.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ReorderLines");
                node.InnerText = pm.ReorderLines.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ExtractLines");
                node.InnerText = pm.ExtractLines.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("DeleteLines");
                node.InnerText = pm.DeleteLines.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("ModifyTemplateExtraction");
                node.InnerText = pm.ModifyTemplateExtraction.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("DocumentLockMaintenance");
                node.InnerText = pm.DocumentLockMaintenance.ToString();
                permNode.AppendChild(node);

                node = xmldoc.CreateElement("AdministrationAccess");
                node.InnerText = pm.AdministrationAccess.ToString();
                permNode.AppendChild(node);
            }

            //Save the XML file
            try
            {
                // Nothing is written to disk before this call, so a failure in building the
                // document leaves any existing file as it was.
                xmldoc.Save(strfname);
            }
            catch (Exception ex)
            {
                Globals.LogServerEvent(ex.ToString(), false, 1);
                strerrmsg = "Failed to write access level levels.";
                return (false);
            }
            // True means the whole file was saved.
            return (true);
        }
    }
}
