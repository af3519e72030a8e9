// Stand-in for the enums of the Kofax ImageControls type libraries (KScanLib for scanning, KimgpLib for image
// processing): the members the program uses, with values of this stand-in's own numbering. DPI and compression
// values are single bits, as the capabilities that are tested with & are sets of them.
namespace KScanLib
{
    public enum enumAction { KS_ACQIMAGES = 1, KS_PAUSE, KS_PRESCANSTATUS, KS_RESET, KS_RSRVACQUIRE, KS_RSRVRELEASE, KS_DO_OPENDIALOG, KS_DO_READDEVICESETTINGS, KS_DO_WRITEDEVICESETTINGS }
    public enum enumActiveDevice { KS_SCAN = 0, KS_FILEIMPORT = 1 }
    public enum enumActiveDialog { KS_DIALOG_DEVICE = 1, KS_DIALOG_OPENFILE = 2 }
    public enum enumContants { KS_BITONAL = 0, KISI_COLOR_BW = 0, KS_16COLOR = 1, KS_64COLOR = 2, KS_2COLOR = 3, KS_256COLOR = 4, KISI_COLOR_RGB = 4, KS_ALLCOLOR = 5 }
    public enum enumDeviceMethod { KF_METHODBATCH = 0, KF_METHODSINGLEPAGE = 1 }
    public enum enumError { KS_ERROR_SUCCESS = 0, KS_ERROR_BATCH_END = 1, KS_ADF_PAPEROUT = 2 }
    public enum enumKGCompression { KF_RAW = 1, KF_G31D = 2, KF_G32D = 4, KF_G42D = 8, KF_G4RAW = 0x10, KF_G4IBMMMR = 0x20, KF_G4COLORJPEG = 0x40, KF_G4LZW = 0x80, KF_G4PACKBITS = 0x100, KF_G4PACKBYTES = 0x200, KF_G4PACKDIB = 0x400, KF_G4REE = 0x800, KF_G4RLE4 = 0x1000, KF_G4RLE8 = 0x2000, KF_G42Dfax4 = 0x4000 }
    public enum enumKGDevStatus { KF_DS_READYFORSCAN = 1, KF_DS_PAPERJAM = 2 }
    public enum enumKGDpi { KS_DPI75 = 1, KS_DPI100 = 2, KS_DPI150 = 4, KS_DPI200 = 8, KS_DPI240 = 16, KS_DPI300 = 32, KS_DPI400 = 64, KS_DPI600 = 128, KS_DPIPANEL = 256, KS_DPI180 = 512, KS_DPI360 = 1024, KS_DPI720 = 2048, KS_DPICUSTOM = 4096 }
    public enum enumKGIOWriteMode { KF_AUTONUMBERING = 1 }
    public enum enumKGRotate { KS_ROTATENONE = 0, KISIROTATE_OFF = 0, KISIROTATE_CLOCKWISE_90 = 1, KISIROTATE_180 = 2, KISIROTATE_COUNTERCLOCKWISE_90 = 3 }
    public enum enumKGScanSource { KF_AUTOMATICFEEDER = 1, KF_FLATBED = 2 }
    public enum enumKGSize { KS_SIZE_A0 = 1, KS_SIZE_A1, KS_SIZE_A2, KS_SIZE_A3, KS_SIZE_A4, KS_SIZE_A5, KS_SIZE_B, KS_SIZE_B0, KS_SIZE_B1, KS_SIZE_B2, KS_SIZE_B3, KS_SIZE_B4, KS_SIZE_B5, KS_SIZE_B6, KS_SIZE_BUSINESS, KS_SIZE_COUPON, KS_SIZE_LEGAL, KS_SIZE_LETTER, KS_SIZE_MAXIMUM, KS_SIZE_MINIMUM, KS_SIZE_PANEL, KS_SIZE_PERSONAL }
    public enum enumScanSideMode { KS_SCANSINGLESIDE = 0, KS_SCANDOUBLESIDE = 1 }
}

namespace KimgpLib
{
    public enum enumAction { KF_DO_OPENDIALOG = 1, KF_DO_READDEVICESETTINGS, KF_DO_WRITEDEVICESETTINGS }
    public enum enumActiveDialog { KF_DIALOG_BARCODE = 1, KF_DIALOG_DESKEW, KF_DIALOG_BORDERREMOVE, KF_DIALOG_DESHADE, KF_DIALOG_DESPECKLE, KF_DIALOG_EDGEENHANCE, KF_DIALOG_LINEREMOVAL, KF_DIALOG_STREAK }
    public enum enumBarQuality { KF_BQ_ATTACHED = 1, KF_BQ_NORMAL = 2 }
    public enum enumBarType { KF_BT_CODE39 = 1, KF_BT_CODE128, KF_BT_I2OF5, KF_BT_L2OF5, KF_BT_AZ, KF_BT_CODABAR, KF_BT_CODE93, KF_BT_DM, KF_BT_EAN, KF_BT_MC, KF_BT_PDF417, KF_BT_POSTNET, KF_BT_QR, KF_BT_UPCA, KF_BT_UPCE }
}
