// Stand-in for the Kofax image processing ActiveX control (AxKimgpLib.AxKImgp). The scan control hands it every
// page (through ImageProcCtl = Dispatch); it reads the barcodes of the type BarType names with ZXing.Net, at
// most BarMax a page, and reports them as PEBarCode*. The clean-up settings (deskew, border removal, deshade,
// despeckle, edge enhancement, line and streak removal) are kept, edited and saved, but not applied to pages.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using KimgpLib;
using KofaxStandIn;
using ZXing;

namespace AxKimgpLib
{
    /// <summary>
    /// In this stub the class derives from Control, is hidden, and does its work in managed code.
    /// The wrapper that aximp generates for an ActiveX control derives from AxHost instead and
    /// passes each property, action and event to the hosted control.
    /// </summary>
    public class AxKImgp : Control
    {
        private static readonly BarcodeFormat?[] s_formats = { null, BarcodeFormat.CODE_39, BarcodeFormat.CODE_128, BarcodeFormat.ITF, null,
            BarcodeFormat.AZTEC, BarcodeFormat.CODABAR, BarcodeFormat.CODE_93, BarcodeFormat.DATA_MATRIX, BarcodeFormat.EAN_13, null,
            BarcodeFormat.PDF_417, null, BarcodeFormat.QR_CODE, BarcodeFormat.UPC_A, BarcodeFormat.UPC_E };
        private List<Result> m_found = new List<Result>();
        private enumAction m_action;

        public AxKImgp() { Visible = false; }

        public object Dispatch { get { return this; } }
        public string IniFileName { get; set; } = "";
        public string IniSectionName { get; set; } = "";
        public enumActiveDialog ActiveDialog { get; set; } = enumActiveDialog.KF_DIALOG_BARCODE;

        public bool BarcodeCap { get { return true; } }
        public bool SkewCorrectCap { get { return true; } }
        public bool BlackBorderCap { get { return true; } }
        public bool DeshadeCap { get { return true; } }
        public bool DespeckleCap { get { return true; } }
        public bool EdgeEnhancementCap { get { return true; } }
        public bool HorzLineRemovalCap { get { return true; } }
        public bool VertLineRemovalCap { get { return true; } }
        public bool StreakRemovalCap { get { return true; } }

        [Category("Barcode")] public bool Barcode { get; set; }
        [Category("Barcode")] public short BarType { get; set; } = (short)enumBarType.KF_BT_CODE39;
        [Category("Barcode")] public short BarMax { get; set; } = 1;
        [Category("Barcode")] public float BarWidth { get; set; }
        [Category("Barcode")] public float BarHeight { get; set; }
        [Category("Barcode")] public short BarOrientation { get; set; }
        [Category("Barcode")] public short BarHorzMax { get; set; }
        [Category("Barcode")] public enumBarQuality BarQuality { get; set; } = enumBarQuality.KF_BQ_NORMAL;
        [Category("Barcode")] public bool BarRatio { get; set; }
        [Category("Barcode")] public short BarReturnsPatch { get; set; }
        [Category("Barcode")] public bool BarLearn { get; set; }
        [Category("Barcode")] public short BarLength { get; set; }
        [Category("Deskew")] public bool SkewDetect { get; set; }
        [Category("Deskew")] public bool SkewCorrect { get; set; }
        [Category("Deskew")] public float SkewMinAngle { get; set; }
        [Category("Deskew")] public float SkewMaxAngle { get; set; }
        [Category("BorderRemove")] public bool BlackBorder { get; set; }
        [Category("BorderRemove")] public bool BlackBorderCropImage { get; set; }
        [Category("BorderRemove")] public short BlackBorderWhiteNoiseGap { get; set; }
        [Category("Deshade")] public bool DeshadeDetect { get; set; }
        [Category("Deshade")] public bool DeshadeCorrect { get; set; }
        [Category("Despeckle")] public bool Despeckle { get; set; }
        [Category("Despeckle")] public short DespeckleWidth { get; set; }
        [Category("Despeckle")] public short DespeckleHeight { get; set; }
        [Category("EdgeEnhance")] public bool EdgeEnhancement { get; set; }
        [Category("LineRemoval")] public bool HorzLineRemoval { get; set; }
        [Category("LineRemoval")] public bool VertLineRemoval { get; set; }
        [Category("Streak")] public bool StreakRemoval { get; set; }
        [Category("Streak")] public short StreakWidth { get; set; }

        private static readonly string[] s_categories = { "Barcode", "Deskew", "BorderRemove", "Deshade", "Despeckle", "EdgeEnhance", "LineRemoval", "Streak" };

        public enumAction Action
        {
            get { return m_action; }
            set
            {
                m_action = value;
                if (value == enumAction.KF_DO_OPENDIALOG)
                    Settings.Edit(this, "Image processing: " + s_categories[(int)ActiveDialog - 1], s_categories[(int)ActiveDialog - 1]);
                else if (value == enumAction.KF_DO_READDEVICESETTINGS)
                    Settings.Read(this, IniFileName, IniSectionName, "", s_categories);
                else if (value == enumAction.KF_DO_WRITEDEVICESETTINGS)
                    Settings.Write(this, IniFileName, IniSectionName, "", s_categories);
            }
        }

        public short PEBarCodeCount { get { return (short)m_found.Count; } }
        public string get_PEBarCodeString(short index) { return m_found[index - 1].Text; }
        public short get_PEBarCodeType(short index) { return (short)Array.IndexOf(s_formats, m_found[index - 1].BarcodeFormat); }
        public int get_PEBarCodeLeft(short index) { return (int)Corner(m_found[index - 1]).X; }
        public int get_PEBarCodeTop(short index) { return (int)Corner(m_found[index - 1]).Y; }

        private static PointF Corner(Result result)
        {
            PointF corner = new PointF(float.MaxValue, float.MaxValue);
            foreach (ResultPoint point in result.ResultPoints)
                corner = new PointF(Math.Min(corner.X, point.X), Math.Min(corner.Y, point.Y));
            return corner;
        }

        /// <summary>Called by the scan control for each page before its PageEnd event.</summary>
        internal void ProcessPage(Bitmap page)
        {
            m_found.Clear();
            BarcodeFormat? format = BarType > 0 && BarType < s_formats.Length ? s_formats[BarType] : null;
            if (!Barcode || format == null)
                return;
            BarcodeReader reader = new BarcodeReader { AutoRotate = true };
            reader.Options.TryHarder = true;
            reader.Options.PossibleFormats = new List<BarcodeFormat> { format.Value };
            Result[] results = reader.DecodeMultiple(page);
            for (int i = 0; results != null && i < results.Length && (BarMax <= 0 || i < BarMax); i++)
                m_found.Add(results[i]);
        }
    }
}
