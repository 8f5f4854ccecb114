/*
 * Optionally waits for a debugger, sets up Windows Forms rendering and runs the notification
 * application. A user setting, false by default, makes a run without a debugger launch one and
 * break first. Whether a debugger is attached after that selects standalone mode. Any exception
 * escaping Run is shown in a message box.
 */
using System;

using Telbetra.STS.Client.Services;
using Telbetra.STS.Shared;
using Telbetra.STS.Client.Framework;

using Telbetra.Framework;
using Telbetra.Framework.Net;
using Telbetra.Framework.ApplicationServices.Config;
using Telbetra.Framework.Ipc.Services;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Resources;
using System.Windows.Forms;

using Telbetra.STS.Client.Notification.Properties;

namespace Telbetra.STS.Client.Notification
{
    /// <summary>
    /// 
    /// </summary>
    public static class Program
    {
        /// <summary>
        /// Der Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            if (!System.Diagnostics.Debugger.IsAttached && Properties.Settings.Default.AttachDebugger)
            {
                // wait for and break into attaching debugger (VS Just-In-Time Debugging)
                System.Diagnostics.Debugger.Launch();
                // desired breakpoint for attaching debugger (breaks VS Just-In-Time Debugging)
                System.Diagnostics.Debugger.Break();
            }

            // These must come before any window is created, which is why they precede building the
            // application.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            bool isStandalone = false;

            if (System.Diagnostics.Debugger.IsAttached)
            {
                isStandalone = true;
            }

            try
            {
                new NotificationApplication(isStandalone).Run();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }
    }
}
