using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Shared;
using Xunit;

namespace Telbetra.Tests.Notification
{
    /// <summary>
    /// The services of the notification service (007 with part 004), each requested over the IPC channel as the
    /// host does, against the server replacement's test repository (.ci/run).
    /// </summary>
    [Collection("Notification")]
    public class NotificationServiceTests : IClassFixture<NotificationFixture>
    {
        private readonly NotificationFixture m_Fixture;

        public NotificationServiceTests(NotificationFixture fixture)
        {
            m_Fixture = fixture;
        }

        [Fact]
        public void PrepareExternalDownloadBuildsTheOfflineFolder()
        {
            string target = Path.Combine(m_Fixture.Directory, "prepared");
            ServiceResult result = m_Fixture.Call<Form>("prepare_external_download", null, "target_directory=" + target);

            Assert.True(result.ServiceReturn, result.Error == null ? null : result.Error.ToString());
            string folder = Path.Combine(target, "download_extern");
            string[] programFiles =
            {
                "Telbetra.Framework.dll", "Telbetra.Framework.ApplicationServices.dll", "Telbetra.Framework.Interop.dll", "Telbetra.Framework.Interop.Licensing.dll",
                "Telbetra.Framework.Licensing.dll", "Telbetra.Framework.Version.dll", "Telbetra.STS.Shared.dll", "Telbetra.STS.Shared.UI.dll",
                "Telbetra.STS.Shared.Version.dll", "Telbetra.STS.Client.dll", "Telbetra.STS.Client.UI.dll", "Telbetra.STS.Client.Web.dll",
                "Telbetra.STS.Client.Download.exe", "res_deU.dll",
            };
            Assert.Equal(programFiles.OrderBy(name => name), Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(name => name));
            foreach (SchemaId schema in new[] { SchemaId.Updates, SchemaId.Hotfixes, SchemaId.Prerequisites })
            {
                Assert.True(File.Exists(Path.Combine(folder, "STS", schema + ".bin")), schema.ToString());
            }
        }
    }
}
