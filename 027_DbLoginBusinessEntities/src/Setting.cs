/*
 * One setting with a numeric UID, plus a name, a type name and a value, each held as a string.
 */
using System;

namespace DbLogin.BusinessEntities
{
    public class Setting
    {
        public uint UID { get; set; }
        public string Name { get; set; }
        public string Type { get; set; }
        public string Value { get; set; }
    }
}
