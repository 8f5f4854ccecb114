using System;
using System.Windows.Forms;

namespace Telbetra.Framework.UI
{
    /// <summary>
    /// Makes one window the owner of another while the object lives. Only windows of this process can be
    /// joined; other handles (or none) leave the window as it is.
    /// </summary>
    public class WindowOwner : IDisposable
    {
        private readonly Form m_Owned;
        private Form m_PreviousOwner;
        private bool m_IsAttached;

        /// <summary>
        /// Prepares the owned window; <see cref="Attach"/> names the owner.
        /// </summary>
        public WindowOwner(IntPtr ownedHandle)
        {
            m_Owned = FromHandle(ownedHandle);
        }

        /// <summary>
        /// Makes <paramref name="owner"/> the owner of <paramref name="child"/>.
        /// </summary>
        public WindowOwner(IntPtr child, IntPtr owner)
            : this(child)
        {
            Attach(owner);
        }

        /// <summary>
        /// Makes <paramref name="owner"/> the owner of the window.
        /// </summary>
        public void Attach(IntPtr owner)
        {
            Form ownerForm = FromHandle(owner);
            if (m_Owned == null || ownerForm == null || ownerForm == m_Owned)
            {
                return;
            }

            if (!m_IsAttached)
            {
                m_PreviousOwner = m_Owned.Owner;
                m_IsAttached = true;
            }

            m_Owned.Owner = ownerForm;
        }

        /// <summary>
        /// Gives the window its former owner back.
        /// </summary>
        public void Dispose()
        {
            if (m_IsAttached && !m_Owned.IsDisposed)
            {
                m_Owned.Owner = m_PreviousOwner;
            }

            m_IsAttached = false;
        }

        private static Form FromHandle(IntPtr handle)
        {
            return handle == IntPtr.Zero ? null : Control.FromHandle(handle) as Form;
        }
    }
}
