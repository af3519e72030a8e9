/*
 * Base class that gives entities three change-tracking flags, all false after construction.
 */
namespace DbLogin.BusinessEntities
{
    public class EntityBase
    {
        public EntityBase()
        {
            IsNew = false;
            IsDeleted = false;
            IsDirty = false;
        }
        public bool IsNew { get; set; }
        public bool IsDeleted { get; set; }
        public bool IsDirty { get; set; }
    }
}
