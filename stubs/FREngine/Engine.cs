// Stand-in for the OCR engine object that the native FREngine.dll hands out (GetEngineObject,
// DeinitializeEngine) and for the parameter objects it creates. Its licence check always refuses.
using System.IO;

namespace FREngine
{
    /// <summary>The two exports of FREngine.dll that the loaders call.</summary>
    public static class FREngineDll
    {
        /// <summary>COM's "class is not licensed for use".</summary>
        const int CLASS_E_NOTLICENSED = unchecked((int)0x80040112);

        /// <summary>There is no licence: every serial is refused, with no engine.</summary>
        public static int GetEngineObject(string devSN, string reserved1, string reserved2, ref Engine engine)
        {
            engine = null;
            return CLASS_E_NOTLICENSED;
        }

        public static int GetEngineObject(string devSN, string reserved1, string reserved2, ref IEngine engine)
        {
            Engine created = null;
            int result = GetEngineObject(devSN, reserved1, reserved2, ref created);
            engine = created;
            return result;
        }

        /// <summary>
        /// Always reports success, since this stub holds no loaded engine to release.
        /// </summary>
        public static int DeinitializeEngine()
        {
            return 0;
        }

        /// <summary>Windows paths of the callers, with '\' separators, on this system's separators.</summary>
        internal static string LocalPath(string path)
        {
            return Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;
        }
    }

    public interface IEngine
    {
        string ApplicationTitle { get; set; }
        int ParentWindow { get; set; }
        void LoadPredefinedProfile(string profileName);
        FRDocument CreateFRDocument();
        CharParams CreateCharParams();
        Layout CreateLayout();
        PageProcessingParams CreatePageProcessingParams();
        BarcodeParams CreateBarcodeParams();
        DocumentInfo CreateDocumentInfo();
        ObjectsExtractionParams CreateObjectsExtractionParams();
    }

    public class Engine : IEngine
    {
        internal Engine() { PredefinedLanguages = new PredefinedLanguages(); }

        public string ApplicationTitle { get; set; }
        public int ParentWindow { get; set; }
        public string Profile { get; private set; }
        public PredefinedLanguages PredefinedLanguages { get; private set; }

        /// <summary>
        /// The real engine applies the processing settings of the named profile, while this stub
        /// only stores the name in Profile.
        /// </summary>
        public void LoadPredefinedProfile(string profileName) { Profile = profileName; }

        public FRDocument CreateFRDocument() { return new FRDocument(this); }
        public CharParams CreateCharParams() { return new CharParams(); }
        public Layout CreateLayout() { return new Layout(); }
        public PageProcessingParams CreatePageProcessingParams() { return new PageProcessingParams(); }
        public BarcodeParams CreateBarcodeParams() { return new BarcodeParams(); }
        public DocumentInfo CreateDocumentInfo() { return new DocumentInfo(); }
        public ObjectsExtractionParams CreateObjectsExtractionParams() { return new ObjectsExtractionParams(); }
        public LongsCollection CreateLongsCollection() { return new LongsCollection(); }
        public TextLanguage CreateTextLanguage() { return new TextLanguage(); }
        public UserDictionaryDescription CreateUserDictionaryDesc() { return new UserDictionaryDescription(); }

        /// <summary>Starts an empty dictionary file; AddWord appends to it.</summary>
        public Dictionary CreateNewDictionary(string fileName, int languageId)
        {
            string path = FREngineDll.LocalPath(fileName);
            File.WriteAllText(path, "");
            return new Dictionary(path);
        }
    }

    public interface IPageProcessingParams { BarcodeParams BarcodeParams { get; set; } }
    public interface IDocumentInfo { }

    public class PageProcessingParams : IPageProcessingParams
    {
        internal PageProcessingParams() { RecognizerParams = new RecognizerParams(); }
        public RecognizerParams RecognizerParams { get; private set; }
        public BarcodeParams BarcodeParams { get; set; }
    }

    public class RecognizerParams
    {
        /// <summary>Null means the predefined English language.</summary>
        public TextLanguage TextLanguage { get; set; }
    }

    public class DocumentProcessingParams
    {
        public PageProcessingParams PageProcessingParams { get; } = new PageProcessingParams();
        public SynthesisParamsForDocument SynthesisParamsForDocument { get; } = new SynthesisParamsForDocument();
    }

    public class SynthesisParamsForDocument { }
    public class DocumentInfo : IDocumentInfo { }
    public class ObjectsExtractionParams { }

    public class BarcodeParams
    {
        /// <summary>Bit flags of the barcode types to look for.</summary>
        public int Type { get; set; }
        public int Orientation { get; set; }
    }

    public enum BlockTypeEnum { BT_Text, BT_Table, BT_Picture, BT_Barcode }
    public enum FileExportFormatEnum { FEF_RTF }
    public enum PageProcessingStageEnum { PPS_TEXT_RECOGNITION_COMPLETE }
}
