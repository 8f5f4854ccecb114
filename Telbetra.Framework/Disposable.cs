using System;

namespace Telbetra.Framework
{
    /// <summary>
    /// Base of disposable classes: <see cref="OnDispose"/> runs once, a second Dispose does nothing.
    /// </summary>
    public class Disposable : IDisposable
    {
        private bool m_IsDisposed;

        /// <summary>
        /// Disposes the object; later calls do nothing.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Runs <see cref="OnDispose"/> the first time only.
        /// </summary>
        /// <param name="disposing">true from <see cref="Dispose()"/>, false from a finalizer.</param>
        protected void Dispose(bool disposing)
        {
            if (m_IsDisposed)
            {
                return;
            }

            m_IsDisposed = true;
            OnDispose(disposing);
        }

        /// <summary>
        /// Frees what the derived class holds.
        /// </summary>
        protected virtual void OnDispose(bool disposing)
        {
        }

        /// <summary>
        /// Throws <see cref="ObjectDisposedException"/> once the object is disposed.
        /// </summary>
        protected void CheckDispose()
        {
            if (m_IsDisposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }
    }
}
