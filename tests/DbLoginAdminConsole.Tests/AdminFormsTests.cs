/*
 * Runs each job in AdminJobs through Run and checks the lines it prints, each a key and a value
 * joined by '='. Tests match whole lines or lines at fixed positions, so the order in which a job
 * prints matters.
 */
using System.Collections.Generic;
using Xunit;
using static DbLoginAdminConsole.Tests.ConsoleTests;

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// The administration dialogs on a fresh sign-in store, each job run by the host (AdminJobs).
    /// </summary>
    public class AdminFormsTests
    {
        [Fact]
        public void UserDetails_AddEditDeleteInternalUser()
        {
            List<string> lines = Run("AdminJobs.UserDetails");
            Assert.Contains("row=jdoe jdoe@example.org DbLogin user", lines);
            Assert.Contains("forename=Jane", lines);
            // After the delete, only the two users that SignIn creates are left, followed by the
            // dialog's result.
            Assert.Equal(new[] { "row=admin", "row=default_user", "result=OK" }, lines.GetRange(lines.Count - 3, 3).ToArray());
        }

        [Fact]
        public void UserDetails_LevelTypedOverZeroIsStored()
        {
            List<string> lines = Run("AdminJobs.UserLevel");
            // The typed level shows in the grid row and is read back as stored.
            Assert.Contains("row=erin 7", lines);
            Assert.Equal("stored=7", lines[lines.Count - 1]);
        }

        [Fact]
        public void PasswordSettings_MixedValuesStayPerUser_SetValuesApplyToAll()
        {
            List<string> lines = Run("AdminJobs.PasswordSettings");
            // Only never-expires was set, so it applies to both users; must-change was left
            // indeterminate and keeps each user's own value, true for the user that AddUser made
            // with MustChange set.
            Assert.Equal(new[] { "shown=Indeterminate Indeterminate Unchecked", "admin=True False False", "jdoe=True True False" }, lines.ToArray());
        }

        [Fact]
        public void PasswordRules_MoreGroupsThanLengthRefused_ThenSaved()
        {
            List<string> lines = Run("AdminJobs.PasswordRules");
            // A non-empty error text means that a minimum length of 2 was refused for 3 group
            // types.
            Assert.NotEqual("refused=", lines[0]);
            Assert.Equal("rules=a0g3m6r1", lines[1]);
        }

        [Fact]
        public void Environments_CopyRefusesExistingName_DeleteRefusesLiveAndInUse()
        {
            List<string> lines = Run("AdminJobs.Environments");
            // The lower-case name clashes with the existing Live environment.
            Assert.Equal("refused=An environment with this name already exists.", lines[0]);
            Assert.StartsWith("copied=DbLogin", lines[1]);
            Assert.EndsWith(" 1.0", lines[1]);
            // The boxes follow the delete loop over Live, Used and the copy; only the copy goes,
            // after a confirmation.
            Assert.Equal(new[] { "box=The environment has been copied.", "box=The Live environment cannot be deleted.",
                "box=Environment Used is in use and cannot be deleted.", "box=Are you sure you want to delete the selected items?",
                "box=The environment has been deleted.", "environments=Live,Used" }, lines.GetRange(2, 6).ToArray());
        }

        [Fact]
        public void Applications_ImportToPoolOnce_UpdateVersion()
        {
            List<string> lines = Run("AdminJobs.Applications");
            // A second import of a version already in the pool is refused.
            Assert.Equal(new[] { "box=The application has been imported.", "box=MyApp 1.0 has already been imported." }, lines.GetRange(0, 2).ToArray());
            Assert.StartsWith("box=The file was not found.", lines[2]);
            // The update from 1.0 offers 2.0 and stores it.
            Assert.Equal(new[] { "row=MyApp 1.0", "row=MyApp 2.0", "current=1.0", "result=OK", "offered=MyApp 2.0", "version=2.0" }, lines.GetRange(3, 6).ToArray());
        }

        [Fact]
        public void UserSettings_DefaultLanguagePicked_TreeShowsItAndItIsStored()
        {
            Assert.Equal(new[] { "node=DefaultLanguage - French", "stored=fr-FR" }, Run("AdminJobs.Language").ToArray());
        }

        [Fact]
        public void Tokens_NoLicensedNamedTokens_AllocationRefused_LoggedOnUsersListed()
        {
            List<string> lines = Run("AdminJobs.Tokens");
            // The console's own token row has no named limit, so allocating even one is refused.
            Assert.Equal("row=DbLogin Admin Console 0 0 1", lines[0]);
            Assert.Equal("box=No more than 0 tokens can be allocated.", lines[1]);
            // The admin connection is listed once before and once after the rebuild and clean-up.
            Assert.Equal(2, lines.FindAll(l => l == "row=admin DbLogin Admin Console").Count);
        }

        [Fact]
        public void Tokens_LicensedNamedLimit_TwoAllocated_OneMoreRefused()
        {
            // The third user goes over the limit of 2; answering Cancel to the save prompt keeps
            // the dialog open, No closes it, and only the first two users hold a stored
            // allocation.
            Assert.Equal(new[] { "allocate=OK", "box=No more than 2 tokens can be allocated.", "box=Do you want to save your changes?",
                "kept=None", "box=Do you want to save your changes?", "one more=Cancel", "stored=admin 1024 1", "stored=jdoe 1024 1" }, Run("AdminJobs.NamedTokens").ToArray());
        }

        [Fact]
        public void Groups_AddGroupWithMember()
        {
            List<string> lines = Run("AdminJobs.Groups");
            Assert.Equal("users=admin,default_user,jdoe", lines[0]);
            // The new group holds the one member added to it, in version 2 groups XML.
            Assert.Equal("groups=<GROUPS><VERSION>2</VERSION><GROUP><NAME>Clerks</NAME><U>jdoe</U></GROUP></GROUPS>", lines[1]);
        }

        [Fact]
        public void Plugins_NoFolderOrNoExtension_LoadsNothing()
        {
            // No extension loads, with the folder as it is or with a library that holds none.
            Assert.Equal(new[] { "extensions=0" }, Run("AdminJobs.Plugins").ToArray());
            Assert.Equal(new[] { "extensions=0" }, Run("AdminJobs.Plugins", "dll").ToArray());
        }
    }
}
