/*
 * A list of ApplicationInfo addressed by application name, using case-insensitive comparison.
 * Deletion is soft: Delete only sets IsDeleted, and TrimDeleted returns a new list holding the
 * same non-deleted instances. Copy creates new ApplicationInfo objects, but they share Options
 * dictionaries with the originals. The existence checks match the name case-insensitively and the
 * version exactly.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class ApplicationInfoList:List<ApplicationInfo>
    {
        /// <summary>
        /// Creates an entry with only Name set; the inner Add call resolves to
        /// List.Add(ApplicationInfo), not back to this overload.
        /// </summary>
        public void Add(string appName)
        {
            ApplicationInfo appInfo = new ApplicationInfo();
            appInfo.Name = appName;
            this.Add(appInfo);
        }

        public void Delete(string name)
        {
            ApplicationInfo app = null;
            // An unknown name yields null from the indexer, so Delete then does nothing.
            app = this[name];
            if (app != null)
                app.IsDeleted = true;
        }

        public ApplicationInfoList TrimDeleted()
        {
            ApplicationInfoList list = new ApplicationInfoList();

            foreach (ApplicationInfo appInfo in this)
            {
                if (!appInfo.IsDeleted)
                {
                    list.Add(appInfo);
                }
            }

            return list;
        }

        /// <summary>
        /// The getter returns the first entry whose upper-cased name equals appName upper-cased, or
        /// null. A null appName, or a null Name on any entry checked, throws
        /// NullReferenceException.
        /// </summary>
        public ApplicationInfo this[string appName]
        {
            get
            {
                ApplicationInfo retVal = null;
                foreach (ApplicationInfo appInfo in this)
                {
                    if (appInfo.Name.ToUpper().Equals(appName.ToUpper()))
                    {
                        retVal = appInfo;
                        break;
                    }
                }

                return retVal;
            }
            set
            {
                // When no entry matches, index ends equal to Count, and the int indexer then
                // throws ArgumentOutOfRangeException. On an empty list the Count check skips the
                // assignment altogether.
                int index=0;
                foreach (ApplicationInfo appInfo in this)
                {
                    if (appName.ToUpper().Equals(appInfo.Name.ToUpper()))
                        break;
                    index ++;
                }
                if(this.Count > 0)
                    this[index] = value;
            }
        }
        /// <summary>
        /// Joins the names with commas, so ["A","B"] gives "A,B" and an empty list gives "".
        /// </summary>
        public override string ToString()
        {
            string retVal = string.Empty;

            if (Count >= 1)
                retVal=this[0].Name;

            for (int index=1; index < Count; index++)
            {
                retVal=retVal + "," +this[index].Name;
            }
            return retVal;
        }

        public ApplicationInfoList Copy()
        {
            ApplicationInfoList listCopy = new ApplicationInfoList();
            ApplicationInfo tempCopy;

            foreach (ApplicationInfo item in this)
            {
                tempCopy = new ApplicationInfo();
                tempCopy.Name = item.Name;
                tempCopy.Version = item.Version;
                // The Options reference is shared, not cloned, so editing the copy's dictionary
                // also changes the original's; the change flags stay at their false defaults.
                tempCopy.Options = item.Options;
                listCopy.Add(tempCopy);
            }

            return listCopy;
        }

        public bool IsExistedWithDeleted(ApplicationInfo obj)
        {
            // Matches only entries that are not deleted and whose name (ignoring case) and version
            // both equal obj's.
            return this.Exists(app => app.Name.ToLower() == obj.Name.ToLower() && app.Version == obj.Version && !app.IsDeleted);
        }

        public bool IsExisted(ApplicationInfo obj)
        {
            return this.Exists(app => app.Name.ToLower() == obj.Name.ToLower() && app.Version == obj.Version);
        }
    }
}
