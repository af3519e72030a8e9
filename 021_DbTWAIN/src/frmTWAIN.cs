using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Text;
using System.Collections.Generic;
using DbAcqCommon;
using TwainLib;
using ZALBEREN.Globalization;
using System.Runtime.InteropServices;
using System.Reflection; 

namespace DbTWAIN
{
	/// <summary>
	/// Raised for every page acquired: the saved file (empty when deleted), whether it is a back side,
	/// and whether it was deleted as blank.
	/// </summary>
	public delegate void PageEnd2(string filename, bool back, bool deleted);

	/// <summary>
	/// TWAIN specific methods
	/// </summary>
	public class frmTWAIN : System.Windows.Forms.Form, IMessageFilter
	{
		private PageEnd2 pageEnd2Handler;
		private bool msgfilter;
		private Twain tw;

		/// <summary>
		/// Must match the Win32 header field for field and in this order, because PtrToStructure
		/// maps by sequence. The fields add up to 40 bytes, which is the size expected in biSize.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Pack = 2)]
		private class BITMAPINFOHEADER
		{
			public int biSize = 0;
			public int biWidth = 0;
			public int biHeight = 0;
			public short biPlanes = 0;
			public short biBitCount = 0;
			public int biCompression = 0;
			public int biSizeImage = 0;
			public int biXPelsPerMeter = 0;
			public int biYPelsPerMeter = 0;
			public int biClrUsed = 0;
			public int biClrImportant = 0;
		}

		[DllImport("gdiplus.dll", CallingConvention=CallingConvention.Winapi, ExactSpelling=true)]
		private static extern int GdipCreateBitmapFromGdiDib(IntPtr bminfo, IntPtr pixdat, ref IntPtr image);
		[DllImport("gdiplus.dll", CallingConvention=CallingConvention.Winapi, ExactSpelling=true, CharSet=CharSet.Unicode)]
		private static extern int GdipBitmapSetResolution(IntPtr bitmap, float dpix, float dpiy);
		private static IntPtr GlobalLock(IntPtr handle) { return Win32.GlobalMemory.GlobalLock(handle); }
		[DllImport("kernel32.dll", CallingConvention=CallingConvention.Winapi, ExactSpelling=true)]
		private static extern IntPtr GlobalUnlock(IntPtr handle);
		static IntPtr GlobalFree (IntPtr handle) { return Win32.GlobalMemory.GlobalFree(handle); }
	
		private string errortitle=MessageFactory.GetString("DbAcquire_Title", "DbAcquire");
		private AcqSource m_acqsource =null;
		private TWAINProps m_twainprops=null;
		private BIBarcodeProps m_bibarcodeprops=null;
		private string m_folder="";
		private int m_fileindex=1;
		private int m_imagecount=0;
		private bool m_duplex=false;
		private bool m_singlepage=false;
		private string m_targetfolder="";
		private bool m_colorpermitted=true;
		private int m_indexstart=1;
		private bool m_barcodesearch=true;
		private List<string> m_bifoundbartype=new List<string>();
		private List<string> m_bifoundbarvalue=new List<string>();
		private List<int> m_bifoundbarleft=new List<int>();
		private List<int> m_bifoundbartop=new List<int>();
		private System.ComponentModel.IContainer components = null;
		public event PageEnd2 PageEnd2 {
			// The accessors lock on the form instance, so subscribing and unsubscribing from other
			// threads cannot lose a handler.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add {
				this.pageEnd2Handler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove {
				this.pageEnd2Handler -= value;
			}
		}

		/// <summary>
		/// acquisition source settings
		/// </summary>
		public AcqSource AcqSource
		{
			get { return m_acqsource; }
			set { m_acqsource=value; }
		}

		/// <summary>
		/// TWAIN settings
		/// </summary>
		public TWAINProps TWAINProps
		{
			get { return m_twainprops; }
			set { m_twainprops=value; }
		}

		/// <summary>
		/// barcode recognition settings
		/// </summary>
		public BIBarcodeProps BIBarcodeProps
		{
			get { return m_bibarcodeprops; }
			set { m_bibarcodeprops=value; }
		}

		public AutoExecuteType AutoExecute
		{
			set {
				m_autoexecute=value;
			}
			get {
				return m_autoexecute;
			}
		}

		/// <summary>
		/// By default the form starts acquiring as soon as it is shown. NONE makes it do nothing on
		/// show.
		/// </summary>
		private AutoExecuteType m_autoexecute=AutoExecuteType.IMAGEACQUIRE;
		public enum AutoExecuteType : int
		{
			NONE=0,
			IMAGEACQUIRE=1,
			SETUP=2,
			AUTO_ACQUIRE=IMAGEACQUIRE,
			DefaultScanOptions=SETUP
		}

		/// <summary>
		/// Flag indicating whether to acquire from duplex capable units.
		/// </summary>
		public bool Duplex { set { m_duplex=value; } }
		/// <summary>
		/// Flag indicating whether to acquire single page from a multi-page ADF.
		/// </summary>
		public bool SinglePage { set { m_singlepage=value; } }
		private bool m_propsedited=false;
		public bool PropsEdited
		{
			get {return m_propsedited;}
		}
		/// <summary>
		/// target folder to store acquired images
		/// </summary>
		public string TargetFolder { set { m_targetfolder=value; } }
		/// <summary>
		/// colour acquisition permitted
		/// </summary>
		public bool ColorPermitted { set { m_colorpermitted=value; } }
		
		/// <summary>
		/// Sets the starting count suffix of the acquired image files
		/// </summary>
		public int IndexStart { set {m_indexstart=value;} }

		/// <summary>
		/// Loads the TWAIN library.
		/// </summary>
		/// <returns>True if succeeds.</returns>
		public bool LoadTWAIN()
		{
			// The PageEnd handler is attached before the library is initialised, so no page event
			// can be missed.
			tw=new Twain();
			tw.PageEnd += new PageEnd(twPageEnd);
			return tw.LibraryInit(this.Handle);
		}


		/// <summary>
		/// Checks if TWAIN is available
		/// </summary>
		/// <returns></returns>
		private bool TWAINPresent()
		{
			// TWAIN is loaded on first use, so callers need not call LoadTWAIN beforehand.
			if (tw==null)
				LoadTWAIN();
			if (tw.TwainDrvUnavailable)
			{
				System.Windows.Forms.MessageBox.Show("Unable to access twain_32.dll.\r\nCheck to see if there is a TWAIN device available.",MessageFactory.GetString("DbAcquire_TWAIN_Acquire", "TWAIN Acquire"),System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Warning);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Calls the Scanner Setup.
		/// </summary>
		/// <returns>Success/Failure.</returns>
		public bool ScannerSettings()
		{
			//if not set, use values from xml file
			string m=""; 
			if (m_twainprops==null) 
			{
				m_twainprops=new TWAINProps();
				m_twainprops.LoadXML(m_acqsource.Folder+"DbTWAIN.xml",ref m);
			}

			if (!TWAINPresent())
			{
				CloseForm();
				return false;
			}

			//scanner setup
			string name="";
			GetDefaultSource(ref name);
			if (name.ToUpper()!=m_twainprops.DeviceDriverName.ToUpper()) // Change required
			{
				bool bOK=SelectSource(m_twainprops.DeviceDriverName);
				if (!bOK)
				{
					//msgbox failed to connect
					MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_TWAIN_FailedToConnectToSource", "Failed to connect to specified TWAIN source."),MessageFactory.GetString("DbAcquire_TWAIN_Acquire", "TWAIN Acquire"),MessageBoxButtons.OK,MessageBoxIcon.Warning);
					CloseForm();
					return false;
				}
			}

			//add and hook up the TWAIN modal dialog wrapper
			if (!msgfilter)
			{
				this.Enabled=false;
				msgfilter = true;
				Globals.LogEventMessage(MessageFactory.GetString("DbAcquire_Event_TWAIN_HookingModalDialog", "Hooking TWAIN modal dialog wrapper"));
				Application.AddMessageFilter(this); // Hook up the TWAIN modal dialog wrapper
			}
			// A result of 0 or less unhooks the filter and closes the form as well as the source.
			int nRetCode=tw.Setup();
			if (nRetCode<=0)
			{
				if (msgfilter)
				{
					EndingScan();
					tw.CloseSrc();
				}
			}
			return true;
		}	

		/// <summary>
		/// Acquires the images from the source
		/// </summary>
		/// <returns>Success/Failure.</returns>
		public bool ImageAcquire()
		{
			bool bPixelTypeChanged=false;
			// -1 asks the source for all pages in the feeder, and 1 asks for a single page.
			short pages=(short)-1; // acquire all
			short duplex=0;
			string m="";
			m_propsedited=false;
			m_folder=m_targetfolder;
			m_fileindex=m_indexstart;
			m_imagecount=0;

			//if not set, use values from xml file
			if (m_twainprops==null) 
			{
				m_twainprops=new TWAINProps();
				m_twainprops.LoadXML(m_acqsource.Folder+"DbTWAIN.xml",ref m);
			}
			if (m_barcodesearch)
				if (m_bibarcodeprops==null)
				{
					m_bibarcodeprops=new BIBarcodeProps();
					m_bibarcodeprops.LoadXML(m_acqsource.Folder+"BIBarcodes.xml",ref m);
				}

			if (!TWAINPresent())
			{
				CloseForm();
					return false;
			}

			//scanner setup
			string name="";
			GetDefaultSource(ref name);
			// The comparison ignores case. The source is reselected only when the default device
			// differs from the configured one.
			if (name.ToUpper()!=m_twainprops.DeviceDriverName.ToUpper()) // Change required
			{
				bool bOK=SelectSource(m_twainprops.DeviceDriverName);
				if (!bOK)
				{
					//msgbox failed to connect
					MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_TWAIN_FailedToConnectToSource", "Failed to connect to specified TWAIN source."),MessageFactory.GetString("DbAcquire_TWAIN_Acquire", "TWAIN Acquire"),MessageBoxButtons.OK,MessageBoxIcon.Warning);
					CloseForm();
					return false;
				}
			}

			//add and hook up the TWAIN modal dialog wrapper
			if (!msgfilter)
			{
				// The form is disabled while the filter is installed, and TWAIN messages reach the
				// source through PreFilterMessage. The filter must be in place before Acquire so
				// that TransferReady is seen.
				this.Enabled=false;
				msgfilter = true;
				Globals.LogEventMessage(MessageFactory.GetString("DbAcquire_Event_TWAIN_HookingModalDialog", "Hooking TWAIN modal dialog wrapper"));
				Application.AddMessageFilter(this); // Hook up the TWAIN modal dialog wrapper
			}

			//force black and white if colour not permitted
			if (!m_colorpermitted)
				if (m_twainprops.PixelType!=Types.twnPixelType.pt_bw)
				{
					DialogResult drslt=System.Windows.Forms.MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorScanNotPermitted", "You are not permitted to scan in colour.\r\nDo you wish to continue to scan in black and white?"), errortitle, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information);
					if (drslt==DialogResult.No)
					{
						if (msgfilter)
						{
							EndingScan();
							tw.CloseSrc();
						}
						CloseForm();
						return false;
					}

					// This changes the shared settings object. PropsEdited reports the change so
					// the caller can decide whether to save it.
					m_twainprops.PixelType=Types.twnPixelType.pt_bw;
					bPixelTypeChanged=true;
				}

			if (m_duplex)
				duplex=1;
			if (m_singlepage)
				pages=1;
			//push small settings
			tw.Resolution=(short)m_twainprops.Resolution;
			tw.DefaultResolution = m_twainprops.DefaultResolution ;
			tw.PixelType=(short)m_twainprops.PixelType;
			tw.DefaultPixelType = m_twainprops.DefaultPixelType ;
			tw.PageSize=(short)m_twainprops.PageSize;
			tw.DefaultPageSize = m_twainprops.DefaultPageSize ;
			tw.DefaultDuplex = m_twainprops.DefaultDuplex ;
			if (m_twainprops.FeederEnabled)
				tw.FeederEnabled = 1;
			else
				tw.FeederEnabled = 0;
			tw.DefaultFeederEnabled = m_twainprops.DefaultFeederEnabled ;
			tw.ForceToInches = m_twainprops.ForceToInches ;
			if (m_twainprops.ShowUI)
				tw.ShowUI = 1 ;
			else
				tw.ShowUI = 0;

			// Pages arrive later through the message filter, not from this call. A result of 0 or
			// less unhooks the filter and closes the source.
			int nRetCode=tw.Acquire(pages,duplex,m_colorpermitted,m_targetfolder);
			if (nRetCode<=0)
			{
				if (msgfilter)
				{
					EndingScan();
					Console.WriteLine("CloseSrc @ uctlImageAquire tw.Acquire failed");
					tw.CloseSrc();
				}
			}
			WaitCursorEnabled(true);
			if (bPixelTypeChanged)
				m_propsedited=true;
			// False is returned only for failures before the scanner is asked to acquire.
			return true;
		}

		private void WaitCursorEnabled(bool enabled)
		{
			if (enabled)
				this.Cursor=Cursors.WaitCursor ;
			else
				this.Cursor=Cursors.Default ;
		}

		/// <summary>
		/// Uses the TWAIN Dialog to select the current TWAIN device but only works if the TWAIN device has been selected before.
		/// This method does not select from the TWAIN devices list.
		/// </summary>
		/// <returns>Success/Failure.</returns>
		public bool SelectSource()
		{
			if (!TWAINPresent())
				return false;
			tw.SelectSource();
			return true;
		}
		
		/// <summary>
		/// Searches for and selects the named TWAIN device from the selection list.
		/// </summary>
		/// <param name="name">Name of the TWAIN device to be selected.</param>
		/// <returns></returns>
		public bool SelectSource(string name)
		{
			if (!TWAINPresent())
				return false;
			return  tw.SelectSource(name);
		}

		/// <summary>
		/// Returns the name of the default TWAIN device.
		/// </summary>
		/// <param name="name">Name of the default TWAIN device.</param>
		/// <returns></returns>
		public bool GetDefaultSource(ref string name)
		{
			if (!TWAINPresent())
				return false;
			return tw.GetDefaultSource(ref name);
		}
 
		/// <summary>
		/// Returns a list of valid TWAIN devices.
		/// </summary>
		/// <param name="sources">ArrayList of device names.</param>
		/// <returns></returns>
		public bool GetSources(ArrayList sources)
		{
			// The list is cleared first, so a false result always leaves it empty.
			sources.Clear();
			if (!TWAINPresent())
				return false;
			return this.tw.GetSources(sources);
		}

		#region IMessageFilter Members

		/// <summary>
		/// Filters out a message before it is dispatched; by implementing this routine, TWAIN modeless dialog messages directed 
		/// towards the datasource can be handled
		/// </summary>
		/// <param name="m">The message to be dispatched. You cannot modify this message.</param>
		/// <returns>true to filter the message and stop it from being dispatched; false to allow the message to continue to the next filter or control.</returns>
		bool IMessageFilter.PreFilterMessage(ref Message m)
		{
						// Modeless dialog interface
			TwainCommand cmd = tw.PassMessage(ref m);
			if (cmd == TwainCommand.Not)
				return false;

			switch (cmd)
			{
				case TwainCommand.CloseRequest:
				{
					Globals.LogEventMessage("TwainCommand.CloseRequest message intercepted");
					EndingScan();
					Console.WriteLine("CloseSrc @ PreFilterMessage TwainCommand.CloseRequest");
					// The filter is removed before the source is closed, so no further messages
					// are routed to the source.
					tw.CloseSrc();		// Disable datasource but DON'T close
					break;
				}
				case TwainCommand.CloseOk:
				{
					Globals.LogEventMessage("TwainCommand.CloseOk message intercepted");
					EndingScan();
					Console.WriteLine("CloseSrc @ PreFilterMessage TwainCommand.CloseOk");
					tw.CloseSrc();		// Disable datasource but DON'T close
					break;
				}
				case TwainCommand.DeviceEvent:
				{
					break;
				}
				case TwainCommand.TransferReady:
				{
					Globals.LogEventMessage("TwainCommand.TransferReady message intercepted");
					// Each transferred page raises PageEnd, which runs twPageEnd, before the
					// filter is removed and the source closed.
					tw.TransferPictures();
					Console.WriteLine("CloseSrc @ PreFilterMessage TwainCommand.TransferReady");
					EndingScan();
					tw.CloseSrc();		// Disable datasource but DON'T close (may use later for Multiple pages)
					break;
				}
			}
			// Every TWAIN message is swallowed so no window processes it. Non-TWAIN messages were
			// let through above.
			return true;	
		}
		#endregion


		/// <summary>
		/// Form constructor.
		/// </summary>
		public frmTWAIN()
		{
			InitializeComponent();
		}

		/// <summary>
		/// runs the configured action once the form is shown
		/// </summary>
		private void frmTWAIN_Shown(object sender, EventArgs e)
		{
			if (m_autoexecute==AutoExecuteType.IMAGEACQUIRE)
				ImageAcquire();
			else if (m_autoexecute==AutoExecuteType.SETUP)
				ScannerSettings();
		}

		private void frmTWAIN_Load(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// frmTWAIN
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(292, 273);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "frmTWAIN";
			this.Text = "TWAIN Scanning";
			this.Load += new System.EventHandler(this.frmTWAIN_Load);
			this.Shown += new System.EventHandler(this.frmTWAIN_Shown);
			this.ResumeLayout(false);
		}
		#endregion


		#region GET BARCODE
		/// <summary>
		/// flag indicating if the search method has to attempt to find barcodes on the captured bitmap 
		/// </summary>
		public bool BarcodeSearch { set { m_barcodesearch=value;} get{return m_barcodesearch;} }

		/// <summary>
		/// This list stores the barcode types (e.g. CODE128)
		/// </summary>
		public List<string> BIFoundBarType { get { return m_bifoundbartype;} set {m_bifoundbartype=value;} }

		/// <summary>
		/// This list stores the acqired barcode values
		/// </summary>
		public List<string> BIFoundBarValue { get { return m_bifoundbarvalue;} set {m_bifoundbarvalue=value;} }

		/// <summary>
		/// This list stores the X-axis pixel coordinates of the top-left corner of the barcode graphic
		/// </summary>
		public List<int> BIFoundBarLeft { get { return m_bifoundbarleft;} set {m_bifoundbarleft=value;} }

		/// <summary>
		/// This list stores the Y-axis pixel coordinates of the top-left corner of the barcode graphic
		/// </summary>
		public List<int> BIFoundBarTop { get { return m_bifoundbartop;} set {m_bifoundbartop=value;} }
		/// <summary>
		/// clears search data
		/// </summary>
		private void ClearBIBarData()
		{
			m_bifoundbartype.Clear();
			m_bifoundbarvalue.Clear();
			m_bifoundbarleft.Clear();
			m_bifoundbartop.Clear();
		}

		/// <summary>
		/// translates barcode data from the barcode engine's object 
		/// </summary>
		/// <param name="frmbibarcodes">Barcode recognition instance</param>
		private void BIGetBarcodes(BlackIceBarcodes.frmBarcodes frmbibarcodes)
		{
			int p=0;
			// The four lists stay in step by index. BarType, BarLeft and BarTop must have at least
			// as many entries as BarValue.
			foreach(string barvalue in frmbibarcodes.BarValue)
			{
				m_bifoundbarvalue.Add(barvalue);
				m_bifoundbartype.Add(frmbibarcodes.BarType[p]);
				m_bifoundbarleft.Add(frmbibarcodes.BarLeft[p]);
				m_bifoundbartop.Add(frmbibarcodes.BarTop[p]);
				p+=1;
			}
		}

		#endregion
	
		
		/// <summary>
		/// page end process
		/// </summary>
		/// <param name="hbitmap">bitmap handle.</param>
		/// <param name="resx"> X Resolution</param>
		/// <param name="resy">Y Resolution</param>
		private void twPageEnd(System.IntPtr hbitmap,int resx,int resy)
		{
			bool bupdate=false;
			bool deletefromscanqueue=false;
			// The barcode lists hold only the current page's results. The host reads them while
			// handling PageEnd2.
			ClearBIBarData();
			bool backpage=false;

			if (tw.DuplexEnabled)
				backpage=(m_imagecount%2==1);

			//search for barcodes
			if ((m_barcodesearch) && (!m_acqsource.BarcodeDefer) && (m_bibarcodeprops.BarcodeModuleEnabled))
				if ((!backpage) || (m_bibarcodeprops.BarcodeReverseSide))
				{ 
					BlackIceBarcodes.frmBarcodes frmbibarcodes=new BlackIceBarcodes.frmBarcodes();
					// The barcode engine takes the DIB handle as a long.
					long ldata=(long)hbitmap;
					frmbibarcodes.GetBarcodes(ldata,m_bibarcodeprops.BarcodeType,m_bibarcodeprops.DilationSize,m_bibarcodeprops.MinimalBarNumber,m_bibarcodeprops.MinimalSideLengthRatio,m_bibarcodeprops.MaxDistanceRatio,m_bibarcodeprops.EnlargePercent,m_bibarcodeprops.MaxAngleDifference);
					
					//polullate tiffdata with barcodes
					BIGetBarcodes(frmbibarcodes);
				}


			//create graphic to save
			Bitmap bmp=bitmapFromDIB(hbitmap,resx,resy);
			if (bmp==null) return;
			string outfile="";

			// Pixel type 0 is saved as CCITT Group 4 TIFF. Every other pixel type is saved as JPEG
			// at quality 50.
			if (tw.PixelType==0)
			{
				outfile=m_folder+"PG"+Globals.PaddedFileIndexTo4(m_fileindex)+".TIF";
				bupdate=TrySaveTiff(bmp,outfile,EncoderValue.CompressionCCITT4 );
			}
			else
			{
				outfile=m_folder+"PG"+Globals.PaddedFileIndexTo4(m_fileindex)+".JPG";
				bupdate=TrySaveJpeg(bmp,outfile,50);
			}

			//possibly delete file on scan queue

			deletefromscanqueue=DeleteFileOnThresholdBreach(outfile,backpage);
			// A page deleted for breaching the size threshold is still reported to the host, with
			// an empty file name and the delete flag set.
			if (deletefromscanqueue) 
				outfile="";
			Globals.LogEventMessage("Page_end2 data filename:"+outfile+" backpage:"+backpage+" delete:"+deletefromscanqueue);
			
			if (bupdate)
			{
				// Handler exceptions are logged and swallowed so the remaining pages of the
				// transfer still get saved.
				try{
					pageEnd2Handler.Invoke( outfile , backpage , deletefromscanqueue);
				}catch(Exception ex)
				{
					Globals.LogErrorMessage(ex.ToString());
				}
			}

			// Both counters advance after every saved page, even when the save failed or the file
			// was deleted. This keeps file numbers and front/back parity in step with the pages.
			m_imagecount+=1;
			m_fileindex+=1;
			bmp.Dispose();
		}


		/// <summary>
		/// flags if a file over a set threshold needs deleting
		/// </summary>
		/// <param name="filename"></param>
		/// <param name="bback"></param>
		/// <returns></returns>
		private bool DeleteFileOnThresholdBreach(string filename,bool bback)
		{
			bool bdelete=false;
			// Front and back pages use separate enable flags and separate size thresholds.
			if (bback)
				bdelete=Globals.DeleteFileOnThresholdBreach(m_twainprops.DeleteBackPageEnabled  ,	m_twainprops.BackDeleteThreshold,filename);
			else
				bdelete=Globals.DeleteFileOnThresholdBreach(m_twainprops.DeleteFrontPageEnabled  ,	m_twainprops.FrontDeleteThreshold,filename);
			return bdelete;

		}

		#region saveTIIF/saveJPEG
		/// <summary>
		/// saves file to TIFF
		/// </summary>
		/// <param name="bmp"></param>
		/// <param name="outfile"></param>
		/// <param name="enc"></param>
		/// <returns>true for success</returns>
		private bool TrySaveTiff(Bitmap bmp, string outfile, EncoderValue enc)
		{
			try
			{
				ImageHandler.SaveTIFF(bmp,outfile,enc);
				return true;
			}
			catch (Exception ex)
			{
				Globals.LogErrorMessage(ex.ToString());
				return false;
			}
		}

		/// <summary>
		/// saves file to JPG
		/// </summary>
		/// <param name="bmp"></param>
		/// <param name="outfile"></param>
		/// <param name="quality"></param>
		/// <returns>true for success</returns>
		private bool TrySaveJpeg(Bitmap bmp, string outfile,int quality)
		{
			try
			{
				DbAcqCommon.ImageHandler.SaveJPEG(bmp,outfile,quality);
				return true;
			}
			catch (Exception ex)
			{
				Globals.LogErrorMessage(ex.ToString());
				return false;
			}
		}
		#endregion

		#region utility
		/// <summary>
		/// closes the modal dialog wrapper
		/// </summary>
		private void EndingScan()
		{
			// The msgfilter guard makes repeated calls do nothing, because several close paths can
			// reach this method during one scan.
			if (msgfilter)
			{
				Globals.LogEventMessage("Unhooking TWAIN modal dialog wrapper");
				Application.RemoveMessageFilter(this);		// Don't use modal dialog wrapper for now
				WaitCursorEnabled(false);
				msgfilter = false;
				this.Enabled=true;	// closing a disabled modal form leaves its owner disabled under Mono

				Globals.LogEventMessage("Closing TWAIN modal dialog wrapper");
				CloseForm();
			}
		}

		/// <summary>
		/// closes this form
		/// </summary>
		private void CloseForm()
		{
			try
			{
				this.Hide();
				Close();
			}
			catch{}
		}
		
		#region GDI+ dib bitmap from hand
		/// <summary>
		/// extracts a bitmap from a dib handle
		/// </summary>
		/// <param name="dibhand"></param>
		/// <param name="resx"></param>
		/// <param name="resy"></param>
		/// <returns></returns>
		private Bitmap bitmapFromDIB(IntPtr dibhand,int resx,int resy)
		{
			try
			{
				IntPtr bmpptr=GlobalLock(dibhand);

				// The locked DIB block holds a managed bitmap, copied here (no GDI+ DIB import off Windows).
				Image dib=Win32.GlobalMemory.Contents(bmpptr) as Image;
				if (dib==null)
				{
					Globals.LogErrorMessage("frmTwain->bitmapFromDIB the DIB handle holds no image");
					return null;
				}

				// The copy is made before the DIB is freed below.
				Bitmap bmp = new Bitmap(dib);
				// The resolution comes from the transfer, not from the DIB header.
				bmp.SetResolution((float)resx, (float)resy);

				// The DIB is freed only on the success path, after the copy exists.
				GlobalFree(dibhand);
				dibhand = System.IntPtr.Zero;

				return bmp;
			}
			catch (Exception ex)
			{
				Globals.LogErrorMessage(ex.ToString());
				return null;
			}
		}

		/// <summary>
		/// calculates pixel data from pointer
		/// </summary>
		/// <param name="bmpptr"></param>
		/// <returns></returns>
		private IntPtr GetPixelInfo(IntPtr bmpptr)
		{
			BITMAPINFOHEADER bmi=new BITMAPINFOHEADER();                      
			Marshal.PtrToStructure(bmpptr,bmi);

			Rectangle rect=new Rectangle(0,0,bmi.biWidth,bmi.biHeight);

		

			if (bmi.biSizeImage==0)
				bmi.biSizeImage=((bmi.biWidth*bmi.biBitCount+31 & ~31) >> 3)*bmi.biHeight;
		

			int nColors=bmi.biClrUsed;
			// A zero colour count at 8 bits or fewer means a full palette of 1 << bitcount
			// entries. For example, 1 bpp gives 2 entries of 4 bytes each, so 8 bytes.
			if (nColors==0 && bmi.biBitCount<=8)
				nColors=1<<bmi.biBitCount;

			// Pixel data follows the header and then the palette. For example, a 40-byte header
			// plus a 2-entry palette puts the pixels 48 bytes past the locked pointer.
			int p=nColors*4 + bmi.biSize + (int)bmpptr;
			
			return (IntPtr) p;
		}
		#endregion
		#endregion





	}
}
