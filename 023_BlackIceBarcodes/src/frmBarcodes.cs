/*
 * Reads 1D barcodes from an image file or an in-memory DIB using three ActiveX controls that the
 * form creates at run time instead of in the designer. LoadBIControls creates the controls on
 * first use, and either GetBarcodes overload calls it before doing anything else. The file
 * overload turns a TIFF, or any other image that GDI+ can open, into a DIB handle and passes it to
 * the handle overload. The handle overload finds barcode regions, decodes each one and fills four
 * parallel lists that callers read through the public properties. The file overload then frees the
 * DIB through the global-memory wrappers.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;


namespace BlackIceBarcodes
{
	public class frmBarcodes : System.Windows.Forms.Form
	{
		// define the necessary dll functions to free image memory
		[DllImport("kernel32.dll", EntryPoint="GlobalAlloc", ExactSpelling=true)]
		internal static extern IntPtr GlobalAlloc(int flags, int size);
		/// <summary>
		/// These wrappers forward to Win32.GlobalMemory; DisposeOfImage uses them to release the
		/// DIB handle that the controls return.
		/// </summary>
		internal static IntPtr GlobalLock(IntPtr handle) { return Win32.GlobalMemory.GlobalLock(handle); }
		internal static bool GlobalUnlock(IntPtr handle) { return Win32.GlobalMemory.GlobalUnlock(handle); }
		internal static IntPtr GlobalFree(IntPtr handle) { return Win32.GlobalMemory.GlobalFree(handle); }
      
		/// <summary>
		/// This field and the next two stay null until LoadBIControls creates them; every decoding
		/// call goes through axBiBrw1D1.
		/// </summary>
		private AxBIBRW1DLib.AxBiBrw1D axBiBrw1D1;
		private AxBITIFFLib.AxBITiff axBITiff1;
		private AxBIDIBLib.AxBIDIB axBIDIB1;

		// Required designer variable.
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );   
		}
      
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(292, 273);
			this.Name = "frmBarcodes";
			this.Text = "frmBarcodes";
            this.Load += new System.EventHandler(this.frmBarcodes_Load);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// This list and the next three are parallel: entry i of each one describes the same
		/// accepted barcode (value, type name, left and top pixel of its box). They are appended
		/// together and cleared together.
		/// </summary>
		private System.Collections.Generic.List<string> m_barvalue = new System.Collections.Generic.List<string>();
		private System.Collections.Generic.List<string> m_bartype = new System.Collections.Generic.List<string>();
		private System.Collections.Generic.List<int> m_barleft = new System.Collections.Generic.List<int>();
		private System.Collections.Generic.List<int> m_bartop = new System.Collections.Generic.List<int>();

		/// <summary>
		/// Set on the first call to LoadBIControls that finds a missing control, so a failed
		/// creation is not retried and the message box is shown only once.
		/// </summary>
		private bool m_bictlloadattempted = false;

        public System.Collections.Generic.List<string> BarValue
        {
            get { return m_barvalue; }
            // Replaces the list reference, so later ClearCollections and Add calls work on the
            // caller's list.
            set { m_barvalue = value; }
        }

        public System.Collections.Generic.List<string> BarType
        {
            get { return m_bartype; }
            set { m_bartype = value; }
        }

        public System.Collections.Generic.List<int> BarLeft
        {
            get { return m_barleft; }
            set { m_barleft = value; }
        }

        public System.Collections.Generic.List<int> BarTop
        {
            get { return m_bartop; }
            set { m_bartop = value; }
        }

		public frmBarcodes()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clears all four lists together so the index alignment holds between runs.
		/// </summary>
		private void ClearCollections()
		{
			m_barvalue.Clear();
			m_bartype.Clear();
			m_barleft.Clear();
			m_bartop.Clear();
		}

		private bool LoadaxBiBrw1D1()
		{
			bool retval = false;
			
			try
			{
				// The control is not added to the form's Controls collection; CreateControl forces
				// the ActiveX instance to be created now, so a missing or unlicensed component
				// throws inside this try.
				axBiBrw1D1 = new AxBIBRW1DLib.AxBiBrw1D();
				this.axBiBrw1D1.Enabled = true;
				// Location point and size should be indicated only for visible objects
				this.axBiBrw1D1.Location = new System.Drawing.Point(115, 187);
				this.axBiBrw1D1.Name = "axBiBrw1D1";
				this.axBiBrw1D1.Size = new System.Drawing.Size(44, 35);
				this.axBiBrw1D1.TabIndex = 0;
				axBiBrw1D1.CreateControl();

				retval = true;
			} 
			catch( Exception ex )
			{
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
				MessageBox.Show("Failed to load Black-Ice control AxBiBrw1D.\r\nPlease check that BI barcode module has been installed and licensed",
					"BI Barcode Detection" , MessageBoxButtons.OK , MessageBoxIcon.Exclamation);
				// A null field lets the caller see which control failed; the load-attempted flag
				// stops another try.
				axBiBrw1D1 = null;
			}

			return retval;
		}

		private bool LoadaxBITiff1()
		{
			bool retval = false;
			
			try
			{
				// Created the same way as the 1D reader, for loading TIFF pages into DIBs.
				axBITiff1 = new AxBITIFFLib.AxBITiff();
				this.axBITiff1.Enabled = true;
				// Location point and size should be indicated only for visible objects
				this.axBITiff1.Location = new System.Drawing.Point(132, 113);
				this.axBITiff1.Name = "axBITiff1";
				this.axBITiff1.Size = new System.Drawing.Size(16, 15);
				this.axBITiff1.TabIndex = 1;
				axBITiff1.CreateControl();

				retval = true;
			} 
			catch( Exception ex )
			{
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
				MessageBox.Show("Failed to load Black-Ice control axBITiff.\r\nPlease check that BI barcode module has been installed and licensed",
					"BI Barcode Detection" , MessageBoxButtons.OK , MessageBoxIcon.Exclamation);
				axBITiff1 = null;
			}

			return retval;
		}

		private bool LoadaxBIDIB1()
		{
			bool retval = false;
			
			try
			{
				// Created the same way as the 1D reader, for loading a bitmap file into a DIB.
				axBIDIB1 = new AxBIDIBLib.AxBIDIB();
				this.axBIDIB1.Enabled = true;
				// Location point and size should be indicated only for visible objects
				this.axBIDIB1.Location = new System.Drawing.Point(132, 147);
				this.axBIDIB1.Name = "axBIDIB1";
				this.axBIDIB1.Size = new System.Drawing.Size(16, 15);
				this.axBIDIB1.TabIndex = 2;
				axBIDIB1.CreateControl();

				retval = true;
			} 
			catch( Exception ex )
			{
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
				MessageBox.Show("Failed to load Black-Ice control axBIDIB.\r\nPlease check that BI barcode module has been installed and licensed",
					"BI Barcode Detection" , MessageBoxButtons.OK , MessageBoxIcon.Exclamation);
				axBIDIB1 = null;
			}

			return retval;
		}

		private bool LoadBIControls()
		{
			bool retval = true;

			// Returns true when all three controls exist. After one attempt has been made, returns
			// false for good if any control is still missing.
			if ( axBiBrw1D1 != null && axBIDIB1 != null && axBITiff1 != null )
				return retval;
			else if ( m_bictlloadattempted )
				return false;
			else
				m_bictlloadattempted = true;

			// Controls are created in the order reader, DIB, TIFF, and creation stops at the first
			// failure, so the controls after it are never tried.
			if ( axBiBrw1D1 == null )
			{
				retval = LoadaxBiBrw1D1();
				if ( !retval )
					return false;
			}

			if ( axBIDIB1 == null )
			{
				retval = LoadaxBIDIB1();
				if ( !retval )
					return false;
			}

			if ( axBITiff1 == null )
			{
				retval = LoadaxBITiff1();
				if ( !retval )
					return false;
			}
			
			return retval;
		}

		/// <summary>
		/// Gets a DIB handle for a non-TIFF file by saving it as a temporary BMP and loading that
		/// BMP with the DIB control. Returns 0 if the image can't be read or converted.
		/// </summary>
		private long GetDibFromColorImage(string filename)
		{
			string tif_filename = "";
			long hDIB = 0;

			// The temporary name adds ".bmp" to the full source name, so "scan.jpg" becomes
			// "scan.jpg.bmp" in the same folder.
			tif_filename = filename.Replace('\\', Path.DirectorySeparatorChar) + ".bmp";

			Image im = null;
			
			try
			{
				im = Image.FromFile(filename.Replace('\\', Path.DirectorySeparatorChar));
				im.Save(tif_filename,ImageFormat.Bmp);
				// dispose of generated image to prevent locking the image
				im.Dispose();
			}
			catch(Exception exc)
			{
				DbAcqCommon.Globals.LogErrorMessage(exc.ToString());
				// On a read or save failure the error is logged and 0 is returned, with no DIB
				// created.
				return 0;
			}

			// read the image into memory
			hDIB = axBIDIB1.LoadDIBFromFile(tif_filename);

			// did the LoadDIB fail ?
			if (hDIB==0)
			{
				// This return skips the delete below, so the temporary BMP is left on disk.
				DbAcqCommon.Globals.LogErrorMessage("Black Ice - LoadDIBFromFile failed to read image");
				return 0;
			}

			// delete the generated image now it is no longer required
			try
			{
				// Failure to delete is only logged; the handle is still returned.
				File.Delete(tif_filename);
			}
			catch(Exception exc)
			{
				DbAcqCommon.Globals.LogErrorMessage(exc.ToString());
			}
			
			return hDIB;
		}

		/// <summary>
		/// Loads the image into a DIB, runs detection on it, then frees the DIB. Results are left
		/// in the four lists; nothing is returned. A failed control load, a null or empty name, or
		/// a failed TIFF load returns before detection and leaves the lists untouched.
		/// </summary>
		public void GetBarcodes(string filename, int barcodetype, short dilationsize, short minimalbarnumber, short minimalsidelengthratio, short maxdistanceratio, short enlargepercent, short maxangledifference)
		{
			Int32 barpositionstruct = 0;
			long hDIB = 0;
			
			DbAcqCommon.Globals.LogEventMessage("About to perform Black-Ice barcode recognition");

			bool bIsControlLoaded = LoadBIControls();
			if ( !bIsControlLoaded ) return;

			if (String.IsNullOrEmpty(filename ))   return;

			// The extension test ignores case ("a.tif" and "A.TIF" both match). A ".tiff" file
			// takes the conversion path instead.
			if ( filename.Length > 4 && filename.Substring(filename.Length-4).ToUpper() == ".TIF" )
			{
				// Only the first page (index 0) of a TIFF is loaded.
				hDIB = axBITiff1.LoadTiffIntoDIB(filename,0,false);
	
				// did the LoadTiff fail ?
				if (hDIB == 0)
				{
					DbAcqCommon.Globals.LogErrorMessage("Black Ice - LoadTiffIntoDIB failed to read tif image");
					return;
				}
			}
			else
				hDIB = GetDibFromColorImage(filename);

			GetBarcodes(hDIB, barcodetype, dilationsize, minimalbarnumber, minimalsidelengthratio, maxdistanceratio, enlargepercent, maxangledifference);
			axBiBrw1D1.FreeBarCodePositionStruct(barpositionstruct);
			DisposeOfImage(hDIB);
		}

        /// <summary>
        /// Runs detection on an existing DIB. The handle stays owned by the caller and is not freed
        /// here. The ratio arguments are in tenths: 15 is passed to the control as 1.5.
        /// </summary>
        public void GetBarcodes(long hdib, int barcodetype, short dilationsize, short minimalbarnumber, short minimalsidelengthratio, short maxdistanceratio, short enlargepercent, short maxangledifference)
		{
			Int32 barpositionstruct=0;
			Int16 errorcode = 0;
			bool isOK = false;
			bool isSingleBarcodeSpecification = false;
			Int16 barcodenum = 0;
			Int16 n;
			Int16 ltx, lty, rbx, rby;

			Int32 found = 0;
			double orientation = 0;
			string strtype = "";
			string strval = "";

			DbAcqCommon.Globals.LogEventMessage("About to perform Black-Ice DetectBarCodePositions, bartype:" + barcodetype + " dilation:" + dilationsize + " min_bar_num:" + minimalbarnumber + " min_side_len_ratio:" + minimalsidelengthratio + " max_dist_ratio:" + maxdistanceratio + " enlarge_perc:" + enlargepercent + " max_angle_diff" + maxangledifference + " hdib " + hdib  );

			bool bIsControlLoaded = LoadBIControls();
			if ( !bIsControlLoaded ) return;

			// Cleared only after the controls are known to be loaded, so a failed load keeps the
			// previous results.
			ClearCollections();

			// use entire image
			axBiBrw1D1.RectLeftTopX = 0;
			axBiBrw1D1.RectLeftTopY = 0;
			axBiBrw1D1.RectHorizontalSize = 0;
			axBiBrw1D1.RectVerticalSize = 0;

			barpositionstruct = axBiBrw1D1.DetectBarCodePositions(hdib, dilationsize, minimalbarnumber, minimalsidelengthratio / 10.0, 
								maxdistanceratio / 10.0, enlargepercent, maxangledifference);

			// A zero position structure means detection failed; the control's error code is logged
			// and the lists stay empty.
			if ( barpositionstruct == 0 )
			{
				errorcode = axBiBrw1D1.GetErrCode();
				DbAcqCommon.Globals.LogErrorMessage("Black Ice - DetectBarCodePositions barcode detection process has failed. Err code:" + errorcode );
			}
			else
			{
				barcodenum = axBiBrw1D1.GetBarCodeNum();

				isSingleBarcodeSpecification = IsSingleBarcodeSpecification(barcodetype);
							
				isSingleBarcodeSpecification = false;

				// process all the returned barcode structures
				for (n = 0; n < barcodenum;n++)
				{					
					// Copies record n of the position structure into the control; the corner
					// getters below read that record.
					isOK = axBiBrw1D1.GetBarCodePositionStructValues(barpositionstruct,n);

					ltx = axBiBrw1D1.GetLeftTopX();
					lty = axBiBrw1D1.GetLeftTopY();
					rbx = axBiBrw1D1.GetRightBottomX();
					rby = axBiBrw1D1.GetRightBottomY();

					if ( isOK )
					{
						// Narrows decoding to this barcode's box. Size is inclusive of both
						// corners: ltx 10 and rbx 59 give a width of 50.
						axBiBrw1D1.RectLeftTopX = ltx;
						axBiBrw1D1.RectLeftTopY = lty;
						axBiBrw1D1.RectHorizontalSize = (Int16)(rbx-ltx+1);
						axBiBrw1D1.RectVerticalSize = (Int16)(rby-lty+1);
	
						found = 0;
						orientation = axBiBrw1D1.GetOrientation();
						strtype = "";
						strval = "";
	
						if (isSingleBarcodeSpecification)
						{
							if ( orientation < 6 )
								found = ReadHorVerBarcode(hdib, barcodetype);
							else
								found = ReadSkewedBarcode(hdib, barcodetype);

							strval = axBiBrw1D1.GetBuffer();
						}
						else
						{
							// Automatic mode finds the symbology itself; GetCoding returns its
							// name, which IsBarcodeRequired checks against the requested mask.
							found = axBiBrw1D1.AutomaticReadSkewedBarCode(hdib);
							strtype = axBiBrw1D1.GetCoding();
							strval = axBiBrw1D1.GetBarcodeValue();
						}

						// A read result of 0 means success; any other value is logged as the error
						// code.
						if (found == 0)
						{
							if ( IsBarcodeRequired(barcodetype, strtype) )
							{								
								m_barvalue.Add(strval);
								m_bartype.Add(strtype);
								m_barleft.Add(ltx);
								m_bartop.Add(lty);
							}
						}
						else
						{
							errorcode = axBiBrw1D1.GetErrCode();
							DbAcqCommon.Globals.LogErrorMessage("Black Ice - Cannot detect barcode type, or an error occured. Err code:" + found);
						}
					}
				}
				// The position structure is freed only on the success path, after every record has
				// been read.
				axBiBrw1D1.FreeBarCodePositionStruct(barpositionstruct);
			}
		}

		/// <summary>
		/// Treats the DIB handle as a global-memory handle: lock, then unlock, then free. The lock
		/// result and the unlock result are not checked.
		/// </summary>
		private void DisposeOfImage(long hDIB)
		{
			// dispose of DIB structure to prevent image form being locked
			bool okfree=false;
			IntPtr lpDIB2 = new IntPtr(hDIB);
			// Get the pointer to the memory area
			IntPtr hMem = GlobalLock(lpDIB2);
			// GlobalUnlock
			okfree=GlobalUnlock(lpDIB2);
			// Free the DIB object
			GlobalFree(lpDIB2);
		}

		/// <summary>
		/// Treats bartype as a bit mask and accepts the found type if its bit is set: 0x3 accepts
		/// CODE128 (bit 0x2) and CODE39 (bit 0x1). Names are compared without regard to case. An
		/// empty or unknown name gives false.
		/// </summary>
		private bool IsBarcodeRequired(int bartype, string strfoundtype)
		{
			bool retval = false;
			if ((bartype & 2)>0 && (strfoundtype.ToUpper() == "CODE128"))
				retval = true;
			else if ((bartype & 1)>0 && (strfoundtype.ToUpper() == "CODE39"))
				retval = true;
			else if ((bartype & 0x200)>0 && (strfoundtype.ToUpper() == "UPC-A"))
				retval = true;
			else if ((bartype & 0x400)>0 && (strfoundtype.ToUpper() == "UPC-E"))
				retval = true;
			else if ((bartype & 0x10)>0 && (strfoundtype.ToUpper() == "EAN-13"))
				retval = true;
			else if ((bartype & 0x8)>0 && (strfoundtype.ToUpper() == "EAN-8"))
				retval = true;
			else if ((bartype & 0x40)>0 && (strfoundtype.ToUpper() == "INTERLEAVED 2 FROM 5"))
				retval = true;
			else if ((bartype & 0x20)>0 && (strfoundtype.ToUpper() == "INDUSTRIAL 2 FROM 5"))
				retval = true;
			else if ((bartype & 0x80)>0 && (strfoundtype.ToUpper() == "MATRIX 2 FROM 5"))
				retval = true;
			else if ((bartype & 0x100)>0 && (strfoundtype.ToUpper() == "PLESSEY"))
				retval = true;
			else if ((bartype & 0x4)>0 && (strfoundtype.ToUpper() == "CODABAR"))
				retval = true;
			else if ((bartype & 0x800)>0 && (strfoundtype.ToUpper() == "CODE11"))
				retval = true;

			return retval;
		}

		/// <summary>
		/// Needs exactly one flag bit. A combined mask such as 0x3, or an unknown value, calls
		/// nothing and returns -100, which the caller treats as an error.
		/// </summary>
		private int ReadSkewedBarcode(long hDIB , Int32 bartype)
		{
			Int32 retval = -100;
	
			if (bartype == 0x4)
				retval = axBiBrw1D1.ReadSkewedCodabarBarCode(hDIB);
			else if (bartype == 0x800)
				retval = axBiBrw1D1.ReadSkewedCode11BarCode(hDIB); 
			else if (bartype == 0x2)
				retval = axBiBrw1D1.ReadSkewedCode128BarCode(hDIB);
			else if (bartype == 0x1)
				retval = axBiBrw1D1.ReadSkewedCode39BarCode(hDIB);
			else if (bartype == 0x10)
				retval = axBiBrw1D1.ReadSkewedEAN13BarCode(hDIB);
			else if (bartype == 0x8)
				retval = axBiBrw1D1.ReadSkewedEAN8BarCode(hDIB);
			else if (bartype == 0x20)
				retval = axBiBrw1D1.ReadSkewedIndustrial25BarCode(hDIB);
			else if (bartype == 0x40)
				retval = axBiBrw1D1.ReadSkewedInterleaved25BarCode(hDIB);
			else if (bartype == 0x80)
				retval = axBiBrw1D1.ReadSkewedMatrix25BarCode(hDIB);
			else if (bartype == 0x100)
				retval = axBiBrw1D1.ReadSkewedPlesseyBarCode(hDIB);
			else if (bartype == 0x200)	
				retval = axBiBrw1D1.ReadSkewedUPCABarCode(hDIB);
			else if (bartype == 0x400)
				retval = axBiBrw1D1.ReadSkewedUPCEBarCode(hDIB);

			return retval;
		}

		/// <summary>
		/// Same one-flag mapping as ReadSkewedBarcode, but calls the horizontal or vertical
		/// readers. Any other value returns -100.
		/// </summary>
		private int ReadHorVerBarcode(long hDIB , Int32 bartype)
		{
			Int32 retval = -100;
	
			if (bartype == 0x4)
				retval = axBiBrw1D1.ReadHorVerCodabarBarCode(hDIB);
			else if (bartype == 0x800)
				retval = axBiBrw1D1.ReadHorVerCode11BarCode(hDIB);
			else if (bartype == 0x2)
				retval = axBiBrw1D1.ReadHorVerCode128BarCode(hDIB); 
			else if (bartype == 0x1)
				retval = axBiBrw1D1.ReadHorVerCode39BarCode(hDIB);
			else if (bartype == 0x10)
				retval = axBiBrw1D1.ReadHorVerEAN13BarCode(hDIB);
			else if (bartype == 0x8)
				retval = axBiBrw1D1.ReadHorVerEAN8BarCode(hDIB);
			else if (bartype == 0x20)
				retval = axBiBrw1D1.ReadHorVerIndustrial25BarCode(hDIB);
			else if (bartype == 0x40)
				retval = axBiBrw1D1.ReadHorVerInterleaved25BarCode(hDIB);
			else if (bartype == 0x80)
				retval = axBiBrw1D1.ReadHorVerMatrix25BarCode(hDIB);
			else if (bartype == 0x100)
				retval = axBiBrw1D1.ReadHorVerPlesseyBarCode(hDIB);
			else if (bartype == 0x200)	
				retval = axBiBrw1D1.ReadHorVerUPCABarCode(hDIB);
			else if (bartype == 0x400)
				retval = axBiBrw1D1.ReadHorVerUPCEBarCode(hDIB);

			return retval;
		}

		/// <summary>
		/// True only when bartype is exactly one of the twelve single-symbology flags that
		/// IsBarcodeRequired also checks. Masks with more than one bit set give false.
		/// </summary>
		private bool IsSingleBarcodeSpecification(int bartype)
		{
			bool retval = false;

			if (bartype == 0x4)
				retval = true;
			else if (bartype == 0x800)
				retval = true; 
			else if (bartype == 0x2)
				retval = true;
			else if (bartype == 0x1)
				retval = true;
			else if (bartype == 0x10)
				retval = true;
			else if (bartype == 0x8)
				retval = true;
			else if (bartype == 0x20)
				retval = true;
			else if (bartype == 0x40)
				retval = true;
			else if (bartype == 0x80)
				retval = true;
			else if (bartype == 0x100)
				retval = true;
			else if (bartype == 0x200)	
				retval = true;
			else if (bartype == 0x400)
				retval = true;

			return retval;
		}

		private void frmBlackIceBarcodes_Load(object sender, System.EventArgs e)
		{
		
		}

        /// <summary>
        /// Attached to Load in InitializeComponent but empty, so the controls are created only when
        /// a GetBarcodes overload calls LoadBIControls.
        /// </summary>
        private void frmBarcodes_Load(object sender, EventArgs e)
        {

        }

	}
}
