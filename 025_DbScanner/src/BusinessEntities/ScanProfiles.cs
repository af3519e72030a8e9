using System;
using System.Collections.Generic;
using DbScanner.Helpers;

namespace DbScanner.BusinessEntities
{
    /// <summary>The scan profiles of a user or of the environment (serialized as XML).</summary>
    [Serializable]
    [System.Xml.Serialization.XmlRoot("ScanProfiles")]
    public class ScanProfiles : List<ScanProfile>
    {
        public int GetProfileIndex(string profileId)
        {
            return FindIndex(p => p.ProfileId == profileId);
        }

        public ScanProfile GetProfileById(string profileId)
        {
            return Find(p => p.ProfileId == profileId);
        }

        public ScanProfile GetProfileByName(string profileName)
        {
            return Find(p => p.ProfileName == profileName);
        }
    }

    /// <summary>A destination of a profile: a DbArchive document type or a DbCapture profile.</summary>
    [Serializable]
    public class DestinationTable
    {
        public string TableName { get; set; }
        public string DisplayName { get; set; }
        public List<DestinationField> Fields { get; set; }

        public DestinationTable()
        {
            TableName = DisplayName = "";
            Fields = new List<DestinationField>();
        }
    }

    /// <summary>A tag field of a destination with its entry rules and, per document, its value state.</summary>
    [Serializable]
    public class DestinationField
    {
        public string FieldName { get; set; }
        public string DisplayName { get; set; }
        public string DefaultValue { get; set; }
        public FieldInputType InputType { get; set; }
        public List<DropdownItem> ItemList { get; set; }
        public bool Hide { get; set; }
        public bool BatchHeader { get; set; }
        public bool DocumentHeader { get; set; }
        public bool DataPropagation { get; set; }
        public bool DisableOnViewScreen { get; set; }
        public bool PassedServerLookup { get; set; }
        public string FieldLogMsg { get; set; }
        public int FieldlStatus { get; set; }

        public DestinationField()
        {
            FieldName = DisplayName = DefaultValue = FieldLogMsg = "";
            ItemList = new List<DropdownItem>();
        }
    }

    /// <summary>One choice of a dropdown field.</summary>
    [Serializable]
    public class DropdownItem
    {
        public string Value { get; set; }
        public int Order { get; set; }
        public bool IsDefault { get; set; }
    }
}
