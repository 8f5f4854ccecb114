/*
 * Holds the server login for a database object and gives derived classes the standard dispose
 * pattern. Both constructors go through the Login setter, which rejects null, so an instance
 * always has a login and ToString can call it without a check. The DEBUG define compiles the
 * Debug.Assert calls here in every build, so a null input asserts before it throws.
 */
#define DEBUG

using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Telbetra.Framework.Data.Management
{
    public abstract class Database : IDisposable
    {
        #region Constructors

        /// <summary>
        /// The copy takes the same DatabaseServerLogin instance as other rather than a new one, and
        /// Dispose here never disposes that login.
        /// </summary>
        protected Database([In] Database other)
        {
            if (other == null)
            {
                Debug.Assert(false, "other != nullptr");
                throw new ArgumentNullException("other");
            }
            else
            {
                Login = other.Login;
            }
        }

        protected Database([In] DatabaseServerLogin login)
        {
            Login = login;
        }

        #endregion Constructors
        #region Methods

        private void Cleanup()
        {
        }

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
        public DatabaseServerLogin Login
        {
            get
            {

                return m_Login;
            }

            private set
            {
                if (value == null)
                {
                    Debug.Assert(false, "value != nullptr");
                    throw new ArgumentNullException("value");
                }

                m_Login = value;
            }
        }

        #endregion Properties

        public override string ToString()
        {
            // Formats as the login's own text, user@instance.
            return Login.ToString();
        }

        #region Implementation of System.IDisposable

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        #endregion Implementation of System.IDisposable

        private DatabaseServerLogin m_Login;
    }
}
