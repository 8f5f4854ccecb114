/*
 * Runs a read-only consistency check on a named database through SMO and returns the messages the
 * check reports. The caller picks one of three depths with DatabaseValidationMode. Execute maps
 * each depth to a CheckTablesDataOnly or CheckTables call with no repair and with informational
 * messages suppressed. Disposal only forwards to the base class.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;

namespace Telbetra.Framework.Data.Management
{
    /// <summary>
    /// Chooses which check Execute runs: table data only, data together with indexes, or physical
    /// structure only.
    /// </summary>
    public enum DatabaseValidationMode
    {
        DataOnly,
        DataAndIndexes,
        PhysicalOnly
    }

    public class DatabaseValidation : Database
    {
        public DatabaseValidation(DatabaseValidation other)
            : base(other)
        {
        }

        public DatabaseValidation(DatabaseServerLogin login)
            : base(login)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
                base.Dispose(false);
        }

        /// <summary>
        /// Throws on a null name; otherwise the name is handed to SMO unchanged as the database to
        /// check.
        /// </summary>
        public StringCollection Execute(string logicalDatabaseName, DatabaseValidationMode mode)
        {
            Debug.Assert(null != logicalDatabaseName, "logicalDatabaseName != nullptr");

            if (null == logicalDatabaseName)
                throw new System.ArgumentNullException("logicalDatabaseName");

            var serverConnection = new ServerConnection(Login.ServerInstance, Login.UserName, Login.Password);
            serverConnection.LoginSecure = Login.LoginSecure;
            serverConnection.ConnectTimeout = Login.ConnectionTimeout;
            // A value of 0 lets a full check run without a statement time limit.
            serverConnection.StatementTimeout = 0;

            var database = new Microsoft.SqlServer.Management.Smo.Database(new Microsoft.SqlServer.Management.Smo.Server(serverConnection), logicalDatabaseName);
            // Starts empty, so a mode value outside the enum matches no case and returns an empty
            // collection rather than null.
            var result = new StringCollection();

            switch (mode)
            {
                case DatabaseValidationMode.DataOnly:
                    {
                        // With RepairStructure.None the check only reports. The database is never
                        // modified. AllErrorMessages reports every error, while
                        // NoInformationMessages drops the informational lines.
                        result = database.CheckTablesDataOnly(
                            RepairOptions.AllErrorMessages | RepairOptions.NoInformationMessages,
                            RepairStructure.None);

                        break;
                    }
                case DatabaseValidationMode.DataAndIndexes:
                    {
                        // RepairType.None with RepairStructure.None checks indexes as well as data
                        // and leaves the database unchanged.
                        result = database.CheckTables(
                            RepairType.None,
                            RepairOptions.AllErrorMessages | RepairOptions.NoInformationMessages,
                            RepairStructure.None);

                        break;
                    }
                case DatabaseValidationMode.PhysicalOnly:
                    {
                        // RepairStructure.PhysicalOnly narrows the check to the physical
                        // structure, and RepairType.None still prevents any repair.
                        result = database.CheckTables(
                            RepairType.None,
                            RepairOptions.AllErrorMessages | RepairOptions.NoInformationMessages,
                            RepairStructure.PhysicalOnly);

                        break;
                    }
            }

            // Each entry is one message line from the check; with informational messages off, only
            // error output remains.
            return result;
        }
    }
}
