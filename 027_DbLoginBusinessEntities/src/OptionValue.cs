/*
 * An option name with a single value and also a list of values.
 */
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class OptionValue
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public List<string> Values { get; set; }
    }
    
}
