using System;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    /// <summary>
    /// Interface for access on error handler for Design Project
    /// </summary>
    public interface IErrorHandlerProxy
    {
        /// <summary>
        /// AddErrorHandlerCookie for Design Project, Liefert einen Pointer auf ein neues G_rckgabeobjekt
        /// </summary>
        IntPtr AddErrorHandlerCookie(Boolean pbSammelmodus, Boolean pbSilentmodus);

        /// <summary>
        /// Remove ErrorHandlerCookie
        /// </summary>
        void RemoveErrorHandlerCookie(IntPtr pCookiePtr);
    }
}
