/*
 * Checks the common capture library's file formats and access rules. It writes objects to files in
 * a per-test temporary folder, reads them back and compares fields, and it feeds hand-written
 * malformed files that must be refused with a given error text. Each test gets a fresh instance,
 * so the constructor creates a new folder under the system temp path and Dispose deletes it with
 * everything in it. SampleProfile builds one profile that both the profile file round trip and the
 * client data theory reuse. The access-level test is the exception: it works on DbCapPerms.xml
 * beside the library assembly, not in the temp folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using DbCapCommon;
using V1DocumentList;
using Xunit;

namespace DbCapCommon.Tests
{
    public class DbCapCommonTests : IDisposable
    {
        /// <summary>
        /// Named with a GUID written as 32 digits without hyphens, so parallel runs and folders
        /// left by earlier runs do not collide.
        /// </summary>
        readonly string m_dir = Path.Combine(Path.GetTempPath(), "dbcapcommon-tests-" + Guid.NewGuid().ToString("N"));

        public DbCapCommonTests() { Directory.CreateDirectory(m_dir); }

        /// <summary>
        /// The recursive delete removes whatever files a test left behind. It throws if the folder
        /// is already gone.
        /// </summary>
        public void Dispose() { Directory.Delete(m_dir, true); }

        /// <summary>
        /// Fills the main settings, two fields, a line header, a state message, and one on-hold
        /// reason and one delete reason.
        /// </summary>
        static Profile SampleProfile()
        {
            Profile profile = new Profile();
            profile.DisplayName = "Invoices";
            profile.TemplateDir = "tpl";
            profile.ValidateScript = "check.vbs";
            profile.ExportScript = "export.vbs";
            profile.TemplateConfig = "invoice_template.ini";
            // Every attribute gets a distinct value other than the default, so a dropped or
            // swapped attribute on read-back shows up in the single array comparison.
            profile.Fields.Add(new Field { Name = "InvNo", DisplayName = "Invoice number", DataType = 1, DataLocation = 0, Hidden = 0, InternalValidateLevel = 2, Candidate = "Suppliers", Pattern = "N6", PatternAllowOverride = 1, Patternmode = 3, DefaultValue = "000000" });
            // A hidden field with DataLocation -2 checks that negative values survive. The
            // round-trip test expects this date type constant to read back as 100.
            profile.Fields.Add(new Field { Name = "InvDate", DisplayName = "Date", DataType = Globals.DBCS_DT_DATE_DDMMYYYY, DataLocation = -2, Hidden = 1 });
            profile.LineHeaders.Add(new LineHeader { Name = "Qty", DisplayName = "Quantity", DataType = 2 });
            profile.DbcStates.Add(new dbcState { State = 103, TbcDisplayMessage = "To check", OnHoldDisplayMessage = "Held" });
            profile.OnHoldReasons.Add("Awaiting PO");
            profile.DeleteReasons.Add("Duplicate");
            return profile;
        }

        [Fact]
        public void ProfileFileRoundTrip()
        {
            // The file name without its extension becomes the profile Name on read: Invoice.dbcp
            // reads back as Invoice, while DisplayName stays Invoices.
            string file = Path.Combine(m_dir, "Invoice.dbcp");
            string err = "";
            // err is passed by ref and doubles as the assertion message, so a failed write shows
            // the library's own error text.
            Assert.True(SampleProfile().Write(file, ref err), err);

            Profile read = new Profile();
            Assert.True(read.Read(file, ref err), err);
            Assert.Equal("Invoice", read.Name);
            Assert.Equal("Invoices", read.DisplayName);
            Assert.Equal("tpl", read.TemplateDir);
            Assert.Equal(2, read.Fields.Count);
            Field f = read.Fields[0];
            Assert.Equal(new object[] { "InvNo", "Invoice number", 1, 0, 0, 2, "Suppliers", "N6", 1, 3, "000000" },
                new object[] { f.Name, f.DisplayName, f.DataType, f.DataLocation, f.Hidden, f.InternalValidateLevel, f.Candidate, f.Pattern, f.PatternAllowOverride, f.Patternmode, f.DefaultValue });
            Assert.Equal(new object[] { "InvDate", 100, -2, 1 }, new object[] { read.Fields[1].Name, read.Fields[1].DataType, read.Fields[1].DataLocation, read.Fields[1].Hidden });
            Assert.Equal("Quantity", read.LineHeaders[0].DisplayName);
            Assert.Equal("To check", read.DbcStates[0].TbcDisplayMessage);
            Assert.Equal(new[] { "Awaiting PO", "Duplicate" }, new[] { read.OnHoldReasons[0], read.DeleteReasons[0] });
        }

        [Fact]
        public void ProfileWithUnnamedFieldFailsToRead()
        {
            string file = Path.Combine(m_dir, "Bad.dbcp");
            // The main section is otherwise complete, so the expected failure points at Field1,
            // which has a DisplayName but no Name.
            File.WriteAllText(file, "[Main]\nValidateScript:v\nExportScript:e\nTemplatesConfig:t\n\n[Field1]\nDisplayName:No name\n");
            string err = "";
            Assert.False(new Profile().Read(file, ref err));
            Assert.Equal("Data format error in field section.", err);
        }

        [Fact]
        public void TemplateDetectTypesKeepDistanceAndSkipSpaceOnlyLines()
        {
            string file = Path.Combine(m_dir, "detect.ini");
            string err = "";
            TemplateDetectTypes types = new TemplateDetectTypes();
            // The distance is 250, not zero, so a reader that dropped the value and left the int
            // at zero would fail the check below.
            types.TemplateDetecTypes.Add(new TemplateDetectType { TemplateType = "1", Format = "VAT", FloatingDistanceConst = 250 });
            Assert.True(types.Write(file, ref err), err);
            // Appends a trailing line of spaces and a tab after the written content; Read must
            // still succeed and keep the entry intact.
            File.AppendAllText(file, "  \t\n");
            TemplateDetectTypes read = new TemplateDetectTypes();
            Assert.True(read.Read(file, ref err), err);
            Assert.Equal(250, read.TemplateDetecTypes[0].FloatingDistanceConst);
        }

        [Theory]
        [InlineData(104)]
        [InlineData(105)]
        public void ProfileDataSentToClientReadsBack(int version)
        {
            admProfile client = new admProfile();
            // Runs for versions 104 and 105: the profile is packed with GetData for that version
            // and unpacked by admProfile.SetData with the same version.
            client.SetData(version, SampleProfile().GetData(version));
            Assert.Equal(2, client.Fields.Count);
            Assert.Equal(new object[] { "InvDate", "Date", -2, 100, 1 },
                new object[] { client.Fields[1].Name, client.Fields[1].DisplayName, client.Fields[1].DataLocation, client.Fields[1].DataType, client.Fields[1].Hidden });
            // Pattern only crosses at version 105 and above; at 104 the client field is expected
            // to hold an empty string.
            Assert.Equal(version >= 105 ? "N6" : "", client.Fields[0].Pattern);
            Assert.Equal(1, client.DbcStates.Count);
        }

        [Fact]
        public void AccessLevelsRoundTripAndLookup()
        {
            // LoadXML and SaveXML take no path; the test expects them to use DbCapPerms.xml in the
            // folder of the assembly that defines AccessLevels. The file is deleted first to check
            // that loading fails when it is absent.
            string permsfile = Path.Combine(Path.GetDirectoryName(typeof(AccessLevels).Assembly.Location), "DbCapPerms.xml");
            string err = "";
            File.Delete(permsfile);
            Assert.False(new AccessLevels().LoadXML(ref err));

            AccessLevel basic = new AccessLevel { Name = "Basic", Description = "Basic user" };
            // ApplyLevel3 and ApplyLevel1 fill the flags from built-in levels, giving two entries
            // with different rights.
            basic.ApplyLevel3();
            AccessLevel viewer = new AccessLevel { Name = "Viewer" };
            viewer.ApplyLevel1();
            AccessLevels levels = new AccessLevels();
            levels.AccList = new List<AccessLevel> { basic, viewer };
            try
            {
                Assert.True(levels.SaveXML(ref err), err);
                AccessLevels read = new AccessLevels();
                Assert.True(read.LoadXML(ref err), err);
                Assert.Equal(2, read.AccList.Count);
                // Compares every public property of the original and the loaded Basic level, so
                // any property that SaveXML drops or LoadXML misreads fails here.
                foreach (PropertyInfo p in typeof(AccessLevel).GetProperties())
                    Assert.Equal(p.GetValue(basic), p.GetValue(read.FindAccLevel("BASIC")));
                Assert.True(read.FindAccLevel("viewer").ReadOnlyAccess);
                Assert.Null(read.FindAccLevel("Admin"));
            }
            finally
            {
                // Removed even on failure, so the next run's first LoadXML still finds no file.
                File.Delete(permsfile);
            }
        }

        [Fact]
        public void BuiltInLevelsGrantMoreAsTheyRise()
        {
            AccessLevel level = new AccessLevel();
            level.ApplyLevel1();
            Assert.True(level.ReadOnlyAccess);
            Assert.False(level.AcceptDocument);
            // ApplyLevel2 must clear the read-only flag that ApplyLevel1 set on the same object,
            // so each call overwrites flags rather than only adding grants.
            level.ApplyLevel2();
            Assert.Equal(new[] { false, true, false }, new[] { level.ReadOnlyAccess, level.AcceptDocument, level.DeleteDocument });
            // Level 4 adds delete and reprocess but still withholds administration; only
            // ApplyFullControl grants it, along with template management.
            level.ApplyLevel4();
            Assert.Equal(new[] { true, true, false }, new[] { level.DeleteDocument, level.ReprocessDocument, level.AdministrationAccess });
            level.ApplyFullControl();
            Assert.True(level.AdministrationAccess && level.TemplateManager && !level.ReadOnlyAccess);
        }

        [Fact]
        public void TagFileRoundTripDropsEmptyValues()
        {
            string file = Path.Combine(m_dir, "tags.txt");
            string err = "";
            // The value "ACME: North" holds a colon, so the reader must split each line at its
            // first colon only. The entry with an empty value is expected to vanish.
            List<Tag> tags = new List<Tag> { new Tag { Name = "Supplier", Value = "ACME: North" }, new Tag { Name = "Empty", Value = "" }, new Tag { Name = "Ref", Value = "42" } };
            Assert.True(new TagContainer("Batch1", tags).Write(file, ref err), err);

            TagContainer read = new TagContainer();
            Assert.True(read.Read(file, ref err), err);
            Assert.Equal("Batch1", read.Name);
            // TagsToString joins the name:value pairs with a newline and adds no newline after the
            // last one.
            Assert.Equal("Supplier:ACME: North\nRef:42", read.TagsToString(read));
        }

        [Fact]
        public void TagFileWithoutNameIsRejected()
        {
            string file = Path.Combine(m_dir, "noname.txt");
            // The first line is the container name; here it is empty, so the file is refused even
            // though a valid tag follows.
            File.WriteAllText(file, "\nSupplier:ACME\n");
            string err = "";
            Assert.False(new TagContainer().Read(file, ref err));
            Assert.Equal("Incorrect tag file format", err);
        }

        [Fact]
        public void PageListRoundTrip()
        {
            string file = Path.Combine(m_dir, "doc.dl");
            string err = "";
            DListBase list = new DListBase();
            // Page one has a front and a back side, page two only a front. Rotations and positions
            // differ, so a swap of sides would show.
            list.Pages.Add(new Page { FrontName = "p1.tif", FrontRotation = 1, FrontPosition = 1, BackName = "p2.tif", BackRotation = 3, BackPosition = 2 });
            list.Pages.Add(new Page { FrontName = "p3.tif", FrontRotation = 0, FrontPosition = 3 });
            Assert.True(list.Write(file, "Invoice 42", ref err), err);

            DListBase read = new DListBase();
            Assert.True(read.LoadPages(file, ref err), err);
            Assert.Equal("Invoice 42", read.Header);
            // Three sides: two from the first page and one from the second.
            Assert.Equal(3, read.GetSidesCount());
            Assert.Equal(new object[] { "p2.tif", 3, 2 }, new object[] { read.Pages[0].BackName, read.Pages[0].BackRotation, read.Pages[0].BackPosition });
            // A page written without a back side reads back with BackName null, not an empty
            // string.
            Assert.Equal(new object[] { "p3.tif", 3, null }, new object[] { read.Pages[1].FrontName, read.Pages[1].FrontPosition, read.Pages[1].BackName });
        }

        /// <summary>
        /// Each line breaks one rule of the page line format: a second field of 4, only two fields,
        /// and a non-numeric second field.
        /// </summary>
        [Theory]
        [InlineData("\"p1.tif\",4,\"\",0")]
        [InlineData("\"p1.tif\",0")]
        [InlineData("\"p1.tif\",x,\"\",0")]
        public void PageListLineOutOfRuleIsRejected(string line)
        {
            string file = Path.Combine(m_dir, "bad.dl");
            // A header line comes first, so the rejection comes from the page line alone.
            File.WriteAllText(file, "Header\n" + line + "\n");
            string err = "";
            Assert.False(new DListBase().LoadPages(file, ref err));
            Assert.Equal("Illegal data input to document list generator", err);
        }
    }
}
