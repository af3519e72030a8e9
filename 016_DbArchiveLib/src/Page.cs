using System;
using System.Collections.Generic; 

namespace DbArchiveLib
{
	/// <summary>
	/// The page class: holds data about a page in the given document data
	/// Note that this object refers to a front and back types, which
	/// refers to a data placement.  for TIF data, only the front entry
	/// is valid as one data file contains all the tif data.  For DL
	/// (container) data, each entry has a name that points to a file
	/// with that data.
	/// </summary>
	public class Page
	{
		// Declarations
		private int m_frontposition;
		public int FrontPosition { get { return m_frontposition; }
			set { m_frontposition = value; } }

		private string m_frontname;
		public string FrontName { get { return m_frontname; }
			set { m_frontname = value; } }
		private string m_frontfilename;
		public string FrontFileName { get { return m_frontfilename; }
			set { m_frontfilename = value; } }

		private int m_frontrotation;
		public int FrontRotation { get { return m_frontrotation; }
			set { m_frontrotation = value; } }

		// Side B of page
		private int m_backposition;
		public int BackPosition { get { return m_backposition; }
			set { m_backposition = value; } }

		private string m_backname;
		public string BackName {	get { return m_backname; }
			set { m_backname = value; } }
		private string m_backfilename;
		public string BackFileName {	get { return m_backfilename; }
			set { m_backfilename = value; } }

		private int m_backrotation;
		public int BackRotation { get { return m_backrotation; }
			set { m_backrotation = value; } }
	}  // class Page

	public class DListBase
	{
		private string m_folder = "";
		public string Folder { get { return m_folder; } set { m_folder = value; } }

		// m_pages includes all info for all pages
 		private List<Page> m_pages;
		public List<Page> Pages { get { return m_pages; } set { m_pages = value; } }

		private string m_filename;
		public string Filename { get { return m_filename; }  set { m_filename = value; } }

		public DListBase()
		{
			m_pages = new List<Page>();
		}

		/// <summary>
		/// Returns the text before the last backslash, so "C:\docs\a.dl" gives "C:\docs". A name
		/// with no backslash, or with one only at index 0, gives "".
		/// </summary>
		private string GetFolder()
		{
			string folder = "";

			if (m_filename == null)
				return "";

			int p = m_filename.LastIndexOf("\\");
			if (p <= 0)
				folder = "";
			else
				folder = m_filename.Substring(0, p);

			return folder;
		}

		public int GetSidesCount()
		{
			int numpages = 0;
			foreach(Page p in m_pages)
			{
				numpages++;
				if (p.BackName != null)
					numpages++;
			}
			return numpages;
		}	// GetSidesCount			

		/// <summary>
		/// Checks each page's front before its back, in list order. When no side matches npos, it
		/// returns null and leaves back unchanged.
		/// </summary>
		public Page GetPageBySidePosition(int npos, ref bool back)
		{
			foreach (Page p in m_pages)
			{
				if (p.FrontPosition == npos) 
				{
					back = false;
					return p;
				}
				if (p.BackName != null && p.BackPosition == npos) { 
					back = true;
					return p;
				}
			}
			return null;
		}

		public static bool ParseDLPageData(string strin,
			out string frontname, out int frontrotation,
			out string backname, out int backrotation)
		{
			// Splits on every comma, so a name that contains a comma yields more than four fields
			// and is rejected.
			string[] page = strin.Split(',');
			frontname = "";
			frontrotation = 0;
			backname = "";
			backrotation = 0;

			return ParseDLPageData(page, out frontname, out frontrotation,
				out backname, out backrotation);
		}

		/// <summary>
		/// Requires exactly four fields: front name, front rotation, back name and back rotation.
		/// Rotations must be 0 to 3. Quotes are removed anywhere in a name. For example,
		/// "a.tif",1,"b.tif",0 gives a front a.tif at 1 and a back b.tif at 0, while "a.tif",2,,
		/// gives a front with no back. On failure the outputs keep the values reset here: "" and 0.
		/// </summary>
		public static bool ParseDLPageData(
			string[] arrpage,
			out string frontname, out int frontrotation,
			out string backname, out int backrotation)
		{
			char quote	= '"';		// 0x22

			string front_rotate = "";
			string back_rotate = "";

			frontname = "";
			frontrotation = 0;
			backname = "";
			backrotation = 0;

			if (arrpage == null)
				return false;

			if (arrpage.Length != 4)
				return false;

			if (string.IsNullOrEmpty(arrpage[0]) || string.IsNullOrEmpty(arrpage[1]))
				return false;

			frontname = arrpage[0].Trim();
			frontname = frontname.Replace(quote.ToString(), "");

			front_rotate = arrpage[1].Trim();
			if (Int32.TryParse(front_rotate, out frontrotation) == false)
				return false;

			if (frontrotation < 0 || frontrotation > 3)
				return false;

			// An empty third field means the page has no back, and the fourth field is then not
			// read.
			if (!string.IsNullOrEmpty(arrpage[2]))
			{
				if (string.IsNullOrEmpty(arrpage[3]))
					return false;

				backname = arrpage[2].Trim();
				backname = backname.Replace(quote.ToString(), "");

				back_rotate = arrpage[3].Trim();
				if (Int32.TryParse(back_rotate, out backrotation) == false)
					return false;

				if (backrotation < 0 || backrotation > 3)
					return false;
			}

			return true;
		}

		public virtual bool LoadPages(ref string err)
		{
			return LoadPages(m_filename, ref err);
		}

		/// <remarks> 
		///	 every front and every back entry takes the next position, so an entry
		///	 that has only a front (such as the last page of a really large document)
		///	 still moves the position on, and that page does not appear over top the
		///	 other pages in the thumbnail list area.
		///</remarks>
		public virtual bool LoadPages(string filename, ref string err)
		{
			string str;
			string frontname = null;
			string backname = null;

			int frontrot = 0;
			int backrot = 0;

			Page p;
			char quote	= '"';		// 0x22

			m_filename = filename;
			m_folder = GetFolder();
			m_pages.Clear();

			int offpos = 0;
			try
			{
				using (System.IO.StreamReader SR = System.IO.File.OpenText(filename))
				{
					// The first line is a header. It must be non-empty but is not parsed as a
					// page.
					str = SR.ReadLine();
					if (str == null || str == "")
					{
						err = "Incorrect dl format";
						return false;
					}

					str = str.Replace(quote.ToString(),"");
					while  ((str = SR.ReadLine()) != null)
					{
						// One bad line, including a blank one, fails the whole load. Pages parsed
						// before that line stay in Pages.
						if (ParseDLPageData(str,
								out frontname, out frontrot, out backname, out backrot) == false)
						{
							err = "Illegal data input to document list generator";
							return false;
						}

						p = new Page();
						p.FrontName = frontname;
						p.FrontRotation = frontrot;

						offpos++;
						p.FrontPosition = offpos;

						// BackName stays null when there is no back. GetSidesCount and
						// GetPageBySidePosition test for null. For example, a front-and-back line
						// followed by a front-only line gives positions 1, 2 and 3.
						if (backname != null && backname != "")
						{
							p.BackName = backname;
							p.BackRotation = backrot;
							offpos++;
							p.BackPosition = offpos;
						}
						
						m_pages.Add(p);
					} // while lst
				}
				return true;
			}
			catch(System.IO.IOException e)
			{
				err = "dl read. " + e.Message;
			}
			return false;
		}  // LoadPages

		/// <summary>
		/// Appends to Pages without clearing it, and adds fronts only. extn is appended as given,
		/// so it needs its own dot: 3 and ".tif" give pg1.tif to pg3.tif at positions 1 to 3.
		/// </summary>
		public void BuildDefaultDocumentList(int blob, int numpages, string extn)
		{
			Page p;
			for (int i = 0; i < numpages; i++)
			{
				p = new Page();
				p.FrontName = "pg" + (i+1) + extn;

				p.FrontRotation = 0;

				p.FrontPosition = (i+1);

				m_pages.Add(p);
			}
		}

	}  // class DListBase
}  // namespace DbArchiveLib
