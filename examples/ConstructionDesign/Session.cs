using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// Starts the construction session through part 001, as the front end did before it showed the panel:
    /// the application (its data settings give the data paths), design mode, the owner window of the server calls, System.ini switches, the tenant and the project folder.
    /// The user rights and the licence (which refuses) are read by part 001 on first use.
    /// </summary>
    public static class Session
    {
        public static void Start(IWin32Window owner)
        {
            if (ApplicationProxy.Current == null)
            {
                new ApplicationProxy(ApplicationProxyType.Doorbell, "Telbetra.Construction", true);
            }
            Public50.xiProgramm = 1;
            SingletonBase<SystemSettings>.Instance.ParentWindowHandle = owner;
            erfz99.ALLG_SystemIni_Auslesen();
            erf000.LeseMandant();
            erf000.LeseProjektverzeichnis();
        }
    }
}
