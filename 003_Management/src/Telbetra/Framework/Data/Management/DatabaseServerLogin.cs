/*
 * Holds the credentials for one database server connection: instance name, user name, password and
 * whether a secure login is used. Values are fixed at construction because every setter is
 * private. The three string setters throw ArgumentNullException on null but accept empty strings.
 * The DEBUG define keeps Debug.Assert active in this file, so a null input asserts before the
 * throw. ToString yields user@instance, which Database.ToString returns.
 */
#define DEBUG

using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Telbetra.Framework.Data.Management
{
    public class DatabaseServerLogin : IDisposable
    {
        #region Constructors

        /// <summary>
        /// Copies through the validating setters, so a null other fails here and a copy of a valid
        /// login is itself valid; the strings are shared references, not duplicated.
        /// </summary>
        public DatabaseServerLogin([In] DatabaseServerLogin other)
        {
            m_LoginSecure = false;
            if (other == null)
            {
                Debug.Assert(false, "other != nullptr");
                throw new ArgumentNullException("other");
            }
            else
            {
                ServerInstance = other.ServerInstance;
                UserName = other.UserName;
                Password = other.Password;
                LoginSecure = other.LoginSecure;
            }
        }

        /// <summary>
        /// A null string argument throws from its setter after the earlier assignments have run;
        /// the constructor then exits by exception, so the partly set object is never returned.
        /// </summary>
        public DatabaseServerLogin([In] String serverInstance, [In] String userName, [In] String password, [In, MarshalAs(UnmanagedType.U1)] Boolean loginSecure)
        {
            m_LoginSecure = false;
            ServerInstance = serverInstance;
            UserName = userName;
            Password = password;
            LoginSecure = loginSecure;
        }

        #endregion Constructors
        #region Methods

        private void Cleanup()
        {
        }

        /// <summary>
        /// Cleanup runs only on the disposing path and does nothing, so the strings, including the
        /// password, stay in the object after Dispose.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                Cleanup();
            }
        }

        #endregion Methods

        #region Properties
        /// <exception cref="ArgumentNullException">
        /// value is null.
        /// </exception>
        public String ServerInstance
        {
            get
            {

                return m_ServerInstance;
            }

            private set
            {
                if (value == null)
                {
                    Debug.Assert(false, "value != nullptr");
                    throw new ArgumentNullException("value");
                }

                m_ServerInstance = value;
            }
        }

        /// <exception cref="ArgumentNullException">
        /// value is null.
        /// </exception>
        public String UserName
        {
            get
            {

                return m_UserName;
            }

            private set
            {
                if (value == null)
                {
                    Debug.Assert(false, "value != nullptr");
                    throw new ArgumentNullException("value");
                }

                m_UserName = value;
            }
        }

        /// <exception cref="ArgumentNullException">
        /// value is null.
        /// </exception>
        public String Password
        {
            get
            {

                return m_Password;
            }

            private set
            {
                if (value == null)
                {
                    Debug.Assert(false, "value != nullptr");
                    throw new ArgumentNullException("value");
                }

                m_Password = value;
            }
        }

        /// <summary>
        /// MarshalAs U1 makes the bool cross into native code as a single byte, matching the
        /// constructor parameter.
        /// </summary>
        public Boolean LoginSecure
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {

                return m_LoginSecure;
            }

            [param: MarshalAs(UnmanagedType.U1)]
            private set
            {
                m_LoginSecure = value;
            }
        }

        /// <summary>
        /// Always 15 (seconds); it is not stored, copied or settable.
        /// </summary>
        public Int32 ConnectionTimeout
        {
            get
            {

                return 15;
            }
        }

        #endregion Properties

        public override String ToString()
        {
            // For example, user name "admin" and instance "host\SQL1" give "admin@host\SQL1"; the
            // password is never part of the text.
            return (UserName + "@" + ServerInstance);
        }

        #region Implementation of System.IDisposable

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        #endregion Implementation of System.IDisposable

        private String m_ServerInstance;
        private String m_UserName;
        private String m_Password;
        private Boolean m_LoginSecure;
    }
}
