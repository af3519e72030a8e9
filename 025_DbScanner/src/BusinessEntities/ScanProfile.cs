/*
 * Plain data record for one scan profile. Every member is an auto-property with no logic, so
 * defaults, validation and the meaning of each flag are left to the code that fills and reads it.
 */
using System;
using System.Collections.Generic;
using DbScanner.Helpers;

namespace DbScanner.BusinessEntities
{
    /// <summary>
    /// Marked serializable so profiles can go through .NET serialization; any type added as a
    /// property must be serializable as well.
    /// </summary>
    [Serializable]
    public class ScanProfile
    {
        public string ProfileId { get; set; }
        public bool IsGlobal { get; set; }
        public string ProfileName { get; set; }
        public bool ToolbarOneClick { get; set; }
        public string DefaultScanSource { get; set; }
        public bool DuplexByDefault { get; set; }
        public bool DuplexSinglePage { get; set; }
        public ScanRotation Rotation { get; set; }
        public string LoadIniFile { get; set; }
        public bool LookForBarcode { get; set; }
        public bool DiscardBatchHeader { get; set; }
        public bool DiscardDocumentHeader { get; set; }
        public bool DetectUnknowBarcode { get; set; }
        public bool ReviewTagBeforeScan { get; set; }
        public bool PageCountChecking { get; set; }
        public bool ImageReviewRequired { get; set; }
        public bool OnePagePerDocument { get; set; }
        public TagValidationType TagValidation { get; set; }
        public bool AutoExport { get; set; }
        public bool SeparationBarcodeChange { get; set; }
        public DestinationType Destination { get; set; }
        public string SelectedTable { get; set; }
        /// <summary>
        /// Has no initializer, so it stays null until something assigns it.
        /// </summary>
        public List<DestinationTable> Tables { get; set; }
    }
}
