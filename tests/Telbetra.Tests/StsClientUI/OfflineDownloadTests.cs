using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Telbetra.Framework.ApplicationServices;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Download;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Sequences;
using Telbetra.Tests.StsClient;
using Xunit;

namespace Telbetra.Tests.StsClientUI
{
    /// <summary>
    /// Part 006 against the server replacement (started by .ci/run): the downloader started in a folder that
    /// prepare_external_download made lists what it can fetch and fetches the missing contents.
    /// </summary>
    [Collection("StsClient")]
    public class OfflineDownloadTests
    {
        [Fact]
        public void PreparedFolderListsAndFetchesMissingContents()
        {
            // The downloader works in the folder it runs from; here that folder gets the STS\<schema>.bin files of
            // a prepared folder (installed status 1.0.0.0 everywhere, no EControl licence).
            string root = Paths.GetDirectory(ApplicationDirectory.Root);
            SchemaId[] schemas = { SchemaId.Hotfixes, SchemaId.Updates, SchemaId.Prerequisites, SchemaId.EControl };
            try
            {
                Directory.CreateDirectory(Path.Combine(root, "STS"));
                foreach (SchemaId schema in schemas)
                {
                    SequenceElement installed = schema == SchemaId.Hotfixes || schema == SchemaId.EControl
                        ? (SequenceElement)new PatchVersionSequenceElement(new PatchVersion(new Version(1, 0, 0, 0)))
                        : new VersionSequenceElement("1.0.0.0");
                    var statuses = new ContentStatusDictionary { { StsClientFixture.Invariant, new ContentStatus(installed, StsClientFixture.Invariant) } };
                    var info = new ExternalDownloadInfo(new SchemaServer(new Uri("http://127.0.0.1:8731/sts/schema")),
                        new ContentServer(new Uri("ftp://127.0.0.1:2121/"), "sts", "sts"), schema.ToString(), ClientHostInfo.New(schema, statuses, ContentTag.Empty));
                    using (var stream = File.Create(Path.Combine(root, "STS", schema + ".bin")))
                    {
                        new BinaryFormatter().Serialize(stream, info);
                    }
                }

                using (var form = new FormMain())
                {
                    var list = Field<ListView>(form, "m_ListViewFiles");
                    var download = Field<Button>(form, "m_ButtonDownload");
                    var close = Field<Button>(form, "m_ButtonClose");
                    System.Threading.SynchronizationContext.SetSynchronizationContext(new FormContext(form));
                    form.Show();
                    Pump(() => close.Enabled);

                    ListViewItem[] rows = list.Items.Cast<ListViewItem>().ToArray();
                    var infos = rows.Select(row => (ContentReleaseInfo)row.Tag).ToArray();
                    Assert.Contains(infos, info => info.SchemaId == SchemaId.Hotfixes);
                    Assert.Contains(infos, info => info.SchemaId == SchemaId.Prerequisites);
                    // Only the newest update (9.0) is fetched, not the older one released beside it; no EControl
                    // without a licence.
                    Assert.Equal("9.0.0.0", infos.Single(info => info.SchemaId == SchemaId.Updates).Status.Value.ToString());
                    Assert.DoesNotContain(infos, info => info.SchemaId == SchemaId.EControl);
                    Assert.All(rows, row => Assert.Equal("no", row.SubItems[4].Text));
                    Assert.True(download.Enabled);

                    download.PerformClick();
                    Pump(() => close.Enabled && rows.All(row => row.SubItems[4].Text == "yes"));

                    foreach (ContentReleaseInfo info in infos)
                    {
                        Assert.True(File.Exists(Path.Combine(root, info.SchemaId.ToString(), info.ContentId + ".local", "info.xml")));
                    }
                    // What the folder holds now is listed as such (asked off the UI thread, as the form asks; the
                    // test pumps while it waits, since Wait may run the task inline on this thread).
                    var local = System.Threading.Tasks.Task.Run(() => new ExternalDownloadManager().GetLocalContents(root));
                    Pump(() => local.IsCompleted);
                    ContentId[] held = local.Result.Select(content => content.Info.ContentId).ToArray();
                    Assert.All(infos, info => Assert.Contains(info.ContentId, held));
                }
            }
            finally
            {
                foreach (string folder in schemas.Select(schema => schema.ToString()).Concat(new[] { "STS" }))
                {
                    if (Directory.Exists(Path.Combine(root, folder)))
                    {
                        Directory.Delete(Path.Combine(root, folder), true);
                    }
                }
            }
        }

        [Fact]
        public void UnpreparedFolderShowsTheFailureAndLetsTheFormClose()
        {
            // Without the STS folder of prepare_external_download the listing fails: its error is shown, then Close is
            // usable and the wait cursor ends.
            Assert.False(Directory.Exists(Path.Combine(Paths.GetDirectory(ApplicationDirectory.Root), "STS")));
            using (var form = new FormMain())
            using (var timer = new Timer { Interval = 100 })
            {
                var close = Field<Button>(form, "m_ButtonClose");
                string message = null;
                timer.Tick += (sender, e) =>
                {
                    foreach (Form open in Application.OpenForms.Cast<Form>().Where(open => open.GetType().Name == "MessageBoxForm").ToArray())
                    {
                        message = (string)open.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(open);
                        open.Close();
                    }
                };
                timer.Start();
                System.Threading.SynchronizationContext.SetSynchronizationContext(new FormContext(form));
                form.Show();
                Pump(() => close.Enabled);

                Assert.Contains(nameof(DirectoryNotFoundException), message);
                Assert.False(form.UseWaitCursor);
                Assert.False(Field<Button>(form, "m_ButtonDownload").Enabled);
            }
        }

        /// <summary>
        /// Returns the form's awaits to the form's thread. Under Mono every WindowsFormsSynchronizationContext posts to
        /// the thread that made the process's first control, which may be another test's thread that pumps no more.
        /// </summary>
        private sealed class FormContext : System.Threading.SynchronizationContext
        {
            private readonly Control m_Form;

            public FormContext(Control form)
            {
                m_Form = form;
            }

            public override void Post(System.Threading.SendOrPostCallback d, object state)
            {
                m_Form.BeginInvoke(d, state);
            }
        }

        internal static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(owner);
        }

        internal static void Pump(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(60);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }
    }
}
