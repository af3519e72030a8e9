/*
 * Tests the fax client's request-file reader, the local .pbg group store and the system phone book
 * through the business classes. The first two facts run in the test process on temporary files and
 * folders, which they delete themselves. SystemJob runs in a child process started by Host.Run and
 * needs the server connection from Host.Connect. Its fact then compares the name=value lines that
 * SystemJob printed, in order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using Xunit;

namespace SolviFen.Tests
{
    /// <summary>Request files and the local (.pbg) and system phone books through the business classes.</summary>
    public class PhoneBookTests
    {
        [Fact]
        public void LoadRequestFile_ReadsTitleAndOneFaxPerRecord()
        {
            string file = Path.GetTempFileName();
            // As the assertions read it, the first record gives Alice, cover file default, two
            // attachments and a send time read day first, then month, then two-digit year. The
            // second record, ended by x, gives Bob with no cover and SendNow false.
            File.WriteAllText(file, "REQ:1.1\r\n:Price list\r\ncAlice\r\nn555 0001\r\nhdefault\r\n+a.tif\r\n+b.txt\r\nd05/03/24\r\nt09:30\r\n-\r\ncBob\r\nn555 0002\r\nx\r\n");
            FaxQueue queue = new FaxBC().LoadRequestFile(file);
            File.Delete(file);
            // The title line after the ':' goes into the static SolviFenConstants.FaxSendTitle
            // rather than into the queue, so the value is shared by everything in the process.
            Assert.Equal("Price list", SolviFenConstants.FaxSendTitle);
            Assert.Equal(2, queue.Count);
            Assert.Equal(new object[] { "Alice", "555 0001", true, "default", 2, true, new DateTime(2024, 3, 5, 9, 30, 0) },
                new object[] { queue[0].ToName, queue[0].Phone, queue[0].Cover, queue[0].CoverFile, queue[0].Attachments.Count, queue[0].SendNow,
                    new DateTime(queue[0].Year, queue[0].Month, queue[0].Day, queue[0].Hour, queue[0].Minute, 0) });
            Assert.Equal(new object[] { "Bob", false, false }, new object[] { queue[1].ToName, queue[1].Cover, queue[1].SendNow });
        }

        [Fact]
        public void LocalGroup_IsSavedAndRead_DuplicatesByNicknameIgnoringCase_GroupsByFullName()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            PhoneBookGroupBC bc = new PhoneBookGroupBC();
            // The group is written into the new, empty folder as Sales.pbg, so GetByDirectory
            // finds just this one group there.
            PhoneBookGroup group = new PhoneBookGroup(0, folder, "Sales.pbg");
            group.AddressContacts.Add(new AddressContact("bob", "Bob Smith", "Acme", "555 0001"));
            bc.Update(group);
            List<PhoneBookGroup> read = bc.GetByDirectory(folder);
            Directory.Delete(folder, true);
            Assert.Equal(new[] { "Sales.pbg:bob,Bob Smith,Acme,555 0001" }, read.ConvertAll(g => g.PBGName + ":" + g.AddressContacts[0].NickName + ","
                + g.AddressContacts[0].Name + "," + g.AddressContacts[0].Company + "," + g.AddressContacts[0].FaxNo).ToArray());
            // Duplicates are matched by nickname with case ignored: BOB matches bob, bobby does
            // not, and a contact with a null nickname is not a duplicate.
            Assert.True(bc.IsDuplicateAddressContacts(new AddressContact("BOB", "", "", ""), read[0]));
            Assert.False(bc.IsDuplicateAddressContacts(new AddressContact("bobby", "", "", ""), read[0]));
            Assert.False(bc.IsDuplicateAddressContacts(new AddressContact(null, "Fax Recipient", "", "555 0002"), read[0]));
            // Group existence compares the .pbg name with case kept, so sales.pbg is not taken for
            // Sales.pbg.
            Assert.True(bc.IsPhoneBookGroupExisted(read, group));
            Assert.False(bc.IsPhoneBookGroupExisted(read, new PhoneBookGroup(0, folder, "sales.pbg")));
        }

        /// <summary>
        /// Runs in the child process. Insert prints 0 for the new nickname bob and 1 for BOB, which
        /// clashes with it. Update finds bob by nickname and replaces company and fax number.
        /// Delete needs only the nickname.
        /// </summary>
        public static void SystemJob(string[] args)
        {
            Host.Connect();
            AddressContactBC bc = new AddressContactBC();
            Host.Print("add", bc.Insert(new AddressContact("bob", "Bob Smith", "Acme", "555 0001")));
            Host.Print("add again", bc.Insert(new AddressContact("BOB", "Robert", "", "555 0009")));
            Host.Print("edit", bc.Update(new AddressContact("bob", "Bob Smith", "Acme Ltd", "555 0002")));
            // Search("") lists the stored contacts; only bob is there after the refused insert, so
            // one line, tagged CT0, is printed.
            foreach (AddressContact contact in bc.Search(""))
                Host.Print(contact.Tag, contact.NickName + ":" + contact.Name + ":" + contact.Company + ":" + contact.FaxNo);
            Host.Print("delete", bc.Delete(new AddressContact("bob", "", "", "")));
            // GetAll's Length of 0 shows that Delete by nickname alone removed the contact.
            Host.Print("left", bc.GetAll().Length);
        }

        [Fact]
        public void SystemPhoneBook_AddsEditsAndDeletes_RefusesATakenNickname()
        {
            Assert.Equal(new[] { "add=0", "add again=1", "edit=1", "CT0=bob:Bob Smith:Acme Ltd:555 0002", "delete=1", "left=0" },
                Host.Run("PhoneBookTests.SystemJob"));
        }
    }
}
