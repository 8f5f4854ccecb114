// Stand-in for SQL Server's management objects (SMO), Microsoft.SqlServer.Management.Smo.Database: statements and
// consistency checks (DBCC) as part 003 calls them, run on the database's SQLite file. Statements are in SQLite's
// dialect, not T-SQL; on master, CREATE DATABASE x and DROP DATABASE x manage the instance's catalog.

using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Microsoft.SqlServer.Management.Smo
{
    [Flags]
    public enum RepairOptions
    {
        None = 0,
        AllErrorMessages = 1,
        NoInformationMessages = 2
    }

    public enum RepairStructure
    {
        None,
        PhysicalOnly
    }

    public enum RepairType
    {
        None
    }

    /// <summary>
    /// One database of a server instance.
    /// </summary>
    public class Database
    {
        public Database(Server server, string name)
        {
            m_Server = server;
            m_Name = name;
        }

        /// <summary>
        /// Runs the statements and returns each result set as a table; the row counts go to the connection's InfoMessage.
        /// </summary>
        public DataSet ExecuteWithResults(string sqlCommand)
        {
            var result = new DataSet();
            Match match = s_CatalogStatement.Match(sqlCommand);
            if (match.Success && string.Equals(m_Name, "master", StringComparison.OrdinalIgnoreCase))
            {
                ChangeCatalog(match.Groups[1].Value.ToUpperInvariant(), match.Groups[2].Value);
                return result;
            }
            string[] files = Files();
            using (SqliteConnection connection = Open(files[1]))
            using (var command = new SqliteCommand(sqlCommand, connection))
            using (SqliteDataReader reader = command.ExecuteReader())
            {
                do
                {
                    if (reader.FieldCount > 0)
                    {
                        DataTable table = result.Tables.Add();
                        for (int c = 0; c < reader.FieldCount; c++)
                        {
                            table.Columns.Add(table.Columns.Contains(reader.GetName(c)) ? null : reader.GetName(c), typeof(object));
                        }
                        while (reader.Read())
                        {
                            var values = new object[reader.FieldCount];
                            reader.GetValues(values);
                            table.Rows.Add(values);
                        }
                        m_Server.ConnectionContext.RaiseInfoMessage("(" + table.Rows.Count + " row(s) affected)");
                    }
                }
                while (reader.NextResult());
                reader.Close();
                if (reader.RecordsAffected > 0)
                {
                    m_Server.ConnectionContext.RaiseInfoMessage("(" + reader.RecordsAffected + " row(s) affected)");
                }
            }
            // Unlike SQL Server, whose log file is a binary transaction log, this stub appends the
            // text of each statement that ran without throwing to the log file; catalog statements
            // on master are not logged.
            File.AppendAllText(files[2], sqlCommand + Environment.NewLine);
            return result;
        }

        /// <summary>
        /// Checks the data pages only (SQLite's quick_check, without the index-to-table cross-check).
        /// </summary>
        public StringCollection CheckTablesDataOnly(RepairOptions repairOptions, RepairStructure repairStructure)
        {
            return Check("quick_check", repairOptions);
        }

        /// <summary>
        /// Checks data and indexes (SQLite's integrity_check); RepairStructure.PhysicalOnly checks the pages only.
        /// Nothing is repaired.
        /// </summary>
        public StringCollection CheckTables(RepairType repairType, RepairOptions repairOptions, RepairStructure repairStructure)
        {
            return Check(repairStructure == RepairStructure.PhysicalOnly ? "quick_check" : "integrity_check", repairOptions);
        }

        private StringCollection Check(string pragma, RepairOptions repairOptions)
        {
            string dataFile = Files()[1];
            var result = new StringCollection();
            int limit = (repairOptions & RepairOptions.AllErrorMessages) != 0 ? int.MaxValue : 200;
            try
            {
                using (SqliteConnection connection = Open(dataFile))
                using (var command = new SqliteCommand("PRAGMA " + pragma + "(" + limit + ")", connection))
                using (SqliteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        if (reader.GetString(0) != "ok")
                        {
                            result.Add(reader.GetString(0));
                        }
                    }
                }
            }
            catch (SqliteException e)
            {
                // Here a check that fails to run, such as on a file that is not a SQLite database,
                // becomes one message in the result, while SMO throws.
                result.Add(e.Message);
            }
            if ((repairOptions & RepairOptions.NoInformationMessages) == 0)
            {
                result.Add("Check of database '" + m_Name + "' found " + result.Count + " error(s).");
            }
            return result;
        }

        private void ChangeCatalog(string verb, string name)
        {
            string[] files = m_Server.FindDatabase(name);
            if (verb == "CREATE")
            {
                if (files != null)
                {
                    throw new InvalidOperationException("Database '" + name + "' already exists.");
                }
                string dataFile = Path.Combine(m_Server.DataFolder, name + ".mdf");
                string logFile = Path.Combine(m_Server.DataFolder, name + ".ldf");
                m_Server.CheckFileFree(dataFile, name);
                m_Server.CheckFileFree(logFile, name);
                File.WriteAllBytes(dataFile, new byte[0]);
                File.WriteAllBytes(logFile, new byte[0]);
                m_Server.SetDatabase(name, dataFile, logFile);
            }
            else
            {
                if (files == null)
                {
                    throw new InvalidOperationException("Database '" + name + "' does not exist.");
                }
                File.Delete(files[1]);
                File.Delete(files[2]);
                m_Server.SetDatabase(name, null, null);
            }
        }

        private string[] Files()
        {
            string[] files = m_Server.FindDatabase(m_Name);
            if (files == null)
            {
                throw new InvalidOperationException("Database '" + m_Name + "' does not exist.");
            }
            return files;
        }

        private static SqliteConnection Open(string dataFile)
        {
            var connection = new SqliteConnection("Data Source=" + dataFile + ";FailIfMissing=True");
            connection.Open();
            return connection;
        }

        private static readonly Regex s_CatalogStatement = new Regex(@"^\s*(CREATE|DROP)\s+DATABASE\s+\[?([^\]\s;]+)\]?\s*;?\s*$", RegexOptions.IgnoreCase);

        private readonly Server m_Server;
        private readonly string m_Name;
    }
}
