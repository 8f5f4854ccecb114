/*
 * Bridges the PercentComplete, NextMedia and Complete events of a restore object to native thunks.
 * ClassStatics.GetDatabaseRestore receives a pointer 8 bytes past the stored K_DatabaseRestoreImpl
 * pointer and returns the restore object whose events are used. The constructor subscribes one
 * stored delegate per event. Each delegate passes the event's sender and arguments, plus the
 * native pointer, to the matching ClassStatics thunk. Dispose unsubscribes through the same
 * lookup, so the native pointer must still be usable at that point.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;

namespace Telbetra.Framework.Data.Management
{
    internal unsafe class DatabaseRestoreCallbackAdapter : IDisposable
    {
        #region Constructors

        /// <summary>
        /// Shares the native pointer of other but subscribes fresh delegates of its own. Both
        /// adapters then forward every restore event, and each must be disposed to detach its own
        /// handlers.
        /// </summary>
        public DatabaseRestoreCallbackAdapter([In] DatabaseRestoreCallbackAdapter other)
        {
            m_pkNative = other.m_pkNative;
            m_PercentCompleteCallback = new PercentCompleteEventHandler(OnPercentComplete);
            m_NextMediaCallback = new ServerMessageEventHandler(OnNextMedia);
            m_CompleteCallback = new ServerMessageEventHandler(OnComplete);
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).PercentComplete += m_PercentCompleteCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).NextMedia += m_NextMediaCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).Complete += m_CompleteCallback;
        }

        public DatabaseRestoreCallbackAdapter([In] K_DatabaseRestoreImpl* ppkNative)
        {
            m_pkNative = ppkNative;
            m_PercentCompleteCallback = new PercentCompleteEventHandler(OnPercentComplete);
            m_NextMediaCallback = new ServerMessageEventHandler(OnNextMedia);
            m_CompleteCallback = new ServerMessageEventHandler(OnComplete);
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).PercentComplete += m_PercentCompleteCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).NextMedia += m_NextMediaCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).Complete += m_CompleteCallback;
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Detaches exactly the delegate instances kept in the fields, looking up the restore
        /// object again for each event.
        /// </summary>
        private void UnregisterCallbacks()
        {
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).PercentComplete -= m_PercentCompleteCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).NextMedia -= m_NextMediaCallback;
            ClassStatics.GetDatabaseRestore((DatabaseRestoreRoot*)((byte*)m_pkNative + 8)).Complete -= m_CompleteCallback;
        }

        private void OnPercentComplete([In] Object sender, [In] PercentCompleteEventArgs e)
        {
            ClassStatics.n_OnPercentCompleteThunk(m_pkNative, sender, e);
        }

        private void OnNextMedia([In] Object sender, [In] ServerMessageEventArgs e)
        {
            ClassStatics.n_OnNextMediaThunk(m_pkNative, sender, e);
        }

        private void OnComplete([In] Object sender, [In] ServerMessageEventArgs e)
        {
            ClassStatics.n_OnCompleteThunk(m_pkNative, sender, e);
        }

        /// <summary>
        /// Detaching happens only on the disposing path, which is the one Dispose uses.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                UnregisterCallbacks();
            }
        }

        #endregion Methods

        #region Implementation of System.IDisposable

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        #endregion Implementation of System.IDisposable

        /// <summary>
        /// Passed to every thunk and used for the lookup in UnregisterCallbacks; nothing in this
        /// class releases it.
        /// </summary>
        private K_DatabaseRestoreImpl* m_pkNative;
        private PercentCompleteEventHandler m_PercentCompleteCallback;
        private ServerMessageEventHandler m_NextMediaCallback;
        private ServerMessageEventHandler m_CompleteCallback;
    }
}
