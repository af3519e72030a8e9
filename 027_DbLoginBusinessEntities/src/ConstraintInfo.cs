/*
 * Describes one constraint on a named field: its constraint type, field type, target type name,
 * and the allowed values that ConstraintInfoList.IsContainValue checks against.
 */
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class ConstraintInfo
    {
        public string FieldName { get; set; }
        public string TagName { get; set; }
        public string ConstraintType { get; set; }
        public string FieldType { get; set; }
        public string TargetTypeName { get; set; }
        public List<string> AvailableValues { get; set; }
    }
}
