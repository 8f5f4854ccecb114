// Stand-in for SQL Server's management objects (SMO) and the SQL Server instance behind them
// (Microsoft.SqlServer.Management.Smo.Server): the members part 003 calls.
// An instance is the folder $TELBETRA_SQLSTORE/<instance>/ (default: ~/.local/share/TelbetraSqlStore/<instance>/):
//   catalog.tsv  one line per database: name, data file (a SQLite file), log file (a plain statement log);
//   Data/        the files of databases made with CREATE DATABASE (on master);
//   logins.tsv   optional: user, password; when it exists, a SQL login (LoginSecure = false) must be listed there.

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    /// <summary>
    /// One server instance: its folder, its catalog of databases and its login check.
    /// </summary>
    public class Server
    {
        /// <exception cref="UnauthorizedAccessException">The SQL login is not in the instance's logins.tsv.</exception>
        public Server(ServerConnection serverConnection)
        {
            string store = Environment.GetEnvironmentVariable("TELBETRA_SQLSTORE");
            if (string.IsNullOrEmpty(store))
            {
                store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TelbetraSqlStore");
            }
            m_Connection = serverConnection;
            m_Folder = Path.Combine(store, serverConnection.ServerInstance.Replace('\\', Path.DirectorySeparatorChar));
            Directory.CreateDirectory(DataFolder);
            using (File.Open(Path.Combine(DataFolder, "master.mdf"), FileMode.OpenOrCreate))
            using (File.Open(Path.Combine(DataFolder, "master.ldf"), FileMode.OpenOrCreate))
            {
            }

            string logins = Path.Combine(m_Folder, "logins.tsv");
            if (!serverConnection.LoginSecure && File.Exists(logins)
                && !File.ReadAllLines(logins).Contains(serverConnection.UserName + "\t" + serverConnection.Password))
            {
                throw new UnauthorizedAccessException("Login failed for user '" + serverConnection.UserName + "'.");
            }
        }

        internal ServerConnection ConnectionContext
        {
            get
            {
                return m_Connection;
            }
        }

        internal string DataFolder
        {
            get
            {
                return Path.Combine(m_Folder, "Data");
            }
        }

        private string CatalogFile
        {
            get
            {
                return Path.Combine(m_Folder, "catalog.tsv");
            }
        }

        /// <summary>
        /// Returns { name, data file, log file } of a database, or null. master is always there.
        /// </summary>
        internal string[] FindDatabase(string name)
        {
            string[] entry = ReadCatalog().LastOrDefault(e => IsName(e[0], name));
            if (entry == null && IsName(name, "master"))
            {
                entry = new[] { "master", Path.Combine(DataFolder, "master.mdf"), Path.Combine(DataFolder, "master.ldf") };
            }
            return entry;
        }

        /// <summary>
        /// Enters a database into the catalog, or removes it when dataFile is null.
        /// </summary>
        internal void SetDatabase(string name, string dataFile, string logFile)
        {
            List<string[]> catalog = ReadCatalog();
            catalog.RemoveAll(e => IsName(e[0], name));
            if (dataFile != null)
            {
                catalog.Add(new[] { name, dataFile, logFile });
            }
            File.WriteAllLines(CatalogFile, catalog.Select(e => string.Join("\t", e)));
        }

        /// <exception cref="InvalidOperationException">Another database than owner uses the file.</exception>
        internal void CheckFileFree(string path, string owner)
        {
            string[] user = ReadCatalog().FirstOrDefault(e => !IsName(e[0], owner) && (e[1] == path || e[2] == path));
            if (user != null)
            {
                throw new InvalidOperationException("The file '" + path + "' is in use by database '" + user[0] + "'.");
            }
        }

        private List<string[]> ReadCatalog()
        {
            if (!File.Exists(CatalogFile))
            {
                return new List<string[]>();
            }
            return File.ReadAllLines(CatalogFile).Where(l => l.Length > 0).Select(l => l.Split('\t')).ToList();
        }

        private static bool IsName(string a, string b)
        {
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }

        private readonly ServerConnection m_Connection;
        private readonly string m_Folder;
    }
}
