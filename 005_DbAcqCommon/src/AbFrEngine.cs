/*
 * Reads barcodes with the FineReader engine. LoadEngine checks the install folder, extends PATH
 * and obtains the engine object. ExtractBarcodes reads every barcode block on the first page of an
 * image file into four parallel lists, and UnloadEngine deinitializes the engine and clears the
 * reference. The instance field engine is the shared state, so LoadEngine must succeed before
 * ExtractBarcodes, which dereferences it directly. BarcodeTypeToString and BarcodeTypeToNumber
 * translate between Types.AbbyyFRBarcodeType values and display names, and failures are reported
 * through Globals logging and return values.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using FREngine;
using System.IO;
using System.Windows.Forms;
using ZALBEREN.Globalization;

//=================================================================================
//
// Class      : AbFrEngine 
// 
// Descriptoin: ABBYY Finereader functions
//
//=================================================================================

namespace DbAcqCommon
{
    public class AbFrEngine
    {
        /// <summary>
        /// Passed as the first argument to GetEngineObject in LoadEngine; nothing else in this
        /// class reads it.
        /// </summary>
        private string m_projectid = @"YOUR-FINEREADER-PROJECT-ID";
        /// <summary>
        /// LoadEngine fails early if this folder is missing; EngineDir lets a caller point
        /// elsewhere, and it must be set before LoadEngine runs to have any effect.
        /// </summary>
        private string m_enginedir = @"C:\Program Files\ABBYY SDK\10\FineReader Engine\Bin";
        /// <summary>
        /// Set by LoadEngine, and reset to null by any load failure and by UnloadEngine;
        /// ExtractBarcodes calls into it directly, so it must hold a loaded engine at that point.
        /// </summary>
        private IEngine engine = null;
        /// <summary>
        /// Copied into BarcodeParams.Type on each ExtractBarcodes call, so a change takes effect on
        /// the next extraction; the Types.AbbyyFRBarcodeType members are single bits, so a mask
        /// such as BT_Code39 | BT_Code128 = 0x9 is a possible int here.
        /// </summary>
        private int m_barcodetype = 0;

        public int BarcodeType
        {
            get { return m_barcodetype; }
            set { m_barcodetype = value; }
        }

        public string EngineDir
        {
            get { return m_enginedir; }
            set { m_enginedir = value; }
        }

        /**********************************/
        // FREngine.dll export, forwarded to the managed engine stand-in
        private static int GetEngineObject(string devSN, string reserved1, string reserved2, ref IEngine engine)
        { return FREngineDll.GetEngineObject(devSN, reserved1, reserved2, ref engine); }

        /// <summary>
        /// A return of 0 means success; UnloadEngine logs any other code.
        /// </summary>
        private static int DeinitializeEngine() { return FREngineDll.DeinitializeEngine(); }

        /// <summary>
        /// Used only by LoadEngine, to extend PATH before the engine object is requested.
        /// </summary>
        static int SetEnvironmentVariableA(string lpName, string lpValue) { return Win32.ProcessEnvironment.SetEnvironmentVariableA(lpName, lpValue); }

        /*************************************************************************/
        public bool LoadEngine()
        {
            string strlasterr = "";
            int retval = 0;

            Globals.LogEventMessage("About to load ABBYY Finereader");

            // A missing folder returns false before PATH or the engine are touched, and leaves
            // engine as it was.
            if (!Directory.Exists(m_enginedir))
            {
                strlasterr = "ABBYY Finereader could not be located";
                Globals.LogErrorMessage(strlasterr);
                return false;
            }

            try
            {
                // Extending PATH comes before GetEngineObject; the folder is appended on every
                // call, so repeated loads add it again.
                SetEnvironmentVariableA("PATH", Environment.GetEnvironmentVariable("PATH") + ";" + m_enginedir);

                // engine is filled through the ref argument; 0 is success, and any other code is
                // logged with its number.
                retval = GetEngineObject(m_projectid, null, null, ref engine);

                if (retval != 0)
                {
                    strlasterr = "Unable to load ABBYY Finereader, error code " + retval;
                    Globals.LogErrorMessage(strlasterr);
                    // Clearing engine makes a failed load leave the same null state as an unloaded
                    // engine.
                    engine = null;
                    return false;
                }

                Globals.LogEventMessage("ABBYY Finereader successfully loaded");
                return true;
            }
            catch (System.Exception exc)
            {
                strlasterr = "ABBYY Finereader load failed, " + exc.Message;
                Globals.LogErrorMessage(strlasterr);
                // An exception during loading leaves the same null state as a nonzero return code.
                engine = null;
                return false;
            }
        }

        /*************************************************************************/
        public void UnloadEngine()
        {
            string strlasterr = null;
            bool success = false;
            int retval = 0;

            Globals.LogEventMessage("About to unload ABBYY Finereader");

            try
            {
                // Runs even if LoadEngine never succeeded; only a zero result code makes the
                // unload count as a success.
                retval = DeinitializeEngine();

                if (retval != 0)
                {
                    strlasterr = "Unable to unload ABBYY Finereader, error code " + retval;
                    Globals.LogErrorMessage(strlasterr);
                }
                else
                    success = true;
            }
            catch (System.Exception exc)
            {
                strlasterr = "ABBYY Finereader unload failed, " + exc.Message;
                Globals.LogErrorMessage(strlasterr);
            }
            finally
            {
                // The reference is dropped in every outcome, including a nonzero code or an
                // exception, so a later ExtractBarcodes needs a fresh LoadEngine.
                engine = null;
                if (success)
                    Globals.LogEventMessage("ABBYY Finereader successfully unloaded");
            }
        }



        /*************************************************************************/
        public bool ExtractBarcodes(string filename, ref List<string> barvalue, ref List<string> bartype, 
            ref List<int> barleft, ref List<int> bartop)
        {
            // Every engine object is created from engine before the try block, so a null engine
            // throws here uncaught, without resetting the lists and without running the finally
            // below.
            ILayout pLayout = engine.CreateLayout();
            IPageProcessingParams pPageParams = engine.CreatePageProcessingParams();
            BarcodeParams pBarcodeParams = engine.CreateBarcodeParams();
            FRDocument pDocument = engine.CreateFRDocument();
            IDocumentInfo pDocInfo = engine.CreateDocumentInfo();
            ObjectsExtractionParams pExtractionOptions = engine.CreateObjectsExtractionParams();

            pBarcodeParams.Type = m_barcodetype;
            pBarcodeParams.Orientation = 15;

            pPageParams.BarcodeParams = pBarcodeParams;

            // The ref lists are replaced by new instances rather than cleared, so the caller's old
            // lists are left untouched. All four lists end with the same count, and index i in
            // each describes the same barcode.
            barvalue = new List<string>();
            bartype = new List<string>();
            barleft = new List<int>();
            bartop = new List<int>();

            try
            {
                // Only page 0 of the image file is searched; any further pages are ignored.
                pDocument.AddImageFile(filename, null, null);
                pDocument.Pages.get_Element(0).ExtractBarcodes(pBarcodeParams, pExtractionOptions);
                // Each block of type BT_Barcode adds one entry to each list, and other blocks are
                // skipped. For example, blocks [text, barcode, picture, barcode] yield two
                // entries.
                for (int i = 0; i < pDocument.Pages.get_Element(0).Layout.Blocks.Count; i++)
                {
                    IBlock pBlock = pDocument.Pages.get_Element(0).Layout.Blocks.Item(i);
                    if (pBlock.Type == BlockTypeEnum.BT_Barcode)
                    {
                        BarcodeBlock pBarcodeBlock = pBlock.GetAsBarcodeBlock();
                        barvalue.Add(pBarcodeBlock.Text);
                        // A type that matches no single Types.AbbyyFRBarcodeType member is stored
                        // as the Unknown text.
                        bartype.Add(BarcodeTypeToString((int)pBarcodeBlock.BarcodeType));
                        // Both coordinates come from the first rectangle (index 0) of the block's
                        // region.
                        barleft.Add(pBlock.Region.get_Left(0));
                        bartop.Add(pBlock.Region.get_Top(0));
                    }
                }
                return true;
            }
            catch (System.Exception exc)
            {
                // On failure the lists keep the entries added before the exception, and the method
                // returns false.
                Globals.LogErrorMessage(exc.ToString());
                return false;
            }
            finally
            {
                // Runs on success and failure alike, so the document is closed before the method
                // returns.
                pDocument.Close();
            }
        }

        /********************************/
        public static string BarcodeTypeToString(int nval)
        {
            // Compares nval against one member at a time, so only exact single-type values get a
            // name; each branch passes a MessageFactory resource key together with English text.
            // BT_Unknown, BT_Autodetect (0x7ffff) and combined masks such as 0x9 fall through to
            // the Unknown entry.
            if (nval == (int)Types.AbbyyFRBarcodeType.BT_Aztec) return MessageFactory.GetString("DbAcquire_Bar_Aztec", "Aztec");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Codabar) return MessageFactory.GetString("DbAcquire_Bar_Codabar", "Codabar");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Code128) return MessageFactory.GetString("DbAcquire_Bar_Code128", "Code 128");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Code39) return MessageFactory.GetString("DbAcquire_Bar_Code39", "Code 39");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Code93) return MessageFactory.GetString("DbAcquire_Bar_Code93", "Code 93");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_DataMatrix) return MessageFactory.GetString("DbAcquire_Bar_DataMatrix", "DataMatrix");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_EAN13) return MessageFactory.GetString("DbAcquire_Bar_EAN13", "EAN-13");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_EAN8) return MessageFactory.GetString("DbAcquire_Bar_EAN8", "EAN-8");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_IATA25) return MessageFactory.GetString("DbAcquire_Bar_IATA2of5", "IATA 2 of 5");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Industrial25) return MessageFactory.GetString("DbAcquire_Bar_Industrial2of5", "Industrial 2 of 5");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Interleaved25) return MessageFactory.GetString("DbAcquire_Bar_Interleaved2of5", "Interleaved 2 of 5");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Matrix25) return MessageFactory.GetString("DbAcquire_Bar_Matrix2of5", "Matrix 2 of 5");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_Patch) return MessageFactory.GetString("DbAcquire_Bar_Patch", "Patch");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_PDF417) return MessageFactory.GetString("DbAcquire_Bar_PDF417", "PDF417");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_PostNet) return MessageFactory.GetString("DbAcquire_Bar_PostNet", "PostNet");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_QRCode) return MessageFactory.GetString("DbAcquire_Bar_QRCode", "QR Code");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_UCC128) return MessageFactory.GetString("DbAcquire_Bar_UCC128", "UCC-128");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_UPCA) return MessageFactory.GetString("DbAcquire_Bar_UPCA", "UPC-A");
            else if (nval == (int)Types.AbbyyFRBarcodeType.BT_UPCE) return MessageFactory.GetString("DbAcquire_Bar_UPCE", "UPC-E");
            else
                return MessageFactory.GetString("DbAcquire_Unknown", "Unknown");
        }

        /********************************/
        public static int BarcodeTypeToNumber(string strval)
        {
            // Inverse of BarcodeTypeToString: strval is compared exactly and case-sensitively with
            // the same MessageFactory strings, so any other text returns BT_Unknown (0). For
            // example, the string returned for 0x8000 maps back to 0x8000. No branch returns
            // BT_Autodetect.
            if (strval == MessageFactory.GetString("DbAcquire_Bar_Aztec", "Aztec")) return (int)Types.AbbyyFRBarcodeType.BT_Aztec;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Codabar", "Codabar")) return (int)Types.AbbyyFRBarcodeType.BT_Codabar;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Code128", "Code 128")) return (int)Types.AbbyyFRBarcodeType.BT_Code128;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Code39", "Code 39")) return (int)Types.AbbyyFRBarcodeType.BT_Code39;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Code93", "Code 93")) return (int)Types.AbbyyFRBarcodeType.BT_Code93;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_DataMatrix", "DataMatrix")) return (int)Types.AbbyyFRBarcodeType.BT_DataMatrix;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_EAN13", "EAN-13")) return (int)Types.AbbyyFRBarcodeType.BT_EAN13;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_EAN8", "EAN-8")) return (int)Types.AbbyyFRBarcodeType.BT_EAN8;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_IATA2of5", "IATA 2 of 5")) return (int)Types.AbbyyFRBarcodeType.BT_IATA25;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Industrial2of5", "Industrial 2 of 5")) return (int)Types.AbbyyFRBarcodeType.BT_Industrial25;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Interleaved2of5", "Interleaved 2 of 5")) return (int)Types.AbbyyFRBarcodeType.BT_Interleaved25;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Matrix2of5", "Matrix 2 of 5")) return (int)Types.AbbyyFRBarcodeType.BT_Matrix25;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_Patch", "Patch")) return (int)Types.AbbyyFRBarcodeType.BT_Patch;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_PDF417", "PDF417")) return (int)Types.AbbyyFRBarcodeType.BT_PDF417;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_PostNet", "PostNet")) return (int)Types.AbbyyFRBarcodeType.BT_PostNet;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_QRCode", "QR Code")) return (int)Types.AbbyyFRBarcodeType.BT_QRCode;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_UCC128", "UCC-128")) return (int)Types.AbbyyFRBarcodeType.BT_UCC128;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_UPCA", "UPC-A")) return (int)Types.AbbyyFRBarcodeType.BT_UPCA;
            else if (strval == MessageFactory.GetString("DbAcquire_Bar_UPCE", "UPC-E")) return (int)Types.AbbyyFRBarcodeType.BT_UPCE;
            else
                return (int)Types.AbbyyFRBarcodeType.BT_Unknown;
        }

    }
}
