using System;
using System.Runtime.Serialization;

namespace DbCapCommon
{
    /// <summary>
    /// One named set of permissions, as kept in DbCapPerms.xml (see AccessLevels) and handed to
    /// clients at logon. A new level grants nothing.
    /// </summary>
    [DataContract]
    public class AccessLevel
    {
        [DataMember(IsRequired = false)] public string Name { get; set; } = "";
        [DataMember(IsRequired = false)] public string Description { get; set; } = "";
        [DataMember(IsRequired = false)] public bool ReadOnlyAccess { get; set; }
        [DataMember(IsRequired = false)] public bool AcceptDocument { get; set; }
        [DataMember(IsRequired = false)] public bool AllowHiddenFields { get; set; }
        [DataMember(IsRequired = false)] public bool ChangeDBCState { get; set; }
        [DataMember(IsRequired = false)] public bool DeleteDocument { get; set; }
        [DataMember(IsRequired = false)] public bool OnHoldDocument { get; set; }
        [DataMember(IsRequired = false)] public bool ReinstateDocument { get; set; }
        [DataMember(IsRequired = false)] public bool ReprocessDocument { get; set; }
        [DataMember(IsRequired = false)] public bool ViewAllDBCStates { get; set; }
        [DataMember(IsRequired = false)] public bool TemplateManager { get; set; }
        [DataMember(IsRequired = false)] public bool ModifyHeaderData { get; set; }
        [DataMember(IsRequired = false)] public bool ModifyLineData { get; set; }
        [DataMember(IsRequired = false)] public bool AddLines { get; set; }
        [DataMember(IsRequired = false)] public bool ReorderLines { get; set; }
        [DataMember(IsRequired = false)] public bool ExtractLines { get; set; }
        [DataMember(IsRequired = false)] public bool DeleteLines { get; set; }
        [DataMember(IsRequired = false)] public bool ModifyTemplateExtraction { get; set; }
        [DataMember(IsRequired = false)] public bool DocumentLockMaintenance { get; set; }
        [DataMember(IsRequired = false)] public bool AdministrationAccess { get; set; }

        /// <summary>
        /// The five built-in levels, used when a DbLogin user's level names none in the file:
        /// 1 view only, 2 input (data entry and accept), 3 basic (plus hold, reinstate, delete),
        /// 4 primary (plus reprocess, states, template extraction), 5 everything.
        /// </summary>
        private void ApplyLevel(int level)
        {
            ReadOnlyAccess = level < 2;
            ModifyHeaderData = ModifyLineData = AddLines = ReorderLines = ExtractLines = DeleteLines = AcceptDocument = level >= 2;
            OnHoldDocument = ReinstateDocument = DeleteDocument = level >= 3;
            ReprocessDocument = ChangeDBCState = ViewAllDBCStates = ModifyTemplateExtraction = level >= 4;
            AllowHiddenFields = TemplateManager = DocumentLockMaintenance = AdministrationAccess = level >= 5;
        }

        public void ApplyLevel1() { ApplyLevel(1); }
        public void ApplyLevel2() { ApplyLevel(2); }
        public void ApplyLevel3() { ApplyLevel(3); }
        public void ApplyLevel4() { ApplyLevel(4); }
        public void ApplyLevel5() { ApplyLevel(5); }
        public void ApplyFullControl() { ApplyLevel(5); }
    }

    /// <summary>
    /// Document status a server reports after export or delete: 0 none, 1 warning, otherwise error.
    /// </summary>
    public enum eDocumentStatusType
    {
        DOCUMENT_STATUS_WARNING = 1,
        DOCUMENT_STATUS_ERROR = 2
    }

    /// <summary>
    /// Outcome of an accept, numbered as Document.Accept rates it (1 validation error, 2 reject,
    /// 3 warning, 4 error, 5 accepted).
    /// </summary>
    public enum eDocumentAcceptType
    {
        DOCUMENT_ACCEPT_TYPE_CORRECT = 5
    }
}
