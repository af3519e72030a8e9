using System;

namespace RalneMex
{
    /// <summary>
    /// The server's static wrapper over the capture engine: each call hands its arguments to the
    /// engine object of the session (ClientInteractive.COMEngine).
    /// </summary>
    public static class EngineIf
    {
        /// <summary>Data validation state of a queue entry.</summary>
        public enum DataValidStatus { DVS_NONE = 0, DVS_VALID, DVS_WARNING, DVS_ERROR }

        /// <summary>Workflow state of a queue entry (deleted is -1).</summary>
        public enum DbcState { WAITING_TO_BEGIN_DATA_ENTRY = 0, TO_BE_CHECKED, EXPORTED, TO_BE_EXPORTED }

        private static DbCaptureVB.Engine E(object engine) { return (DbCaptureVB.Engine)engine; }

        public static string COMGetTableExtractData(object engine, int p1) { return E(engine).COMGetTableExtractData(p1); }
        public static void COMAddLineDataCondition(object engine, string p1, string p2, string p3) { E(engine).COMAddLineDataCondition(p1, p2, p3); }
        public static void COMAddLineDataEndCondition(object engine, string p1, string p2, string p3) { E(engine).COMAddLineDataEndCondition(p1, p2, p3); }
        public static void COMAddLineDataRptCondition(object engine, string p1, string p2, string p3) { E(engine).COMAddLineDataRptCondition(p1, p2, p3); }
        public static void COMAddLineDataRuleData(object engine, string p1, string p2, string p3) { E(engine).COMAddLineDataRuleData(p1, p2, p3); }
        public static void COMAddTagOptionItemData(object engine, int p1, string p2, string p3) { E(engine).COMAddTagOptionItemData(p1, p2, p3); }
        public static void COMAddTemplateDocEndMark(object engine, string p1, int p2, int p3) { E(engine).COMAddTemplateDocEndMark(p1, p2, p3); }
        public static void COMCreateDocDocEndMarks(object engine) { E(engine).COMCreateDocDocEndMarks(); }
        public static void COMCreateDocLinePseudoData(object engine) { E(engine).COMCreateDocLinePseudoData(); }
        public static void COMCreateDocPseudoData(object engine) { E(engine).COMCreateDocPseudoData(); }
        public static void COMCreateExtraction(object engine) { E(engine).COMCreateExtraction(); }
        public static void COMCreateLineData(object engine) { E(engine).COMCreateLineData(); }
        public static void COMCreateTableExtraction(object engine) { E(engine).COMCreateTableExtraction(); }
        public static void COMCreateTemplatePseudo(object engine) { E(engine).COMCreateTemplatePseudo(); }
        public static int COMGetCandidateDataInt(object engine, int p1, int p2, int p3) { return E(engine).COMGetCandidateDataInt(p1, p2, p3); }
        public static string COMGetCandidateDataString(object engine, int p1, int p2, int p3) { return E(engine).COMGetCandidateDataString(p1, p2, p3); }
        public static string COMGetCandidateGroupsDataString(object engine, int p1, int p2) { return E(engine).COMGetCandidateGroupsDataString(p1, p2); }
        public static void COMGetDbcStateData(object engine, int p1, int p2, ref int p3, ref string p4, ref string p5) { E(engine).COMGetDbcStateData(p1, p2, ref p3, ref p4, ref p5); }
        public static int COMGetDocDocEndMarkDataInt(object engine, int p1, int p2) { return E(engine).COMGetDocDocEndMarkDataInt(p1, p2); }
        public static string COMGetDocDocEndMarkDataString(object engine, int p1, int p2) { return E(engine).COMGetDocDocEndMarkDataString(p1, p2); }
        public static int COMGetDocLinePseuodoDataInt(object engine, int p1, int p2) { return E(engine).COMGetDocLinePseuodoDataInt(p1, p2); }
        public static string COMGetDocLinePseuodoDataString(object engine, int p1, int p2) { return E(engine).COMGetDocLinePseuodoDataString(p1, p2); }
        public static int COMGetDocPseuodoDataInt(object engine, int p1, int p2) { return E(engine).COMGetDocPseuodoDataInt(p1, p2); }
        public static string COMGetDocPseuodoDataString(object engine, int p1, int p2) { return E(engine).COMGetDocPseuodoDataString(p1, p2); }
        public static int COMGetDocumentDataInt(object engine, int p1) { return E(engine).COMGetDocumentDataInt(p1); }
        public static string COMGetDocumentDataString(object engine, int p1) { return E(engine).COMGetDocumentDataString(p1); }
        public static int COMGetDocumentLineHeaders(object engine, ref Array p1) { return E(engine).COMGetDocumentLineHeaders(ref p1); }
        public static bool COMGetExtractAnchorData(object engine, int p1, ref string p2, ref int p3, ref int p4) { return E(engine).COMGetExtractAnchorData(p1, ref p2, ref p3, ref p4); }
        public static int COMGetExtractInt(object engine, int p1, int p2) { return E(engine).COMGetExtractInt(p1, p2); }
        public static string COMGetExtractString(object engine, int p1, int p2) { return E(engine).COMGetExtractString(p1, p2); }
        public static bool COMGetExtractZoneData(object engine, int p1, ref string p2, ref string p3, ref string p4, ref string p5) { return E(engine).COMGetExtractZoneData(p1, ref p2, ref p3, ref p4, ref p5); }
        public static int COMGetFieldDataInt(object engine, int p1, int p2, int p3) { return E(engine).COMGetFieldDataInt(p1, p2, p3); }
        public static string COMGetFieldDataString(object engine, int p1, int p2, int p3) { return E(engine).COMGetFieldDataString(p1, p2, p3); }
        public static void COMGetLineDataCondition(object engine, int p1, ref string p2, ref string p3, ref string p4) { E(engine).COMGetLineDataCondition(p1, ref p2, ref p3, ref p4); }
        public static void COMGetLineDataEndCondition(object engine, int p1, ref string p2, ref string p3, ref string p4) { E(engine).COMGetLineDataEndCondition(p1, ref p2, ref p3, ref p4); }
        public static int COMGetLineDataRootInt(object engine, int p1, int p2) { return E(engine).COMGetLineDataRootInt(p1, p2); }
        public static string COMGetLineDataRootString(object engine, int p1, int p2) { return E(engine).COMGetLineDataRootString(p1, p2); }
        public static void COMGetLineDataRptCondition(object engine, int p1, ref string p2, ref string p3, ref string p4) { E(engine).COMGetLineDataRptCondition(p1, ref p2, ref p3, ref p4); }
        public static void COMGetLineDataRuleData(object engine, int p1, ref string p2, ref string p3, ref string p4) { E(engine).COMGetLineDataRuleData(p1, ref p2, ref p3, ref p4); }
        public static void COMGetLineEntryRow(object engine, ref Array p1, ref Array p2, ref Array p3, ref Array p4, ref Array p5, ref Array p6, ref Array p7, ref Array p8, ref Array p9, ref Array p10, ref Array p11, ref Array p12, ref Array p13, ref Array p14, ref Array p15, ref Array p16, ref Array p17, ref Array p18, ref Array p19, ref Array p20, ref Array p21) { E(engine).COMGetLineEntryRow(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11, ref p12, ref p13, ref p14, ref p15, ref p16, ref p17, ref p18, ref p19, ref p20, ref p21); }
        public static int COMGetLineHeaderInt(object engine, int p1, int p2, int p3) { return E(engine).COMGetLineHeaderInt(p1, p2, p3); }
        public static string COMGetLineHeaderString(object engine, int p1, int p2, int p3) { return E(engine).COMGetLineHeaderString(p1, p2, p3); }
        public static int COMGetLineItemDataInt(object engine, int p1, int p2, int p3) { return E(engine).COMGetLineItemDataInt(p1, p2, p3); }
        public static string COMGetLineItemDataString(object engine, int p1, int p2, int p3) { return E(engine).COMGetLineItemDataString(p1, p2, p3); }
        public static void COMGetLineItemOptionData(object engine, int p1, int p2, int p3, ref string p4, ref string p5) { E(engine).COMGetLineItemOptionData(p1, p2, p3, ref p4, ref p5); }
        public static void COMGetLineRows(object engine, ref Array p1, ref Array p2, ref Array p3, ref Array p4, ref Array p5, ref Array p6, ref Array p7, ref Array p8, ref Array p9, ref Array p10, ref Array p11, ref Array p12, ref Array p13, ref Array p14, ref Array p15, ref Array p16, ref Array p17, ref Array p18, ref Array p19, ref Array p20, ref Array p21) { E(engine).COMGetLineRows(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11, ref p12, ref p13, ref p14, ref p15, ref p16, ref p17, ref p18, ref p19, ref p20, ref p21); }
        public static int COMGetNumCandidateGroups(object engine) { return E(engine).COMGetNumCandidateGroups(); }
        public static int COMGetNumDbcStates(object engine, int p1) { return E(engine).COMGetNumDbcStates(p1); }
        public static string COMGetNumDeleteReason(object engine, int p1, int p2) { return E(engine).COMGetNumDeleteReason(p1, p2); }
        public static int COMGetNumDeleteReasons(object engine, int p1) { return E(engine).COMGetNumDeleteReasons(p1); }
        public static int COMGetNumDocDocEndMarks(object engine) { return E(engine).COMGetNumDocDocEndMarks(); }
        public static int COMGetNumDocLinePseudos(object engine) { return E(engine).COMGetNumDocLinePseudos(); }
        public static int COMGetNumDocPseudos(object engine) { return E(engine).COMGetNumDocPseudos(); }
        public static int COMGetNumExtractions(object engine) { return E(engine).COMGetNumExtractions(); }
        public static int COMGetNumFields(object engine, int p1) { return E(engine).COMGetNumFields(p1); }
        public static int COMGetNumGroupCandidates(object engine, int p1) { return E(engine).COMGetNumGroupCandidates(p1); }
        public static int COMGetNumLineDataConditions(object engine) { return E(engine).COMGetNumLineDataConditions(); }
        public static int COMGetNumLineDataEndConditions(object engine) { return E(engine).COMGetNumLineDataEndConditions(); }
        public static int COMGetNumLineDataRptConditions(object engine) { return E(engine).COMGetNumLineDataRptConditions(); }
        public static int COMGetNumLineDataRules(object engine) { return E(engine).COMGetNumLineDataRules(); }
        public static int COMGetNumLineHeaders(object engine, int p1) { return E(engine).COMGetNumLineHeaders(p1); }
        public static int COMGetNumLineItemOptionItems(object engine, int p1, int p2) { return E(engine).COMGetNumLineItemOptionItems(p1, p2); }
        public static string COMGetNumOnHoldReason(object engine, int p1, int p2) { return E(engine).COMGetNumOnHoldReason(p1, p2); }
        public static int COMGetNumOnHoldReasons(object engine, int p1) { return E(engine).COMGetNumOnHoldReasons(p1); }
        public static int COMGetNumPages(object engine) { return E(engine).COMGetNumPages(); }
        public static int COMGetNumProfiles(object engine) { return E(engine).COMGetNumProfiles(); }
        public static int COMGetNumPseudoFields(object engine, int p1) { return E(engine).COMGetNumPseudoFields(p1); }
        public static int COMGetNumTableExtractions(object engine) { return E(engine).COMGetNumTableExtractions(); }
        public static int COMGetNumTagOptionItems(object engine, int p1) { return E(engine).COMGetNumTagOptionItems(p1); }
        public static int COMGetNumTags(object engine) { return E(engine).COMGetNumTags(); }
        public static int COMGetNumTemplateDocEndMarks(object engine) { return E(engine).COMGetNumTemplateDocEndMarks(); }
        public static int COMGetNumTemplatePseudos(object engine) { return E(engine).COMGetNumTemplatePseudos(); }
        public static int COMGetNumUsers(object engine, int p1) { return E(engine).COMGetNumUsers(p1); }
        public static bool COMGetPageData(object engine, int p1, ref string p2, ref int p3, ref int p4, ref string p5, ref int p6, ref int p7) { return E(engine).COMGetPageData(p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7); }
        public static int COMGetProfileDataInt(object engine, int p1, int p2) { return E(engine).COMGetProfileDataInt(p1, p2); }
        public static string COMGetProfileDataString(object engine, int p1, int p2) { return E(engine).COMGetProfileDataString(p1, p2); }
        public static int COMGetPseudoFieldDataInt(object engine, int p1, int p2, int p3) { return E(engine).COMGetPseudoFieldDataInt(p1, p2, p3); }
        public static string COMGetPseudoFieldDataString(object engine, int p1, int p2, int p3) { return E(engine).COMGetPseudoFieldDataString(p1, p2, p3); }
        public static bool COMGetQueueEntryDataBool(object engine, int p1) { return E(engine).COMGetQueueEntryDataBool(p1); }
        public static DateTime COMGetQueueEntryDataDate(object engine, int p1) { return E(engine).COMGetQueueEntryDataDate(p1); }
        public static int COMGetQueueEntryDataInt(object engine, int p1) { return E(engine).COMGetQueueEntryDataInt(p1); }
        public static string COMGetQueueEntryDataString(object engine, int p1) { return E(engine).COMGetQueueEntryDataString(p1); }
        public static int COMGetTagDataInt(object engine, int p1, int p2) { return E(engine).COMGetTagDataInt(p1, p2); }
        public static string COMGetTagDataString(object engine, int p1, int p2) { return E(engine).COMGetTagDataString(p1, p2); }
        public static void COMGetTagOptionItemData(object engine, int p1, int p2, ref string p3, ref string p4) { E(engine).COMGetTagOptionItemData(p1, p2, ref p3, ref p4); }
        public static int COMGetTemplateDataInt(object engine, int p1) { return E(engine).COMGetTemplateDataInt(p1); }
        public static string COMGetTemplateDataString(object engine, int p1) { return E(engine).COMGetTemplateDataString(p1); }
        public static void COMGetTemplateDocEndMarks(object engine, int p1, ref string p2, ref int p3, ref int p4) { E(engine).COMGetTemplateDocEndMarks(p1, ref p2, ref p3, ref p4); }
        public static int COMGetTemplatePseudoInt(object engine, int p1, int p2) { return E(engine).COMGetTemplatePseudoInt(p1, p2); }
        public static string COMGetTemplatePseudoString(object engine, int p1, int p2) { return E(engine).COMGetTemplatePseudoString(p1, p2); }
        public static bool COMGetTemplatePseudoZoneData(object engine, int p1, ref string p2, ref string p3, ref string p4, ref string p5) { return E(engine).COMGetTemplatePseudoZoneData(p1, ref p2, ref p3, ref p4, ref p5); }
        public static string COMGetUser(object engine, int p1, int p2) { return E(engine).COMGetUser(p1, p2); }
        public static void COMInitDocDocEndMarks(object engine) { E(engine).COMInitDocDocEndMarks(); }
        public static void COMInitDocLinePseudos(object engine) { E(engine).COMInitDocLinePseudos(); }
        public static void COMInitDocPseudos(object engine) { E(engine).COMInitDocPseudos(); }
        public static void COMInitExtractions(object engine) { E(engine).COMInitExtractions(); }
        public static void COMInitLineData(object engine) { E(engine).COMInitLineData(); }
        public static void COMInitLineDataConditions(object engine) { E(engine).COMInitLineDataConditions(); }
        public static void COMInitLineDataEndConditions(object engine) { E(engine).COMInitLineDataEndConditions(); }
        public static void COMInitLineDataRptConditions(object engine) { E(engine).COMInitLineDataRptConditions(); }
        public static void COMInitLineDataRules(object engine) { E(engine).COMInitLineDataRules(); }
        public static void COMInitTableExtractions(object engine) { E(engine).COMInitTableExtractions(); }
        public static void COMInitTagOptionItems(object engine, int p1) { E(engine).COMInitTagOptionItems(p1); }
        public static void COMInitTemplateDocEndMarks(object engine) { E(engine).COMInitTemplateDocEndMarks(); }
        public static void COMInitTemplatePseudos(object engine) { E(engine).COMInitTemplatePseudos(); }
        public static void COMSetDocDocEndMarkDataInt(object engine, int p1, int p2, int p3) { E(engine).COMSetDocDocEndMarkDataInt(p1, p2, p3); }
        public static void COMSetDocDocEndMarkDataString(object engine, int p1, int p2, string p3) { E(engine).COMSetDocDocEndMarkDataString(p1, p2, p3); }
        public static void COMSetDocLinePseuodoDataInt(object engine, int p1, int p2, int p3) { E(engine).COMSetDocLinePseuodoDataInt(p1, p2, p3); }
        public static void COMSetDocLinePseuodoDataString(object engine, int p1, int p2, string p3) { E(engine).COMSetDocLinePseuodoDataString(p1, p2, p3); }
        public static void COMSetDocPseuodoDataInt(object engine, int p1, int p2, int p3) { E(engine).COMSetDocPseuodoDataInt(p1, p2, p3); }
        public static void COMSetDocPseuodoDataString(object engine, int p1, int p2, string p3) { E(engine).COMSetDocPseuodoDataString(p1, p2, p3); }
        public static void COMSetDocumentDataInt(object engine, int p1, int p2) { E(engine).COMSetDocumentDataInt(p1, p2); }
        public static void COMSetDocumentDataString(object engine, int p1, string p2) { E(engine).COMSetDocumentDataString(p1, p2); }
        public static void COMSetDocumentLineHeaders(object engine, string[] p1) { E(engine).COMSetDocumentLineHeaders(p1); }
        public static void COMSetExtractAnchorData(object engine, int p1, string p2, int p3, int p4) { E(engine).COMSetExtractAnchorData(p1, p2, p3, p4); }
        public static void COMSetExtractInt(object engine, int p1, int p2, int p3) { E(engine).COMSetExtractInt(p1, p2, p3); }
        public static void COMSetExtractString(object engine, int p1, int p2, string p3) { E(engine).COMSetExtractString(p1, p2, p3); }
        public static void COMSetExtractZoneData(object engine, int p1, string p2, string p3, string p4, string p5) { E(engine).COMSetExtractZoneData(p1, p2, p3, p4, p5); }
        public static void COMSetLineDataRootInt(object engine, int p1, int p2, int p3) { E(engine).COMSetLineDataRootInt(p1, p2, p3); }
        public static void COMSetLineDataRootString(object engine, int p1, int p2, string p3) { E(engine).COMSetLineDataRootString(p1, p2, p3); }
        public static void COMSetLineItemDataInt(object engine, int p1, int p2, int p3, int p4) { E(engine).COMSetLineItemDataInt(p1, p2, p3, p4); }
        public static void COMSetLineItemDataString(object engine, int p1, int p2, int p3, string p4) { E(engine).COMSetLineItemDataString(p1, p2, p3, p4); }
        public static void COMSetLineRows(object engine, ref Array p1, ref Array p2, ref Array p3, ref Array p4, ref Array p5, ref Array p6, ref Array p7, ref Array p8, ref Array p9, ref Array p10, ref Array p11) { E(engine).COMSetLineRows(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11); }
        public static void COMSetQueueEntryDataBool(object engine, int p1, bool p2) { E(engine).COMSetQueueEntryDataBool(p1, p2); }
        public static void COMSetQueueEntryDataInt(object engine, int p1, int p2) { E(engine).COMSetQueueEntryDataInt(p1, p2); }
        public static void COMSetQueueEntryDataString(object engine, int p1, string p2) { E(engine).COMSetQueueEntryDataString(p1, p2); }
        public static void COMSetTableExtractData(object engine, int p1, string p2) { E(engine).COMSetTableExtractData(p1, p2); }
        public static void COMSetTagDataInt(object engine, int p1, int p2, int p3) { E(engine).COMSetTagDataInt(p1, p2, p3); }
        public static void COMSetTagDataString(object engine, int p1, int p2, string p3) { E(engine).COMSetTagDataString(p1, p2, p3); }
        public static void COMSetTemplateDataInt(object engine, int p1, int p2) { E(engine).COMSetTemplateDataInt(p1, p2); }
        public static void COMSetTemplateDataString(object engine, int p1, string p2) { E(engine).COMSetTemplateDataString(p1, p2); }
        public static void COMSetTemplatePseudoInt(object engine, int p1, int p2, int p3) { E(engine).COMSetTemplatePseudoInt(p1, p2, p3); }
        public static void COMSetTemplatePseudoString(object engine, int p1, int p2, string p3) { E(engine).COMSetTemplatePseudoString(p1, p2, p3); }
        public static void COMSetTemplatePseudoZoneData(object engine, int p1, string p2, string p3, string p4, string p5) { E(engine).COMSetTemplatePseudoZoneData(p1, p2, p3, p4, p5); }
        public static int ProfileIndex(object engine) { return E(engine).ProfileIndex(); }
        public static bool dbcsAddQueueEntry(object engine, ref int p1, ref string p2, ref string p3, ref int p4, ref string p5, ref string p6) { return E(engine).dbcsAddQueueEntry(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6); }
        public static bool dbcsAddQueueEntryEx(object engine, ref int p1, ref string p2, ref string p3, ref int p4, ref string p5, ref int p6, ref int p7, ref string p8, ref string p9) { return E(engine).dbcsAddQueueEntryEx(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9); }
        public static bool dbcsAllocateQueueID(object engine, ref int p1, ref string p2) { return E(engine).dbcsAllocateQueueID(ref p1, ref p2); }
        public static void dbcsAuditTemplateDelete(object engine) { E(engine).dbcsAuditTemplateDelete(); }
        public static void dbcsCandidatesSearch(object engine) { E(engine).dbcsCandidatesSearch(); }
        public static bool dbcsChangeStateOfDocument(object engine, ref int p1, ref int p2, ref int p3, ref Array p4, ref string p5) { return E(engine).dbcsChangeStateOfDocument(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static bool dbcsCloseDocument(object engine, ref string p1) { return E(engine).dbcsCloseDocument(ref p1); }
        public static void dbcsCloseSession(object engine) { E(engine).dbcsCloseSession(); }
        public static bool dbcsDbFormValidationScript(object engine, ref string p1) { return E(engine).dbcsDbFormValidationScript(ref p1); }
        public static bool dbcsDeleteDocument(object engine, ref int p1, ref string p2) { return E(engine).dbcsDeleteDocument(ref p1, ref p2); }
        public static bool dbcsDeleteDocumentProcess(object engine, ref int p1, ref int p2, ref string p3, ref Array p4, ref string p5, ref int p6, ref int p7, ref string p8) { return E(engine).dbcsDeleteDocumentProcess(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8); }
        public static bool dbcsDeleteUnlockedDocument(object engine, ref string p1, ref string p2, ref int p3, ref string p4) { return E(engine).dbcsDeleteUnlockedDocument(ref p1, ref p2, ref p3, ref p4); }
        public static bool dbcsDocumentStatusInitialize(object engine, ref string p1) { return E(engine).dbcsDocumentStatusInitialize(ref p1); }
        public static bool dbcsExportPost(object engine, ref int p1, ref int p2, ref Array p3, ref string p4) { return E(engine).dbcsExportPost(ref p1, ref p2, ref p3, ref p4); }
        public static bool dbcsExportPost(object engine, ref int p1, ref int p2, ref int p3, ref string p4, ref Array p5, ref string p6) { return E(engine).dbcsExportPost(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6); }
        public static bool dbcsExtractData(object engine, ref int p1, ref int p2, ref int p3, ref int p4, ref int p5, ref int p6, ref int p7, ref int p8, ref int p9, ref int p10, ref string p11, ref string p12) { return E(engine).dbcsExtractData(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11, ref p12); }
        public static bool dbcsExtractDocumentTags(object engine, ref string p1, ref bool p2, ref bool p3, ref string p4) { return E(engine).dbcsExtractDocumentTags(ref p1, ref p2, ref p3, ref p4); }
        public static bool dbcsExtractOCRRegionsLineLevel(object engine, ref bool p1, ref string p2) { return E(engine).dbcsExtractOCRRegionsLineLevel(ref p1, ref p2); }
        public static bool dbcsExtractPrimaryData(object engine, ref int p1, ref int p2, ref int p3, ref int p4, ref int p5, ref string p6, ref string p7) { return E(engine).dbcsExtractPrimaryData(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7); }
        public static bool dbcsExtractSecondaryData(object engine, ref int p1, ref int p2, ref int p3, ref int p4, ref int p5, ref string p6, ref string p7) { return E(engine).dbcsExtractSecondaryData(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7); }
        public static string dbcsFileDependances(object engine) { return E(engine).dbcsFileDependances(); }
        public static bool dbcsFilterDocument(object engine) { return E(engine).dbcsFilterDocument(); }
        public static void dbcsFloatingTextSearch(object engine, ref string p1, ref int p2, ref int p3, ref int p4, ref int p5, ref int p6, ref string p7, ref int p8, ref int p9, ref int p10, ref int p11, ref string p12) { E(engine).dbcsFloatingTextSearch(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11, ref p12); }
        public static void dbcsGetProfilesDataArrayOut(object engine, ref Array p1) { E(engine).dbcsGetProfilesDataArrayOut(ref p1); }
        public static bool dbcsGetQueueEntriesAndSlots(object engine, ref VBA.Collection p1, ref string p2) { return E(engine).dbcsGetQueueEntriesAndSlots(ref p1, ref p2); }
        public static bool dbcsGetQueueSlotsArrayOut(object engine, ref int p1, ref Array p2, ref Array p3, ref Array p4, ref string p5) { return E(engine).dbcsGetQueueSlotsArrayOut(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static int dbcsGetRejectMessage(object engine, ref int p1, ref string p2, ref string p3) { return E(engine).dbcsGetRejectMessage(ref p1, ref p2, ref p3); }
        public static int dbcsLicenseValidation(object engine, ref string p1, ref string p2, ref bool p3, ref string p4) { return E(engine).dbcsLicenseValidation(ref p1, ref p2, ref p3, ref p4); }
        public static int dbcsLicenseValidation2(object engine, ref string p1, ref string p2, ref bool p3, ref bool p4, ref string p5) { return E(engine).dbcsLicenseValidation2(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static int dbcsLicenseValidation3(object engine, ref string p1, ref string p2, ref bool p3, ref bool p4, ref bool p5, ref string p6) { return E(engine).dbcsLicenseValidation3(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6); }
        public static int dbcsLogin(object engine, ref string p1, ref string p2, ref int p3, ref string p4) { return E(engine).dbcsLogin(ref p1, ref p2, ref p3, ref p4); }
        public static bool dbcsManualAccept(object engine, ref bool p1, ref string p2, ref string p3) { return E(engine).dbcsManualAccept(ref p1, ref p2, ref p3); }
        public static bool dbcsOnHoldUnlockedDocument(object engine, ref string p1, ref string p2) { return E(engine).dbcsOnHoldUnlockedDocument(ref p1, ref p2); }
        public static bool dbcsOpenDocumentEx(object engine, ref int p1, ref string p2, ref Array p3, ref string p4, ref string p5) { return E(engine).dbcsOpenDocumentEx(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static int dbcsOpenNextDocument(object engine, ref int p1, ref bool p2, ref string p3, ref string p4, ref string p5, ref string p6) { return E(engine).dbcsOpenNextDocument(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6); }
        public static int dbcsOpenNextDocumentFilter(object engine, ref int p1, ref int p2, ref bool p3, ref string p4, ref string p5, ref string p6, ref string p7) { return E(engine).dbcsOpenNextDocumentFilter(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7); }
        public static bool dbcsPatternSpecificationValid(object engine, ref string p1) { return E(engine).dbcsPatternSpecificationValid(ref p1); }
        public static bool dbcsProcessOCRData(object engine, ref string p1) { return E(engine).dbcsProcessOCRData(ref p1); }
        public static bool dbcsReIdentifyAndExractDocument(object engine, ref int p1, ref Array p2, ref string p3) { return E(engine).dbcsReIdentifyAndExractDocument(ref p1, ref p2, ref p3); }
        public static bool dbcsReinstateDocument(object engine, ref int p1, ref int p2, ref string p3, ref Array p4, ref string p5) { return E(engine).dbcsReinstateDocument(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static bool dbcsReinstateUnlockedDocument(object engine, ref string p1) { return E(engine).dbcsReinstateUnlockedDocument(ref p1); }
        public static bool dbcsRejectDocument(object engine, ref int p1, ref int p2, ref string p3, ref Array p4, ref string p5) { return E(engine).dbcsRejectDocument(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static bool dbcsReprocessDocumentPost(object engine, ref int p1, ref int p2, ref string p3, ref Array p4, ref string p5) { return E(engine).dbcsReprocessDocumentPost(ref p1, ref p2, ref p3, ref p4, ref p5); }
        public static bool dbcsResetQueueArrayOut(object engine, ref int p1, ref Array p2, ref Array p3, ref Array p4, ref int p5, ref string p6) { return E(engine).dbcsResetQueueArrayOut(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6); }
        public static bool dbcsRollBackTemplate(object engine, ref string p1) { return E(engine).dbcsRollBackTemplate(ref p1); }
        public static int dbcsSQLGetQueue(object engine, ref int p1, ref int p2, ref bool p3, ref Array p4, ref Array p5, ref Array p6, ref Array p7, ref Array p8, ref Array p9, ref Array p10, ref Array p11, ref Array p12, ref Array p13, ref Array p14, ref Array p15, ref Array p16, ref Array p17, ref Array p18, ref string p19) { return E(engine).dbcsSQLGetQueue(ref p1, ref p2, ref p3, ref p4, ref p5, ref p6, ref p7, ref p8, ref p9, ref p10, ref p11, ref p12, ref p13, ref p14, ref p15, ref p16, ref p17, ref p18, ref p19); }
        public static bool dbcsSQLResetFailedEntries(object engine, ref string p1) { return E(engine).dbcsSQLResetFailedEntries(ref p1); }
        public static bool dbcsSQLUnLockDocument(object engine, ref int p1, ref string p2) { return E(engine).dbcsSQLUnLockDocument(ref p1, ref p2); }
        public static bool dbcsSaveTemplate(object engine, ref bool p1, ref bool p2, ref string p3) { return E(engine).dbcsSaveTemplate(ref p1, ref p2, ref p3); }
        public static void dbcsSetAccessLevel(object engine, ref string p1, ref int p2) { E(engine).dbcsSetAccessLevel(ref p1, ref p2); }
        public static void dbcsSetClientVersionNumber(object engine, int p1) { E(engine).dbcsSetClientVersionNumber(p1); }
        public static int dbcsSetFirstAvailableProfile(object engine, ref string p1, ref string p2) { return E(engine).dbcsSetFirstAvailableProfile(ref p1, ref p2); }
        public static void dbcsSetLogLevel(object engine, string p1) { E(engine).dbcsSetLogLevel(p1); }
        public static int dbcsSetProfile(object engine, ref string p1, ref string p2) { return E(engine).dbcsSetProfile(ref p1, ref p2); }
        public static bool dbcsSetProfileName(object engine, ref string p1) { return E(engine).dbcsSetProfileName(ref p1); }
        public static void dbcsSetServerProcessName(object engine, string p1) { E(engine).dbcsSetServerProcessName(p1); }
        public static bool dbcsUnLockDocument_SLOTS(object engine, ref int p1, ref string p2) { return E(engine).dbcsUnLockDocument_SLOTS(ref p1, ref p2); }
        public static bool dbcsUseDatabase(object engine) { return E(engine).dbcsUseDatabase(); }
        public static bool dbcsValidateDocument(object engine, ref int p1, ref int p2, ref Array p3, ref string p4) { return E(engine).dbcsValidateDocument(ref p1, ref p2, ref p3, ref p4); }
    }
}
