/*
 * Runs an arbitrary SQL batch against a named database through SMO and turns every returned result
 * set into comma-and-tab separated text. Informational messages the server raises during the run
 * are caught by an event handler into a shared buffer and appended after the rows. The buffer is
 * therefore cleared at the start and end of each call. Disposal only forwards to the base class.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Text;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;

namespace Telbetra.Framework.Data.Management
{
    public class DatabaseStatement : Database
    {
        /// <summary>
        /// Written by the callback and read by Execute, so it should only ever hold the messages of
        /// the call in progress.
        /// </summary>
        private StringBuilder m_Messages = new StringBuilder();

        public DatabaseStatement(DatabaseStatement other)
            : base(other)
        {
        }

        public DatabaseStatement(DatabaseServerLogin login)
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
        /// Returns all rows, then a blank line, the captured messages and a final line break. An
        /// empty columnHeader suppresses headers, while a null argument throws.
        /// </summary>
        public string Execute(string logicalDatabaseName, string sqlCommand, string columnHeader)
        {
            Debug.Assert(null != logicalDatabaseName, "logicalDatabaseName != nullptr");

            if (null == logicalDatabaseName)
                throw new System.ArgumentNullException("logicalDatabaseName");

            Debug.Assert(null != sqlCommand, "sqlCommand != nullptr");

            if (null == sqlCommand)
                throw new System.ArgumentNullException("sqlCommand");

            Debug.Assert(null != columnHeader, "columnHeader != nullptr");

            if (null == columnHeader)
                throw new System.ArgumentNullException("columnHeader");

            m_Messages.Clear();

            var serverConnection = new ServerConnection(Login.ServerInstance, Login.UserName, Login.Password);
            serverConnection.LoginSecure = Login.LoginSecure;
            serverConnection.ConnectTimeout = Login.ConnectionTimeout;
            // A value of 0 removes the statement time limit, so long batches are not cut off.
            serverConnection.StatementTimeout = 0;

            var server = new Microsoft.SqlServer.Management.Smo.Server(serverConnection);
            var result = new StringBuilder();

            // Subscribed before the batch runs so that messages raised inside ExecuteWithResults
            // reach m_Messages.
            serverConnection.InfoMessage += new SqlInfoMessageEventHandler(InfoMessageEventHandlerCallback);

            foreach (DataTable table in new Microsoft.SqlServer.Management.Smo.Database(server, logicalDatabaseName).ExecuteWithResults(sqlCommand).Tables)
            {
                var rows = table.Rows.Count;
                var cols = table.Columns.Count;

                // The header is repeated before each table with at least one row and one column,
                // so empty result sets get no header.
                if (false == String.IsNullOrEmpty(columnHeader) && 0 < rows && 0 < cols)
                {
                    result.AppendLine(columnHeader);
                }

                foreach (DataRow row in table.Rows)
                {
                    for (int c = 0; c < cols; c++)
                    {
                        // Example: a three-column row of 1, "x" and DBNull becomes "1,\tx,\t",
                        // because DBNull prints as an empty string.
                        result.Append(row[c]);

                        if (c < cols - 1)
                        {
                            result.Append(",\t");
                        }
                    }

                    result.AppendLine();
                }
            }

            result.AppendLine();
            result.Append(m_Messages);
            result.AppendLine();

            // Cleared again so the buffer does not keep this call's messages until the next call.
            m_Messages.Clear();

            return result.ToString();
        }

        private void InfoMessageEventHandlerCallback(object sender, SqlInfoMessageEventArgs e)
        {
            m_Messages.AppendLine(e.Message);
        }
    }
}
