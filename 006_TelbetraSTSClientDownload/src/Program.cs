using System;
using System.Windows.Forms;

namespace Telbetra.STS.Client.Download
{
    internal static class Program
    {
        /// <summary>
        /// Runs the offline downloader from the folder it was started in.
        /// </summary>
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new FormMain());
        }
    }
}
