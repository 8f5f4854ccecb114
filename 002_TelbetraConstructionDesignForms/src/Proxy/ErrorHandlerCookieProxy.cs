/*
 * Ties native error-handler registration to the lifetime of an object. A shared interface is
 * stored once through SetErrorHandlerInterface. Each constructor asks it for a cookie in the
 * chosen mode, and Dispose passes that cookie back to be removed. DisposeErrorHandlerInterface
 * clears the shared reference.
 */
using System;


namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class ErrorHandlerCookieProxy: System.IDisposable
    {
        /// <summary>
        /// Shared by every instance and read only at call time. It must be set before construction
        /// for a cookie to be added, and still set at disposal for that cookie to be removed.
        /// </summary>
        private static IErrorHandlerProxy m_Interface;

        public static IErrorHandlerProxy Interface
        {
            get { return m_Interface; }
        }

        public static void SetErrorHandlerInterface(IErrorHandlerProxy ifProxy)
        {
            m_Interface = ifProxy;
        }
        public static void DisposeErrorHandlerInterface()
        {
            m_Interface = null;
        }

        public enum Mode : int
        {
            Direct = 0,
            Collect = 1,
            Silent = 2
        }

        private IntPtr m_NativePtr = System.IntPtr.Zero;
        private Mode m_Mode;
        public ErrorHandlerCookieProxy(Mode mode)
        {
            m_Mode = mode;
            try
            {
                // Collect gives collect=true and Silent gives silent=true. Direct leaves both
                // false, and the two are never both true.
                bool collect = (m_Mode == Mode.Collect);
                bool silent = (m_Mode == Mode.Silent);
                // If this throws, including when m_Interface is null, the exception is swallowed
                // and m_NativePtr stays zero, so Dispose then skips removal.
                m_NativePtr = m_Interface.AddErrorHandlerCookie(collect, silent);
            }
            catch
            {

            }
        }
        private bool m_bIsDisposed;
        public void Dispose()
        {
            GC.SuppressFinalize(this);
            Dispose(true);
        }
        /// <summary>
        /// Only the first call does anything. The flag is set even when removal throws, so a failed
        /// removal is never retried.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (!m_bIsDisposed)
            {
                if (disposing)
                {
                    try
                    {
                        if (m_NativePtr != System.IntPtr.Zero)
                        {
                            m_Interface.RemoveErrorHandlerCookie(m_NativePtr);
                        }
                    }
                    catch
                    {
                    }
                }
                m_bIsDisposed = true;
            }
        }
   }
}
