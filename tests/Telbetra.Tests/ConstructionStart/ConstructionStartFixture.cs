using System;
using System.Configuration;
using System.Windows.Forms;
using Telbetra.Construction;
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
            // Part 001's settings: in the test runner's domain there is no entry assembly, and Mono's settings provider
            // then reads System.dll's config instead of this test's (which ConfigurationManager reads); so the partner
            // addresses of this test's config are handed to the settings before a Web* module makes its client.
            var settings = (ApplicationSettingsBase)typeof(WebDormenia).Assembly.GetType("Telbetra.Construction.My.MySettings").GetProperty("Default").GetValue(null);
            var section = (ClientSettingsSection)ConfigurationManager.GetSection("applicationSettings/Telbetra.Construction.My.MySettings");
            foreach (SettingElement setting in section.Settings)
            {
                settings[setting.Name] = new Uri(setting.Value.ValueXml.InnerText);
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
