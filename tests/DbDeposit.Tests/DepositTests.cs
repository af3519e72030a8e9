/*
 * Runs end-to-end tests of a document-deposit program and its archive library. Each test gets new
 * temporary sign-in and archive stores, starts the test host as a separate process with
 * command-line switches, and then checks the tagged lines the host prints and the documents
 * written to the archive's XML file. The store paths reach the host through environment variables
 * that the constructor sets and the child process inherits. Other tests drive the library in this
 * process instead. They connect to the archive on the port the switches name and check tag-file
 * reading and writing, field validation and server lookups.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using DbArchiveLib;
using SyriRia;
using Xunit;

namespace DbDeposit.Tests
{
    /// <summary>
    /// Each test works on a fresh sign-in store (admin / admin, with the DbArchive application in Live) and
    /// a fresh archive store (the document types shipped with the archive stand-in); the program's jobs run
    /// in the host program, the library's rules in this process.
    /// </summary>
    public class DepositTests : IDisposable
    {
        /// <summary>
        /// A new GUID per test instance keeps each test's stores apart, so no test sees another's
        /// documents or settings.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "DbDepositTests" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Sets the store variables before any sign-in call, so both this process and every host it
        /// starts use the stores in this test's folder.
        /// </summary>
        public DepositTests()
        {
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(folder, "login"));
            Environment.SetEnvironmentVariable("DBARCHIVE_STORE", Path.Combine(folder, "archive"));
            // The setup calls sit between the logon and the logoff, so the user's session is
            // closed again before any host process signs in.
            DbLoginIf.StartIF();
            DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            DbLoginIf.DbCSInternalLogon("admin", "admin");
            DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive");
            DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbArchive", "<DbArchive />");
            DbLoginIf.DbCSLogoff();
        }

        public void Dispose()
        {
            // Recursive delete removes both stores and every file written into the folder.
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Writes into the test folder and returns the full path, so a name used twice (such as
        /// doc.tag) is overwritten by the later call.
        /// </summary>
        private string Write(string name, string text)
        {
            string path = Path.Combine(folder, name);
            File.WriteAllText(path, text);
            return path;
        }

        private List<string> Run(params string[] args)
        {
            // Starts this test assembly's host executable. Under Mono the path goes to the mono
            // launcher as the first argument; otherwise the executable runs directly.
            string self = new Uri(typeof(Host).Assembly.CodeBase).LocalPath;
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Each switch is wrapped in double quotes and the switches are joined by spaces, so
            // values with spaces such as "Acme Ltd" stay one argument.
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + "\"" + string.Join("\" \"", args) + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            // The host's own folder is the working directory, so relative paths the program opens
            // resolve beside the executable.
            psi.WorkingDirectory = Path.GetDirectoryName(self);
            List<string> lines = new List<string>();
            using (Process p = Process.Start(psi))
            {
                // Standard output is read to its end before WaitForExit, so the child never blocks
                // on a full pipe. Only lines with the host's tag prefixes are kept, which makes
                // whole-list equality checks possible.
                for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                    if (line.StartsWith("exit=") || line.StartsWith("box=") || line.StartsWith("window=") || line.StartsWith("status=") || line.StartsWith("doctype=") || line.StartsWith("session="))
                        lines.Add(line);
                p.WaitForExit();
            }
            return lines;
        }

        /// <summary>The archive's documents as "TYPE NAME=value ..." lines.</summary>
        private List<string> Archive()
        {
            List<string> documents = new List<string>();
            // The archive file exists only after something has been archived, so an empty list
            // means nothing was deposited.
            string path = Path.Combine(Path.Combine(folder, "archive"), "archive.xml");
            if (!File.Exists(path))
                return documents;
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(path);
            foreach (System.Xml.XmlElement document in doc.SelectNodes("//DOCUMENT"))
            {
                // Builds one line per document from its type and its non-ARCH_ tags in file order,
                // e.g. "INVOICE INVOICE_NO=A-100 ... pages=1" for one dropped file.
                string line = document.GetAttribute("type");
                foreach (System.Xml.XmlElement tag in document.SelectNodes("TAG"))
                    if (!tag.GetAttribute("name").StartsWith("ARCH_"))
                        line += " " + tag.GetAttribute("name") + "=" + tag.InnerText;
                documents.Add(line + " pages=" + document.SelectNodes("PAGE").Count);
            }
            return documents;
        }

        private string[] Switches(string tags)
        {
            // Tests replace switches by index: 0 is -i, 1 the tag file, 2 the server, 5 the
            // password and 6 the body file. This order must stay fixed. Substring(2) on an entry
            // strips the two-letter prefix to get the path back.
            return new[] { "-i0", "-t" + Write("doc.tag", tags), "-slocalhost", "-o31417", "-uadmin", "-padmin", "-b" + Write("doc.txt", "scanned text"), "-yTXT" };
        }

        [Fact]
        public void SilentDeposit_LandsInTheArchiveWithItsTags()
        {
            // A silent run prints only its exit line, with no window and no message box.
            Assert.Equal(new[] { "exit=0" }, Run(Switches("INVOICE\nINVOICE_NO:A-100\nSUPPLIER:Acme Ltd\nINVOICE_DATE:05/03/2024\nAMOUNT:125.50\n")));
            Assert.Equal(new[] { "INVOICE INVOICE_NO=A-100 SUPPLIER=Acme Ltd INVOICE_DATE=05/03/2024 AMOUNT=125.50 pages=1" }, Archive());
        }

        [Fact]
        public void SilentDeposit_BadTagValue_IsRefused()
        {
            string[] args = Switches("INVOICE\nINVOICE_NO:A-101\nSUPPLIER:Acme Ltd\nINVOICE_DATE:31/02/2024\nAMOUNT:125.50\n");
            Assert.Equal(new[] { "exit=-9" }, Run(new List<string>(args) { "-x3" }.ToArray()));
            Assert.Empty(Archive());
            // args[1] and args[6] are the tag and body files, checked by the paths written in
            // Switches.
            Assert.True(File.Exists(args[1].Substring(2)));   // -x erases nothing that was not deposited
            Assert.True(File.Exists(args[6].Substring(2)));
            args[0] = "-i2";    // batch: the lookup's refusal ends the silent run, and the window opens
            Assert.Equal(new[] { "window=DbArchive Deposit", "box=Documents have not been deposited.", "exit=-100" }, Run(args));
            Assert.Empty(Archive());
        }

        [Fact]
        public void WindowDeposit_RefusesABadValue_ThenArchivesTheDroppedFileWithTheValuesTyped()
        {
            // The server is asked for (and the reconnect confirmed) only while no earlier run has stored it.
            Assert.Equal(new[] { "window=DbArchive Deposit", "status=The document failed. Validation reported: One or more fields have failed validation",
                "box=The document has been archived.", "status=The tags are valid.", "exit=0" },
                Run("--drop=" + Write("contract.txt", "signed contract"), "--fill=CONTRACT_NO=9|PARTY=Acme Ltd|START_DATE=31/31/2024;START_DATE=05/05/2024", "-dCONTRACT")
                .FindAll(line => !line.EndsWith("reconnect?")));
            // Only the second fill part's START_DATE reaches the archive, stored as 5/5/2024.
            // CONTRACT_VALUE, which was never typed, is stored as 0.
            Assert.Equal(new[] { "CONTRACT CONTRACT_NO=9 PARTY=Acme Ltd START_DATE=5/5/2024 CONTRACT_VALUE=0 pages=1" }, Archive());
        }

        [Fact]
        public void WindowDeposit_UnderACommaDecimalLocale_StoresTheAmountTyped()
        {
            string locale = Environment.GetEnvironmentVariable("LC_ALL");
            // The host process inherits this variable, so only the child program runs under the
            // comma-decimal culture.
            Environment.SetEnvironmentVariable("LC_ALL", "de_DE.UTF-8");    // the program's culture: German, a decimal comma
            try
            {
                Assert.Contains("box=The document has been archived.",
                    Run("--drop=" + Write("invoice.txt", "invoice"), "--fill=INVOICE_NO=A-104|SUPPLIER=Acme Ltd|INVOICE_DATE=05/03/2024|AMOUNT=125,50", "-dINVOICE"));
            }
            finally
            {
                // Restored in finally, so a failed run does not leave the locale set for later
                // tests.
                Environment.SetEnvironmentVariable("LC_ALL", locale);
            }
            // The typed "125,50" comes back as 125.50, and the untyped VAT_RATE as 0.
            Assert.Equal(new[] { "INVOICE INVOICE_NO=A-104 SUPPLIER=Acme Ltd INVOICE_DATE=5/3/2024 AMOUNT=125.50 VAT_RATE=0 pages=1" }, Archive());
        }

        [Fact]
        public void WindowDeposit_AfterAnEnvironmentChange_ConnectsTheTypePickedFromTheNewList()
        {
            // A second environment, Test, gets the same application and settings, so the host's
            // switch to Test can sign in there.
            DbLoginIf.DbCSInternalLogon("admin", "admin");
            DbLoginIf.DbCSAddEnvironment("Test");
            DbLoginIf.DbCSAddApplicationToEnvironment("Test", "DbArchive");
            DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Test", "DbArchive", "<DbArchive />");
            DbLoginIf.DbCSLogoff();
            // -dINVOICE selects INVOICE at start, so doctype=LETTER shows that the type picked
            // from the reloaded list is the one connected.
            Assert.Contains("doctype=LETTER", Run("--reload=" + LetterFirst(), "-dINVOICE"));
        }

        [Fact]
        public void WindowDeposit_AfterAServerChangeInSettings_ConnectsTheTypePickedFromTheNewList()
        {
            Assert.Contains("doctype=LETTER", Run("--server=" + LetterFirst(), "-dINVOICE"));
        }

        /// <summary>The shipped document types with LETTER listed first, saved in the test folder.</summary>
        private string LetterFirst()
        {
            // Starts from the type list shipped beside the test assembly.
            System.Xml.XmlDocument types = new System.Xml.XmlDocument();
            types.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbArchiveTypes.xml"));
            // InsertBefore on a node already in the document moves it, so LETTER becomes the first
            // DOCUMENTTYPE and no copy is left behind.
            types.DocumentElement.InsertBefore(types.DocumentElement.SelectSingleNode("DOCUMENTTYPE[@name='LETTER']"), types.DocumentElement.SelectSingleNode("DOCUMENTTYPE"));
            string reordered = Path.Combine(folder, "types.xml");
            types.Save(reordered);
            return reordered;
        }

        [Fact]
        public void WindowDeposit_AfterPickingATypeWithFewerFields_MarksTheFailedValidation()
        {
            // The archive's LETTER has no RECIPIENT, so it has one row fewer than INVOICE, and needs a SENDER. INVOICE's
            // last row is clicked, then LETTER picked and archived with no value typed.
            System.Xml.XmlDocument types = new System.Xml.XmlDocument();
            // The edited type list goes into this test's archive store before the run, so the
            // program loads it in place of the shipped list.
            types.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbArchiveTypes.xml"));
            System.Xml.XmlElement letter = (System.Xml.XmlElement)types.SelectSingleNode("//DOCUMENTTYPE[@name='LETTER']");
            letter.RemoveChild(letter.SelectSingleNode("FIELD[@name='RECIPIENT']"));
            ((System.Xml.XmlElement)letter.SelectSingleNode("FIELD[@name='SENDER']")).SetAttribute("required", "1");
            Directory.CreateDirectory(Path.Combine(folder, "archive"));
            types.Save(Path.Combine(Path.Combine(folder, "archive"), "DbArchiveTypes.xml"));
            // "--fill=" leaves one empty part after the split on ';', so Archive is clicked once
            // with no value typed.
            Assert.Contains("status=The document failed. Validation reported: One or more fields have failed validation",
                Run("--click=6:2", "--drop=" + Write("letter.txt", "letter"), "--fill=", "-dINVOICE"));
        }

        [Fact]
        public void WindowDeposit_DroppedPlainText_IsRejected()
        {
            // Dropped text prints no box and no status, so the drop makes no deposit and asks
            // nothing.
            Assert.Equal(new[] { "window=DbArchive Deposit", "exit=0" },
                Run("--text=plain text", "-dINVOICE").FindAll(line => !line.EndsWith("reconnect?")));
        }

        [Fact]
        public void WindowDeposit_ExitAnsweredNo_KeepsTheSignInSession()
        {
            // In --keep mode the host answers No to the exit question, so the sign-in session must
            // still be open afterwards.
            Assert.Contains("session=open", Run("--keep=" + Write("kept.txt", "kept"), "-dINVOICE"));
        }

        [Fact]
        public void SilentDeposit_ExitCodes()
        {
            string[] args = Switches("INVOICE\nINVOICE_NO:A-102\n");
            // Each step changes one switch and restores the one changed before it. The missing
            // body path set for -v0 is still in place for the last run.
            args[5] = "-pwrong";
            Assert.Equal(new[] { "exit=-1" }, Run(args));
            args[5] = "-padmin";
            args[2] = "-sarchive.example.com";
            Assert.Equal(new[] { "exit=-5" }, Run(args));
            args[2] = "-slocalhost";
            args[6] = "-b" + Path.Combine(folder, "missing.txt");
            Assert.Equal(new[] { "exit=-9" }, Run(new List<string>(args) { "-v0" }.ToArray()));
            args[1] = "-t" + Write("other.tag", "NO_SUCH_TYPE\n");
            Assert.Equal(new[] { "exit=-9" }, Run(args));
        }

        [Fact]
        public void TagFile_WriteDropsEmptyValues_ReadSplitsAtFirstColon()
        {
            string path = Path.Combine(folder, "tags.tag");
            string err = null;
            // SENDER's empty value is meant to be left out of the written file, which is why
            // Single is asserted after reading back.
            TagContainer written = new TagContainer("LETTER", new List<Tag> { new Tag { Name = "SUBJECT", Value = "Re: offer" }, new Tag { Name = "SENDER", Value = "" } });
            Assert.True(written.Write(path, ref err));
            TagContainer read = new TagContainer();
            Assert.True(read.Read(path, ref err));
            Assert.Equal("LETTER", read.Name);
            Assert.Single(read.Tags);
            Assert.Equal("SUBJECT", read.Tags[0].Name);
            // Only the first colon splits a line, so the value keeps its own ": ".
            Assert.Equal("Re: offer", read.Tags[0].Value);
            // An empty file has no type line, and Read reports the format error through err.
            File.WriteAllText(path, "");
            Assert.False(read.Read(path, ref err));
            Assert.Equal("Incorrect tag file format", err);
        }

        private DocumentDeposit Deposit(string doctype, string tags)
        {
            DbArchiveLib.DbDeposit archive = new DbArchiveLib.DbDeposit();
            // These library calls return nonzero on success. The port is the one given by -o31417.
            Assert.NotEqual(0, archive.RemoteConnect("localhost", 31417));
            int reason = 0;
            Assert.NotEqual(0, archive.RemoteLogOn("admin", "admin", ref reason));
            // The archive offers exactly three document types to the signed-in admin.
            Assert.Equal(3, archive.RemoteGetDocumentTypes());
            // Creates a deposit of the chosen type with an empty file list, so these tests cover
            // tags only.
            DocumentDeposit deposit = archive.CreateDepositSet(null, archive.SelectDocumentType(doctype), new List<string>());
            deposit.SetTags(new TagContainerReader(tags));
            return deposit;
        }

        private class TagContainerReader : TagContainer
        {
            public TagContainerReader(string tags)
            {
                // Each line must contain a colon, because IndexOf would return -1 otherwise. The
                // callers' strings end without '\n', so the split yields no empty line.
                foreach (string line in tags.Split('\n'))
                    Tags.Add(new Tag { Name = line.Substring(0, line.IndexOf(':')), Value = line.Substring(line.IndexOf(':') + 1) });
            }
        }

        [Fact]
        public void ValidateTagDataFormat_MarksEachFieldByItsType()
        {
            DocumentDeposit deposit = Deposit("CONTRACT", "CONTRACT_NO:12a\nPARTY:Acme Ltd\nSTART_DATE:1/4/2024\nSIGNED_TIME:25:00\nCONTRACT_VALUE:10.005");
            // -20 is the result when at least one field fails. Status 1 marks a field that passed.
            Assert.Equal(-20, deposit.ValidateTagDataFormat());
            Assert.Equal("Value is not a whole number", deposit.FindTag("CONTRACT_NO").StatusMessage);
            Assert.Equal(1, deposit.FindTag("PARTY").Status);
            Assert.Equal(1, deposit.FindTag("START_DATE").Status);
            Assert.Equal("Value is not a time (hours:minutes)", deposit.FindTag("SIGNED_TIME").StatusMessage);
            Assert.Equal("Value is not a currency amount", deposit.FindTag("CONTRACT_VALUE").StatusMessage);
            Assert.Equal("One or more fields have failed validation", deposit.StatusMessage);
        }

        [Fact]
        public void ValidateTagDataFormat_RequiredAndLimits()
        {
            DocumentDeposit deposit = Deposit("INVOICE", "INVOICE_NO:A-1\nSUPPLIER:Acme Ltd\nAMOUNT:2000000\nVAT_RATE:20");
            Assert.Equal(-20, deposit.ValidateTagDataFormat());
            Assert.Equal("Required but not present", deposit.FindTag("INVOICE_DATE").StatusMessage);
            Assert.Equal("Value is more than 1000000", deposit.FindTag("AMOUNT").StatusMessage);
            Assert.Equal(1, deposit.FindTag("VAT_RATE").Status);
            // A deposit that holds only ARCH_ tags gets its own code, -10, not the field-failure
            // -20.
            Assert.Equal(-10, Deposit("INVOICE", "ARCH_USER:\nARCH_DATE:").ValidateTagDataFormat());
            // A LETTER with a non-ASCII subject and all required fields passes with 0.
            Assert.Equal(0, Deposit("LETTER", "SENDER:J. Smith\nSUBJECT:Résumé\nPAGES:3").ValidateTagDataFormat());
        }

        [Fact]
        public void Lookup_OffersTheValuesDeposited_AndServerValidationRefusesBadValues()
        {
            // Deposits a contract through the program first, so the server has a stored value to
            // offer.
            Assert.Equal(new[] { "exit=0" }, Run(Switches("CONTRACT\nCONTRACT_NO:7\nPARTY:Acme Ltd\nSTART_DATE:1/4/2024\n")));
            DocumentDeposit deposit = Deposit("CONTRACT", "CONTRACT_NO:7\nPARTY:");
            // The query fills the empty PARTY from the contract stored under number 7, and sets
            // Status to 1.
            Assert.True(deposit.ExexcuteQueryTransaction());
            Assert.Equal(1, deposit.Status);
            Assert.Equal("Acme Ltd", deposit.FindTag("PARTY").Value);
            deposit = Deposit("INVOICE", "INVOICE_NO:A-1\nSUPPLIER:\nINVOICE_DATE:1/4/2024\nAMOUNT:1");
            Assert.True(deposit.ExexcuteQueryTransaction());
            // The same stored value is offered for an invoice's empty SUPPLIER.
            Assert.Equal("Acme Ltd", deposit.FindTag("SUPPLIER").Value);
            deposit = Deposit("CONTRACT", "CONTRACT_NO:0\nPARTY:Acme Ltd\nSTART_DATE:1/4/2024");
            // ValidateData returns true here, while Status 0 and the message carry the server's
            // refusal, prefixed with the field's label.
            Assert.True(deposit.ValidateData());
            Assert.Equal(0, deposit.Status);
            Assert.Equal("Contract number: Value is less than 1", deposit.StatusMessage);
        }
    }
}
