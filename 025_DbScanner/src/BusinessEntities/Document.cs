using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using DbScanner.Helpers;

namespace DbScanner.BusinessEntities
{
    /// <summary>A document of a batch: its pages, destination, tag values and verification state.</summary>
    [Serializable]
    public class Document
    {
        public string Name { get; set; }
        public DestinationType DestinationType { get; set; }
        public string DestinationName { get; set; }
        /// <summary>The destination as "type:name", as the grid's destination rows name it.</summary>
        [XmlIgnore] public string DestinationId { get { return DestinationType + ":" + DestinationName; } }
        public List<DestinationField> DestinationFields { get; set; }
        /// <summary>A StatusCode: 0 not verified, 1 verified, 2 invalid, 3 verified automatically.</summary>
        public int lDocVerified { get; set; }
        public string DocVerifiedMsg { get; set; }
        public int Status { get; set; }
        public int NumPages { get; set; }
        public int PagesToExpect { get; set; }
        public int AdjustNumOfPage { get; set; }
        public bool DiscardFrontPage { get; set; }
        public bool OCRFrontEnabled { get; set; }
        public bool OCRBackEnabled { get; set; }
        public bool OCRFrontProcessed { get; set; }
        public bool OCRBackProcessed { get; set; }
        public bool LookupPassed { get; set; }
        public string ImportFileName { get; set; }
        public bool Expanded { get; set; }
        public ScanImage ScanImage { get; set; }
        public List<Page> Pages { get; set; }

        [XmlIgnore] public Batch ParentBatch { get; set; }

        public Document()
        {
            Name = DestinationName = DocVerifiedMsg = ImportFileName = "";
            DestinationFields = new List<DestinationField>();
            ScanImage = new ScanImage();
            Pages = new List<Page>();
        }

        public Document(Batch parentBatch) : this()
        {
            ParentBatch = parentBatch;
        }

        [XmlIgnore]
        public string DisplayName
        {
            get { return Name; }
        }

        public int GetDocVerificationCode()
        {
            return lDocVerified;
        }

        /// <summary>Deletes the pages (their images too when removeFiles) and takes the document out of its batch.</summary>
        public void Delete(bool removeFiles, bool moveImages)
        {
            foreach (Page page in Pages.ToArray())
                page.Delete(removeFiles, moveImages);
            if (ParentBatch != null)
                ParentBatch.Documents.Remove(this);
        }

        /// <summary>Moves the pages to the end of the previous document, which takes this one's place.</summary>
        public void RelegateDoc(Document previousDocument)
        {
            foreach (Page page in Pages)
            {
                page.ParentDocument = previousDocument;
                previousDocument.Pages.Add(page);
            }
            Pages.Clear();
            if (ParentBatch != null)
                ParentBatch.Documents.Remove(this);
        }
    }

    /// <summary>A page: its front and back images in the batch folder.</summary>
    [Serializable]
    public class Page
    {
        public string Name { get; set; }
        /// <summary>3 marks a deleted page.</summary>
        public int Status { get; set; }
        public bool OCRFrontProcessed { get; set; }
        public bool OCRBackProcessed { get; set; }
        public string ImportFileName { get; set; }
        public bool Expanded { get; set; }
        public ScanImage ScanImage { get; set; }

        [XmlIgnore] public Document ParentDocument { get; set; }

        public Page()
        {
            Name = ImportFileName = "";
            ScanImage = new ScanImage();
        }

        public Page(Document parentDocument) : this()
        {
            ParentDocument = parentDocument;
        }

        /// <summary>1 or 2: a back image makes the second side.</summary>
        [XmlIgnore]
        public int Sides
        {
            get { return string.IsNullOrEmpty(ScanImage.BackFileName) ? 1 : 2; }
        }

        /// <summary>
        /// Takes the page out of its document. With removeFiles its images and thumbnails go too:
        /// moved to the deleted batches folder when moveImages, else deleted.
        /// </summary>
        public void Delete(bool removeFiles, bool moveImages)
        {
            if (removeFiles && ParentDocument != null && ParentDocument.ParentBatch != null)
            {
                string folder = ParentDocument.ParentBatch.Path;
                foreach (string name in new string[] { ScanImage.FrontFileName, ScanImage.BackFileName })
                {
                    if (string.IsNullOrEmpty(name))
                        continue;
                    string file = Path.Combine(folder, name);
                    try
                    {
                        File.Delete(Path.ChangeExtension(file, ".thm"));
                        if (!File.Exists(file))
                            continue;
                        if (moveImages && Directory.Exists(DbScannerHelper.BatchDeletedFolder))
                        {
                            string target = Path.Combine(DbScannerHelper.BatchDeletedFolder, ParentDocument.ParentBatch.Name);
                            Directory.CreateDirectory(target);
                            target = Path.Combine(target, name);
                            if (File.Exists(target))
                                File.Delete(target);
                            File.Move(file, target);
                        }
                        else
                        {
                            File.Delete(file);
                        }
                    }
                    catch (Exception ex)
                    {
                        DbScannerHelper.AppendErrorText("Page.Delete(" + file + "): " + ex.Message);
                    }
                }
            }
            if (ParentDocument != null)
                ParentDocument.Pages.Remove(this);
        }
    }

    /// <summary>The image files of a page (names inside the batch folder), their rotation and review flags.</summary>
    [Serializable]
    public class ScanImage
    {
        public string FrontFileName { get; set; }
        public string BackFileName { get; set; }
        public int FrontRotation { get; set; }
        public int BackRotation { get; set; }
        public bool FrontImageOk { get; set; }
        public bool BackImageOk { get; set; }
        public bool Discard { get; set; }

        public ScanImage()
        {
            FrontFileName = BackFileName = "";
        }

        /// <summary>The images must be reviewed again.</summary>
        public void InvalidateImages()
        {
            FrontImageOk = BackImageOk = false;
        }
    }
}
