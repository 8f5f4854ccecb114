/*
 * Ties the notification service host's lifetime to the application's Startup and Exit events. On
 * startup it either shows the manual service-debug form, when standalone with a debugger attached,
 * or starts the shared NotificationServer instance. On exit it undoes whichever of the two it did,
 * then destroys the service client registry. Unhandled exceptions are shown in a detail message
 * box, with a plain message box as fallback.
 */
using System;
using System.Windows.Forms;

using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.ApplicationServices.Windows;
using Telbetra.Contents.Tasks;
using Telbetra.Framework.Ipc.Services;

namespace Telbetra.STS.Client.Notification
{
    /// <summary>
    /// 
    /// </summary>
    public class NotificationApplication : ApplicationProxy
    {
        /// <summary>
        /// Set only when startup shows the debug form; Exit uses a null value here to decide to
        /// dispose the server rather than close the form.
        /// </summary>
        private ServiceDebug m_ServiceDebug;

        /// <summary>
        /// Initializes a new instance of the <see cref="NotificationApplication"/> class.
        /// </summary>
        public NotificationApplication()
            : this(false)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NotificationApplication"/> class.
        /// </summary>
        /// <param name="isStandalone">if set to <c>true</c> [is standalone].</param>
        public NotificationApplication(bool isStandalone)
            : base(ApplicationProxyType.Doorbell, "kbs", isStandalone)
        {
            Startup += new EventHandler<EventArgs>(NotificationApplication_Startup);
            Exit += new EventHandler<EventArgs>(NotificationApplication_Exit);
        }

        /// <summary>
        /// Same handler wiring as the other constructors, but the caller picks the proxy type
        /// instead of the fixed Doorbell type.
        /// </summary>
        public NotificationApplication(bool isStandalone, ApplicationProxyType applicationProxyType)
            : base(applicationProxyType, "kbs", isStandalone)
        {
            Startup += new EventHandler<EventArgs>(NotificationApplication_Startup);
            Exit += new EventHandler<EventArgs>(NotificationApplication_Exit);
        }

        private void NotificationApplication_Startup(object sender, EventArgs e)
        {
            if (IsStandalone) // only, if attached to Debugger
            {
                // Standalone without a debugger still starts the server; only an attached debugger
                // replaces that start with the debug form, whose buttons send requests by hand.
                if (System.Diagnostics.Debugger.IsAttached)
                {
                    m_ServiceDebug = new ServiceDebug();
                    m_ServiceDebug.Show();
                }
                else
                {
                    NotificationServer.Instance.Start(); // live
                }
            }
            else
            {
                NotificationServer.Instance.Start(); // live and developing
            }
        }

        private void NotificationApplication_Exit(object sender, EventArgs e)
        {
            try
            {
                if (IsStandalone) // only, if attached to Debugger
                {
                    // A non-null form means Startup did not start the server, so only the form is
                    // closed here.
                    if (m_ServiceDebug != null)
                    {
                        m_ServiceDebug.Close();
                    }
                    else
                    {
                        NotificationServer.Instance.Dispose();
                    }
                }
                else // live and developing
                {
                    NotificationServer.Instance.Dispose();
                }

                ServiceClientRegistry.DestroyInstance();
            }
            catch
            {
                // Enforce exit
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="exception"></param>
        public override void HandleException(Exception exception)
        {
            string message = ResourceManager.Default.GetString("KC_ERROR_GENERIC_WITH_HELP");

            try
            {
                // If building or showing the detailed box throws, the raw exception text goes to a
                // standard message box instead.
                DetailMessageBox.Show(this.ModuleDescription, message, new string[] { exception.ToString() }, MessageBoxIcon.Error, DetailMessageBoxOptions.None, "https://reports.example/FAQ/FAQ-STS.htm");
            }
            catch
            {
                MessageBox.Show(exception.ToString(), this.ModuleDescription);
            }
        }
    }
}
