// Stand-in for SQL Server's management objects (SMO), connection layer (Microsoft.SqlServer.Management.Common):
// the members part 003 calls. There is no network: the "server" is a folder of SQLite files (see Server.cs).

using System;
using System.Data.SqlClient;
using System.Reflection;

namespace Microsoft.SqlServer.Management.Common
{
    /// <summary>
    /// Carries a notice of the server (completion of a backup or restore).
    /// </summary>
    public class ServerMessageEventArgs : EventArgs
    {
        public ServerMessageEventArgs(string message)
        {
            m_Message = message;
        }

        /// <summary>
        /// The text of the notice.
        /// </summary>
        public string Message
        {
            get
            {
                return m_Message;
            }
        }

        private readonly string m_Message;
    }

    public delegate void ServerMessageEventHandler(object sender, ServerMessageEventArgs e);

    /// <summary>
    /// The credentials and settings for one server instance. The login is checked when a Server is made from it.
    /// </summary>
    public class ServerConnection
    {
        public ServerConnection(string serverInstance, string userName, string password)
        {
            m_ServerInstance = serverInstance;
            m_UserName = userName;
            m_Password = password;
        }

        public bool LoginSecure { get; set; }

        /// <summary>
        /// Seconds; there is no network to wait for.
        /// </summary>
        public int ConnectTimeout { get; set; }

        /// <summary>
        /// Seconds; 0 = no limit.
        /// </summary>
        public int StatementTimeout { get; set; }

        /// <summary>
        /// Raised for each informational message of a statement, such as "(2 row(s) affected)".
        /// </summary>
        public event SqlInfoMessageEventHandler InfoMessage;

        internal string ServerInstance
        {
            get
            {
                return m_ServerInstance;
            }
        }

        internal string UserName
        {
            get
            {
                return m_UserName;
            }
        }

        internal string Password
        {
            get
            {
                return m_Password;
            }
        }

        /// <summary>
        /// SqlInfoMessageEventArgs has no public constructor: it is built around a SqlException with an empty error list,
        /// whose Message is the text.
        /// </summary>
        internal void RaiseInfoMessage(string message)
        {
            SqlInfoMessageEventHandler handler = InfoMessage;
            if (handler == null)
            {
                return;
            }
            const BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
            object errors = Activator.CreateInstance(typeof(SqlErrorCollection), true);
            object exception = Activator.CreateInstance(typeof(SqlException), flags, null, new object[] { message, errors, null, Guid.Empty }, null);
            handler(this, (SqlInfoMessageEventArgs)Activator.CreateInstance(typeof(SqlInfoMessageEventArgs), flags, null, new object[] { exception }, null));
        }

        private readonly string m_ServerInstance;
        private readonly string m_UserName;
        private readonly string m_Password;
    }
}
