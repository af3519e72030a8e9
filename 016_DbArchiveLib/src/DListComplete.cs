/*
 * Extends the document-list pages with full local paths and with file listing and deletion. After
 * the base class loads a list, each page's front and back names are joined to Folder to set its
 * file names. The listing methods, DeleteFiles and FilesExist then work from Filename plus those
 * file names.
 */
using System.IO;
using System.Collections.Generic;

namespace DbArchiveLib
{
    /// <summary>
    /// draws upon DListBase class and adds complete methods, pertaining to DbArchive compatability
    /// </summary>
    public class DListComplete : DListBase
    {
        #region overrides

        public override bool LoadPages(ref string err)
        {
            return LoadPages(Filename, ref err);
        }

        /// <summary>
        /// Paths are filled only after a successful load; a failed load leaves the pages as the
        /// base class left them.
        /// </summary>
        public override bool LoadPages(string filename, ref string err)
        {
            bool r = base.LoadPages(filename, ref err);
            if (r) UpdateFilenames();
            return r;
        }
        #endregion

        #region updates
        private void UpdateFilenames()
        {
            foreach (Page op in Pages)
            {
                // A side with no name keeps whatever file name it already had. A front name p1.tif
                // in folder docs gives docs\p1.tif.
                if(op.FrontName != null)op.FrontFileName = Folder + "\\" + op.FrontName;
                if (op.BackName != null)op.BackFileName = Folder + "\\" + op.BackName;
            }
        }
        #endregion

        #region getting

        public List<string> GetContents()
        {
            List<string> LLS = new List<string>();
            LLS.Add(Filename);
            AppendImages(ref LLS);
            return LLS;
        }

        public List<string> GetImages()
        {
            List<string> LLS = new List<string>();
            AppendImages(ref LLS);
            return LLS;
        }

        /// <summary>
        /// Joins the list file and image paths with strdelim, so a.dl, p1.tif and p2.tif with ";"
        /// give "a.dl;p1.tif;p2.tif". Returns null when Filename is null.
        /// </summary>
        public string GetContents(string strdelim)
        {
            string result = null;

            List<string> LLS = GetContents();

            if (Filename == null) return null;
            if (LLS.Count == 0) return null;

            foreach (string strfull in LLS)
            {
                if (result != null) result += strdelim;
                result += strfull;
            }

            if (result == null) return null;

            return result;
        }

        private void AppendImages(ref List<string>objimages)
        {
            if (objimages == null) objimages = new List<string>();

            foreach (Page op in Pages)
            {
                if (op.FrontFileName != null) objimages.Add(op.FrontFileName);
                if (op.BackFileName != null) objimages.Add(op.BackFileName);
            }
        }

        
        #endregion

        #region states
        public void DeleteFiles()
        {
            FileHandler.DeleteFile(Filename);
            List<string> LLS = GetImages();
            foreach (string s in LLS) FileHandler.DeleteFile(s);
        }

        /// <summary>
        /// Returns false as soon as one listed path is missing. A null Filename also gives false,
        /// since File.Exists returns false for null.
        /// </summary>
        public bool FilesExist()
        {
            List<string> LLS = null;

            LLS = GetContents();
            foreach (string s in LLS)
            {
                if (!File.Exists(s)) return false;
            }

            return true;
        }
        #endregion

        #region constructors
        public DListComplete()
        {
        }
        #endregion
    }
}
