/*
 * Checks two rules directly in this process, without the console. The schema test imports a schema
 * built from Schema into a fresh store, then asks SchemaValidation whether option values fit their
 * types. The filter test runs UserBC.FilterUser over a fixed user document with comma lists of
 * environments and applications, where -1 means all and 0 means none.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using SyriRia;
using Xunit;

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// The rules the user grid and the settings editor rest on, in this process.
    /// </summary>
    public class RuleTests
    {
        // Option values are elements of simple content (with the option's attributes), as the
        // validation reads them: an int, a string, a list of allowed colours and a length-limited code.
        private static readonly string Schema =
            "<xs:schema xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">" +
            "<xs:simpleType name=\"ColourType\"><xs:restriction base=\"xs:string\">" +
            "<xs:enumeration value=\"Red\" /><xs:enumeration value=\"Blue\" /></xs:restriction></xs:simpleType>" +
            "<xs:simpleType name=\"CodeType\"><xs:restriction base=\"xs:string\"><xs:maxLength value=\"8\" /></xs:restriction></xs:simpleType>" +
            "<xs:element name=\"Demo\"><xs:complexType><xs:sequence>" +
            "<xs:element name=\"USERDATA\"><xs:complexType><xs:sequence>" +
            Option("Pages", "xs:int") + Option("Title", "xs:string") + Option("Colour", "ColourType") + Option("Code", "CodeType") +
            "</xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:schema>";

        /// <summary>
        /// Builds one option element: Option("Pages", "xs:int") gives an element Pages whose text
        /// must be an int and which may carry a Description attribute.
        /// </summary>
        private static string Option(string name, string type)
        {
            return "<xs:element name=\"" + name + "\"><xs:complexType><xs:simpleContent><xs:extension base=\"" + type + "\">" +
                "<xs:attribute name=\"Description\" type=\"xs:string\" /></xs:extension></xs:simpleContent></xs:complexType></xs:element>";
        }

        [Fact]
        public void SchemaValidation_ChecksOptionValuesAgainstTheApplicationSchema()
        {
            // The store is chosen through this process's DBLOGIN_STORE variable, set before
            // StartIF and cleared again in finally.
            string store = Path.Combine(Path.GetTempPath(), "DbLoginAdminConsoleTests" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            try
            {
                DbLoginIf.StartIF();
                DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
                // 0 is success, so the schema for Demo version 1 is in the store before validation
                // reads it.
                Assert.Equal(0, DbLoginIf.ImportApplicationSchema("Demo", "1", Schema));
                SchemaValidation rules = new SchemaValidation("Demo", "1");
                Assert.True(rules.ValidateSchema("Pages", "12"));
                // "twelve" is not an xs:int.
                Assert.False(rules.ValidateSchema("Pages", "twelve"));
                Assert.True(rules.ValidateSchema("Colour", "Blue"));
                // Green is outside ColourType's enumeration of Red and Blue.
                Assert.False(rules.ValidateSchema("Colour", "Green"));
                // AB12 has 4 characters, within CodeType's maximum of 8.
                Assert.True(rules.ValidateSchema("Code", "AB12"));
                Assert.True(rules.ValidateSchema("Title", "anything"));
                // An option the schema does not name passes, while an application with no imported
                // schema fails a value that would otherwise fit.
                Assert.True(rules.ValidateSchema("NotInSchema", "x"));
                Assert.False(new SchemaValidation("Missing", "1").ValidateSchema("Pages", "12"));
            }
            finally
            {
                DbLoginIf.DisconnectFromDbLoginServer();
                Environment.SetEnvironmentVariable("DBLOGIN_STORE", null);
                if (Directory.Exists(store))
                    Directory.Delete(store, true);
            }
        }

        private static List<string> Filter(string envs, string apps)
        {
            // admin has DbLogin in Live; clerk has DbArchive in Test and a Live with no
            // application; typist has no environment at all.
            XmlDocument users = new XmlDocument();
            users.LoadXml("<USERS>" +
                "<USER><UID>1</UID><USERNAME>admin</USERNAME><LEVEL>32768</LEVEL><ADUSER>0</ADUSER><USERDATA><Live><DbLogin /></Live></USERDATA></USER>" +
                "<USER><UID>2</UID><USERNAME>clerk</USERNAME><LEVEL>0</LEVEL><ADUSER>0</ADUSER><USERDATA><Test><DbArchive /></Test><Live /></USERDATA></USER>" +
                "<USER><UID>3</UID><USERNAME>typist</USERNAME><LEVEL>0</LEVEL><ADUSER>0</ADUSER><USERDATA /></USER></USERS>");
            List<string> names = new List<string>();
            // The lists are split on commas, so "Test,0" means two entries.
            foreach (UserDataInfo user in new UserBC().FilterUser(users, new List<string>(envs.Split(',')), new List<string>(apps.Split(','))))
                names.Add(user.UserName);
            return names;
        }

        [Fact]
        public void UsersFilter_AllNoneEnvironmentAndApplication()
        {
            Assert.Equal(new[] { "admin", "clerk", "typist" }, Filter("-1", "-1"));
            // 0 as the environment keeps only users with no environment.
            Assert.Equal(new[] { "typist" }, Filter("0", "-1"));
            Assert.Equal(new[] { "clerk" }, Filter("Test", "-1"));
            Assert.Equal(new[] { "clerk" }, Filter("-1", "DbArchive"));
            // 0 as the application keeps clerk, whose Live has no application, as well as typist,
            // who has nothing.
            Assert.Equal(new[] { "clerk", "typist" }, Filter("-1", "0"));
            // clerk's Test holds DbArchive, not DbLogin, and admin's DbLogin is in Live, so no
            // user has both.
            Assert.Empty(Filter("Test", "DbLogin"));
        }
    }
}
