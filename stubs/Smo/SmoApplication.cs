// Stand-in for SMO's SmoApplication.EnumAvailableSqlServers: the SQL Server instances come from the
// setting SQL_SERVER_INSTANCES (names separated by ';', "server" or "server\instance"), and only
// those on this machine (localhost, 127.0.0.1, ::1, ".", "(local)" or the machine name) are listed.
using System;
using System.Data;

namespace Microsoft.SqlServer.Management.Smo
{
    public static class SmoApplication
    {
        /// <summary>One row per instance: Name (server[\instance]), Server, Instance, IsClustered, Version, IsLocal.</summary>
        public static DataTable EnumAvailableSqlServers(bool localOnly)
        {
            var table = new DataTable("SqlServers");
            table.Columns.Add("Name", typeof(string));
            table.Columns.Add("Server", typeof(string));
            table.Columns.Add("Instance", typeof(string));
            table.Columns.Add("IsClustered", typeof(bool));
            table.Columns.Add("Version", typeof(string));
            table.Columns.Add("IsLocal", typeof(bool));
            string setting = Environment.GetEnvironmentVariable("SQL_SERVER_INSTANCES") ?? "";
            foreach (string entry in setting.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string name = entry.Trim();
                int slash = name.IndexOf('\\');
                string server = slash < 0 ? name : name.Substring(0, slash);
                if (!IsThisMachine(server)) continue;
                table.Rows.Add(name, server, slash < 0 ? "" : name.Substring(slash + 1), false, "", true);
            }
            return table;
        }

        private static bool IsThisMachine(string server)
        {
            foreach (string local in new[] { "localhost", "127.0.0.1", "::1", ".", "(local)", Environment.MachineName })
                if (string.Equals(server, local, StringComparison.OrdinalIgnoreCase)) return true;
            return false;
        }
    }
}
