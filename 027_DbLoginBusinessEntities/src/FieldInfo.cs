/*
 * A field with a name, a type name, values and constraints; the constructor starts both
 * collections empty, so callers can add to them without null checks.
 */
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class FieldInfo
    {
        public FieldInfo()
        {
            FieldValues = new List<string>();
			Constraints = new ConstraintInfoList(); 

        }
        public string FieldName { get; set; }
        public string TypeName { get; set; }
        public List<string> FieldValues { get; set; }
        public ConstraintInfoList Constraints { get; set; }
    }
}
