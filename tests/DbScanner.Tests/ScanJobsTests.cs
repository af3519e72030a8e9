/*
 * Covers the scan's barcode handling in ProcessBarcode, writing and reading a batch file, and
 * moving pages between documents with MovePagesToPage, on batches built in memory. Only the batch
 * file goes to the temporary folder, and it is deleted afterwards. ScannedDocument, which the
 * review tests also use, makes a document as the main window does, by setting the window's private
 * scan profile and calling CreateNewDocument.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Xunit;

namespace DbScanner.Tests
{
    /// <summary>The scan's barcode separation and the batch file it leaves, read back as the grid reads it.</summary>
    public class ScanJobsTests
    {
        /// <summary>A document of the batch as the scan makes it: the main window scanning with the profile starts it.</summary>
        internal static Document ScannedDocument(Batch batch, ScanProfile profile, string name)
        {
            // The main window is disposed on return; only the document it set up is kept.
            using (frmMain main = new frmMain())
            {
                // The private profile field is set before CreateNewDocument, which takes the batch
                // and document by reference.
                typeof(frmMain).GetField("m_scanProfile", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, profile);
                Document doc = new Document(batch) { Name = name };
                main.CreateNewDocument(ref batch, ref doc);
                return doc;
            }
        }

        /// <summary>
        /// One Code39 barcode per value, in order.
        /// </summary>
        private static List<DbAcquire.Barcode> Codes(params string[] values)
        {
            List<DbAcquire.Barcode> codes = new List<DbAcquire.Barcode>();
            foreach (string value in values)
                codes.Add(new DbAcquire.Barcode { Value = value, Type = "Code39" });
            return codes;
        }

        [Fact]
        public void SeparatedSheetsMakeDocumentsThatSurviveTheBatchFile()
        {
            // A day-first date; read back it becomes 15 December 2026 at 02:14:11.
            Batch batch = new Batch { Name = "ODC 1", ProfileName = "Invoices", ScanDate = "15/12/2026", ScanTime = "02:14:11" };
            Document doc = null;
            // Sheets as the file import gives them: a document header with its name, then its pages.
            foreach (string[] sheet in new[] { new[] { "XX DocA" }, new string[0], new[] { "XX DocB" }, new string[0], new string[0] })
            {
                // Every value starts empty, and discard at -1, for each sheet, as in the theory
                // below.
                string batchSeparator = "", batchName = "", docName = "", docSeparator = "";
                string[] fields = null;
                int discard = -1;
                // Unknown barcodes are not taken as separators here.
                DbScannerHelper.ProcessBarcode(Codes(sheet), ref batchSeparator, ref batchName, ref docName, ref docSeparator, ref fields, ref discard, false);
                // "XX DocA" gives separator XX and name DocA and starts a new document; a sheet
                // without barcodes becomes a page.
                if (docSeparator == "XX")
                {
                    doc = new Document(batch) { Name = docName };
                    batch.Documents.Add(doc);
                    continue;
                }
                // Names count within the document: DocA gets pg1, DocB gets pg1 and pg2.
                Page page = new Page(doc) { Name = "pg" + (doc.Pages.Count + 1) };
                page.ScanImage.FrontFileName = page.Name + "F.tif";
                doc.Pages.Add(page);
            }

            string file = Path.Combine(Path.GetTempPath(), "ScanJobsTests" + Guid.NewGuid().ToString("N"));
            string err = "";
            try
            {
                Assert.True(batch.Write(file, ref err), err);
                // Read with the same name and the file's folder as path.
                Batch read = new Batch { Name = "ODC 1", Path = Path.GetDirectoryName(file) };
                Assert.True(read.Get(file, false, ref err), err);
                Assert.Equal(new[] { "DocA", "DocB" }, read.Documents.ConvertAll(d => d.Name));
                Assert.Equal(new[] { 1, 2 }, read.Documents.ConvertAll(d => d.Pages.Count));
                // 1 page of DocA plus 2 of DocB.
                Assert.Equal(3, read.TotalPages);
                // Read pages point back to the document they were read into.
                Assert.Same(read.Documents[1], read.Documents[1].Pages[1].ParentDocument);
                Assert.Equal("pg2F.tif", read.Documents[1].Pages[1].ScanImage.FrontFileName);
                Assert.Equal(new DateTime(2026, 12, 15, 2, 14, 11), read.ScanDateTime);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Theory]
        // keyword, then the values the sheet sets: batch separator, batch name, document separator, document name, discard
        [InlineData("ZZ Batch7", false, "ZZ", "Batch7", "", "", -1)]
        [InlineData("YY", false, "", "", "", "", -1)]
        [InlineData("INV42", true, "", "", "INV42", "INV42", -1)]
        [InlineData("DISCARD%3", false, "", "", "", "", 3)]
        [InlineData("X\u0001X Doc9", false, "", "", "XX", "Doc9", -1)]
        public void BarcodeKeywordsSeparateBatchesAndDocuments(string value, bool detectUnknown, string batchSeparator, string batchName, string docSeparator, string docName, int discard)
        {
            // Same starting values as the sheet loop above.
            string bs = "", bn = "", dn = "", ds = "";
            string[] fields = null;
            int d = -1;
            DbScannerHelper.ProcessBarcode(Codes(value), ref bs, ref bn, ref dn, ref ds, ref fields, ref d, detectUnknown);
            // Packed into object arrays so one assertion compares all five values.
            Assert.Equal(new object[] { batchSeparator, batchName, docSeparator, docName, discard }, new object[] { bs, bn, ds, dn, d });
        }

        [Fact]
        public void DollarBarcodeCarriesFieldValues()
        {
            string bs = "", bn = "", dn = "", ds = "";
            string[] fields = null;
            int d = -1;
            // A value starting with "$" is split on "$" into field values and sets no document
            // separator.
            DbScannerHelper.ProcessBarcode(Codes("$A1$Acme"), ref bs, ref bn, ref dn, ref ds, ref fields, ref d, true);
            Assert.Equal(new[] { "A1", "Acme" }, fields);
            Assert.Equal("", ds);
        }

        [Fact]
        public void PagesDroppedOnAPage_GoBeforeIt_AndLeaveTheirDocument()
        {
            Batch batch = new Batch { Name = "B1", Path = Path.GetTempPath() };
            Document a = new Document(batch) { Name = "A" }, b = new Document(batch) { Name = "B" };
            // The first letter puts a1, a2 and a3 in A and b1 in B.
            foreach (string name in new[] { "a1", "a2", "a3", "b1" })
            {
                Document doc = name[0] == 'a' ? a : b;
                doc.Pages.Add(new Page(doc) { Name = name });
            }
            // A's first two pages dropped on its third, then B's page on A's first.
            DbScannerHelper.MovePagesToPage(new List<object>(a.Pages.GetRange(0, 2)), a.Pages[2]);
            // b1 dropped on a1 goes before it: b1, a1, a2, a3, and B is left empty.
            DbScannerHelper.MovePagesToPage(new List<object>(b.Pages), a.Pages[0]);
            Assert.Equal(new[] { "b1", "a1", "a2", "a3" }, a.Pages.ConvertAll(p => p.Name));
            Assert.Empty(b.Pages);
            Assert.Same(a, a.Pages[0].ParentDocument);
        }
    }
}
