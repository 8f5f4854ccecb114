using System.Windows.Forms;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Examples.ConstructionDesign;
using Xunit;

namespace Telbetra.Tests.ConstructionStart
{
    /// <summary>
    /// The construction program started as its front end starts it, once for the tests of the collection (needs the
    /// application server stand-in). A program an earlier test started is ended first: the main panel, the main window
    /// proxy and the side panels are single instances, and a second start only joins a new window when they are gone.
    /// </summary>
    public class ConstructionStartFixture
    {
        public ConstructionStartFixture()
        {
            DesignPanel.DestroyInstance(true);
            if (MainWindowProxy.HasInstance)
            {
                MainWindowProxy.DestroyInstance();
            }
            if (DockablePanelProxy.HasInstance)
            {
                DockablePanelProxy.DestroyInstance();
            }
            Host = Program.Start();
            Application.DoEvents();
        }

        public HostForm Host { get; private set; }
    }

    /// <summary>
    /// The tests on the started program; they run one after the other and after the tests that run in parallel.
    /// </summary>
    [CollectionDefinition("ConstructionStart", DisableParallelization = true)]
    public class ConstructionStartCollection : ICollectionFixture<ConstructionStartFixture>
    {
    }
}
