/*
 * A list of environments addressed by name, ignoring case, with soft deletion, trimming, a copy
 * and a name-existence check. The indexer's setter replaces a matching entry or appends the value.
 * Copy creates new environments with the name, description and copied applications, leaving the
 * flags and UID at their defaults.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class EnvironmentInfoList:List<EnvironmentInfo>
    {
        public EnvironmentInfoList()
        {
        }

        public EnvironmentInfoList TrimDeleted()
        {
            EnvironmentInfoList list = new EnvironmentInfoList();

            foreach (EnvironmentInfo envInfo in this)
            {
                if (!envInfo.IsDeleted)
                {
                    list.Add(envInfo);
                }
            }

            return list;
        }
        

        /// <summary>
        /// Returns the first environment whose name matches when both are upper-cased, or null if
        /// none does; deleted entries are still returned.
        /// </summary>
        public EnvironmentInfo this[string name]
        {
            get
            {
                EnvironmentInfo retVal = null;
                foreach (EnvironmentInfo envInfo in this)
                {
                    if (name.ToUpper().Equals(envInfo.Name.ToUpper()))
                    {
                        retVal = envInfo;
                        break;
                    }
                }

                return retVal;
            }
            // Acts as an upsert. A matching name replaces that slot, and otherwise the value is
            // appended, whatever its own Name is.
            set
            {
                int index = 0;
                bool isfound = false;

                foreach (EnvironmentInfo envInfo in this)
                {
                    if (name.ToUpper().Equals(envInfo.Name.ToUpper()))
                    {
                        isfound = true;
                        break;
                    }
                    index++;
                }

                if (isfound)
                {
                    this[index] = value;
                }
                else
                    this.Add(value);
            }
        }

        /// <summary>
        /// Joins the names with commas, for example "Dev,Test"; an empty list gives "".
        /// </summary>
        public override string ToString()
        {
            string retVal = string.Empty;

            if (Count >= 1)
                retVal = this[0].Name;

            for (int index = 1; index < Count; index++)
            {
                retVal = retVal + "," + this[index].Name;
            }
            return retVal;
        }

        /// <summary>
        /// A soft delete: the entry stays in the list with IsDeleted set until TrimDeleted is
        /// called, and an unknown name is ignored.
        /// </summary>
        public void Delete(string name)
        {
            EnvironmentInfo env = null;
            env = this[name];
            if (env != null)
                env.IsDeleted = true;
        }

        public EnvironmentInfoList Copy()
        {
            EnvironmentInfoList list = new EnvironmentInfoList();
            EnvironmentInfo temp;

            foreach (EnvironmentInfo env in this)
            {
                temp = new EnvironmentInfo();
                temp.Name = env.Name;
                temp.Description = env.Description;
                foreach (ApplicationInfo app in env.Applications)
                {
                    temp.Applications.Add(app.Copy());
                }
                list.Add(temp);
            }

            return list;
        }

        /// <summary>
        /// Unlike the indexer, this compares names case-sensitively and skips deleted entries, so
        /// with "Dev" in the list the indexer finds "dev" but this returns false.
        /// </summary>
        public bool isExistedEnvironmentName(string envName)
        {
            return this.Exists((env) => env.Name == envName && !env.IsDeleted);
        }
    }
}
