/*
 * Holds one profile field's settings as a WCF data contract, with a shallow copy and a flat string
 * form for admin clients of older and newer versions.
 */
using System;
using System.Runtime.Serialization;

namespace DbCapCommon
{
    /// <summary>
    /// One data field of a profile ([FieldN] section of a .dbcp file).
    /// </summary>
    [DataContract]
    public class Field
    {
        /// <summary>
        /// The defaults here, such as "" and -100, apply only to objects made with new;
        /// DataContractSerializer builds instances without running initializers, so a member absent
        /// from the message arrives as null or 0.
        /// </summary>
        [DataMember(IsRequired = false)] public string Name { get; set; } = "";
        [DataMember(IsRequired = false)] public string DisplayName { get; set; } = "";
        [DataMember(IsRequired = false)] public int DataType { get; set; }
        [DataMember(IsRequired = false)] public int DataLocation { get; set; }
        [DataMember(IsRequired = false)] public string DefaultValue { get; set; } = "";
        [DataMember(IsRequired = false)] public int Hidden { get; set; }
        [DataMember(IsRequired = false)] public int InternalValidateLevel { get; set; } = -100;
        [DataMember(IsRequired = false)] public string Candidate { get; set; } = "";
        [DataMember(IsRequired = false)] public string Pattern { get; set; } = "";
        [DataMember(IsRequired = false)] public int PatternAllowOverride { get; set; }
        [DataMember(IsRequired = false)] public int Patternmode { get; set; }
        [DataMember(IsRequired = false)] public string CaptionSearch { get; set; } = "";
        [DataMember(IsRequired = false)] public int Catagory { get; set; }

        /// <summary>
        /// MemberwiseClone copies each property value, and every one is a string or an int, so
        /// changing the copy never alters the original.
        /// </summary>
        public Field Copy()
        {
            return (Field)this.MemberwiseClone();
        }

        /// <summary>
        /// The strings admField.SetData reads: name, display name, location, type, hidden, then for
        /// clients from 105 pattern, pattern mode and pattern override.
        /// </summary>
        public string[] GetData(int clientversion)
        {
            // A client at version 104 gets the five-string form and 105 or later gets eight; the
            // pattern values follow Hidden, so the first five positions match in both.
            if (clientversion >= 105)
                return new string[] { Name, DisplayName, DataLocation.ToString(), DataType.ToString(), Hidden.ToString(), Pattern, Patternmode.ToString(), PatternAllowOverride.ToString() };
            return new string[] { Name, DisplayName, DataLocation.ToString(), DataType.ToString(), Hidden.ToString() };
        }
    }
}
