/*
 * A named type that may point to a base type, which forms a chain of types.
 */
namespace DbLogin.BusinessEntities
{
    public class FieldType
    {
        public string TypeName { get; set; }
        public FieldType BaseType { get; set; }
    }
}
