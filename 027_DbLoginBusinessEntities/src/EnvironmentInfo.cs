/*
 * Describes an environment with a UID, a name, a description and an application list that starts
 * empty. Create returns a fresh environment with only Name and Description set and cleared flags.
 * Copy also carries the flags and copies each application through ApplicationInfo.Copy. Neither
 * method copies UID.
 */
namespace DbLogin.BusinessEntities
{
    public class EnvironmentInfo:EntityBase
    {

        public EnvironmentInfo()
        {
            Applications = new ApplicationInfoList();
        }
        public string UID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }

        public ApplicationInfoList Applications { get; set; }

        public  EnvironmentInfo Create()
        {
            return new EnvironmentInfo()
            {
                Name = this.Name,
                IsDeleted = false,
                IsNew = false,
                IsDirty = false,
                Description = this.Description
            };
        }
        public EnvironmentInfo Copy()
        {
            EnvironmentInfo retVal = new EnvironmentInfo();
            retVal.Name = this.Name;
            retVal.IsDeleted = this.IsDeleted;
            retVal.IsNew = this.IsNew;
            retVal.IsDirty = this.IsDirty;
            retVal.Description = this.Description;
            // Applications must not have been set to null here; if it is, reading Count throws.
            if (this.Applications.Count > 0)
            {
                ApplicationInfo appCopy;
                foreach(ApplicationInfo app in this.Applications)
                {
                    appCopy = app.Copy();
                    retVal.Applications.Add( appCopy);
                }
            }

            return retVal;
        }
       

    }
}
