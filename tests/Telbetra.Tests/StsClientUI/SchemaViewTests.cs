/*
 * Puts the publication and storage views on one form, bound to the shared endpoint and the
 * invariant culture. The single published content is downloaded through the publication view's
 * button, then found in the storage view and checked there with Validate. A timer reads and closes
 * the message box that validation opens, and its text must end with True. The content is deleted
 * before the download and at the end.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Telbetra.STS.Client.UI.Contents;
using Telbetra.STS.Shared.Contents;
using Telbetra.Tests.StsClient;
using Xunit;

namespace Telbetra.Tests.StsClientUI
{
    /// <summary>
    /// Part 008 against the server replacement (started by .ci/run): the publication view downloads a content into
    /// the local store, the storage view shows it and validates it.
    /// </summary>
    [Collection("StsClient")]
    public class SchemaViewTests
    {
        private readonly StsClientFixture m_Fixture;

        public SchemaViewTests(StsClientFixture fixture)
        {
            m_Fixture = fixture;
        }

        [Fact]
        public void PublishedContentIsDownloadedShownAndValidated()
        {
            var endpoint = m_Fixture.Endpoint;
            CultureInfo[] languages = { CultureInfo.InvariantCulture };
            using (var form = new Form())
            {
                // Storage is added before publication: when docking, the control added last is
                // docked first, so publication takes the top and storage fills the rest.
                var publication = new ContentPublicationView { SelectedSchemaEndpoint = endpoint, SelectedLanguages = languages, Dock = DockStyle.Top };
                var storage = new ContentLocalStorageView { SelectedSchemaEndpoint = endpoint, SelectedLanguages = languages, Dock = DockStyle.Fill };
                form.Controls.Add(storage);
                form.Controls.Add(publication);
                form.Show();

                publication.ReloadData();
                // Single fails the test unless exactly one release is listed for these languages.
                ContentReleaseInfo release = publication.GetSelectedInfos().Single();
                // Removes any local copy, so the click really downloads.
                endpoint.DeleteLocalContent(release.ContentId);
                bool completed = false;
                publication.ContentDownloadCompleted += (sender, e) => completed = true;
                OfflineDownloadTests.Field<Button>(publication, "m_ButtonDownload").PerformClick();
                // Pumps messages until ContentDownloadCompleted fires, failing after 60 seconds.
                OfflineDownloadTests.Pump(() => completed);

                storage.ReloadData();
                ContentLocalInfo local = storage.GetInfos().Single(info => info.ContentId == release.ContentId);
                // Selects only the downloaded content, so Validate checks it alone.
                storage.SetInfos(new[] { local });

                // Validate reports its result in a message box; the timer reads and closes it.
                string message = null;
                using (var timer = new Timer { Interval = 100 })
                {
                    timer.Tick += (sender, e) =>
                    {
                        // Boxes are matched by caption; msgbox_text is a private field of Mono's
                        // message box form, read by reflection.
                        foreach (Form open in Application.OpenForms.Cast<Form>().Where(open => open.Text == "STS - Check").ToArray())
                        {
                            message = (string)open.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(open);
                            open.Close();
                        }
                    };
                    timer.Start();
                    OfflineDownloadTests.Field<Button>(storage, "m_ButtonValidate").PerformClick();
                }
                // true.ToString() is "True", so the message must end with a True validation
                // result.
                Assert.EndsWith(true.ToString(), message);

                endpoint.DeleteLocalContent(release.ContentId);
            }
        }
    }
}
