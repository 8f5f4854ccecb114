using System.Linq;
using System.Windows.Forms;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Examples.ConstructionDesign;
using Xunit;

namespace Telbetra.Tests.DesignForms
{
    /// <summary>
    /// Part 002's main panel, started as the front end starts it (needs the application server stand-in).
    /// </summary>
    [Collection("ConstructionStart")]
    public class DesignPanelTests
    {
        private readonly HostForm m_Host;

        public DesignPanelTests(ConstructionStart.ConstructionStartFixture fixture)
        {
            m_Host = fixture.Host;
        }

        [Fact]
        public void EachCategoryShowsItsTabWithItsSidePanel()
        {
            for (int index = 0; index < HostForm.Categories.Length; index++)
            {
                m_Host.SelectTab(index);

                Assert.Equal(index, MainWindowProxy.Instance.TabControl.SelectedIndex);
                Assert.Contains(MainWindowProxy.Instance.TabControl.TabPages[index].Data, DesignPanel.Instance.Controls.Cast<Control>());
                // The CAD and 3D tabs hide the dock pane; the others show their own side panel in it.
                Assert.Equal(index <= 10, m_Host.DockPane.Visible);
                if (index <= 10)
                {
                    Assert.Same(DockablePanelProxy.Instance.GetPanel(index), m_Host.DockPane.Controls.Cast<Control>().Single());
                }
            }
        }
    }
}
