/*
 * Checks the shared endpoint against the content server: released contents must be listed newest
 * first, and a download must store a valid content and report progress up to its total size. A
 * second download must also finish from a .part file that already holds half the content file.
 * Both tests take the first listed release, and the download test deletes that content's local
 * copy before and after, so the store is left as it was found.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Telbetra.STS.Shared.Contents;
using Xunit;

namespace Telbetra.Tests.StsClient
{
    /// <summary>
    /// Jobs against the server replacement (stubs/StsServer, started by .ci/run): list released
    /// contents, download one into the local store, resume a download from its .part file.
    /// </summary>
    [Collection("StsClient")]
    public class ContentDownloadTests
    {
        /// <summary>
        /// One instance per collection, so every test in the StsClient collection works against the
        /// same endpoint and local store.
        /// </summary>
        private readonly StsClientFixture m_Fixture;

        public ContentDownloadTests(StsClientFixture fixture)
        {
            m_Fixture = fixture;
        }

        /// <summary>
        /// Takes element 0 as the latest release, relying on the newest-first order the listing
        /// test checks; fails the test if nothing is released.
        /// </summary>
        private ContentReleaseInfo GetLatestRelease()
        {
            var released = m_Fixture.Endpoint.GetReleasedContents(new[] { StsClientFixture.Invariant }, ContentTag.Empty);
            Assert.NotEmpty(released);
            return released[0];
        }

        [Fact]
        public void ReleasedContentsAreListedNewestFirst()
        {
            var released = m_Fixture.Endpoint.GetReleasedContents(new[] { StsClientFixture.Invariant }, ContentTag.Empty);

            Assert.NotEmpty(released);
            Assert.All(released, info => Assert.NotEmpty(info.GetFiles()));
            for (int i = 1; i < released.Length; i++)
            {
                // Each status must compare greater than or equal to the one after it, so equal
                // neighbours pass.
                Assert.True(released[i - 1].Status.Value.CompareTo(released[i].Status.Value) >= 0);
            }
        }

        [Fact]
        public async Task DownloadStoresAValidContentAndResumesFromPartFile()
        {
            var endpoint = m_Fixture.Endpoint;
            var release = GetLatestRelease();
            var file = release.GetFiles()[0];
            ulong progress = 0;
            // Math.Max keeps the largest byte count reported, so a later, smaller report cannot
            // lower it; after the first download it must equal the release's total size.
            endpoint.ContentDownloadProgressChanged += (sender, e) => progress = Math.Max(progress, e.ContentBytesReceived);
            endpoint.DeleteLocalContent(release.ContentId);

            await endpoint.DownloadContentAsync(release);

            Assert.True(endpoint.HasLocalContent(release.ContentId));
            Assert.True(endpoint.IsValid(release.ContentId));
            Assert.Equal(release.TotalSize.Value, progress);
            var local = endpoint.GetLocalContent(release.ContentId);
            var contentFile = local.GetContentFilePath(file);
            var bytes = File.ReadAllBytes(contentFile);
            Assert.Equal(file.FileSize.Value, (ulong)bytes.Length);

            // A broken-off download left the first half of the file as its .part file.
            endpoint.DeleteLocalContent(release.ContentId);
            // The name is built from the content file path and the release time in exactly this
            // invariant format; the asserts below need the download to consume and remove a file
            // of this name.
            var part = contentFile + "-" + release.Released.ToString("yyyy_MM_dd_HH_mm_ss_fffZ", CultureInfo.InvariantCulture) + ".part";
            Directory.CreateDirectory(Path.GetDirectoryName(part));
            // Writes the first bytes.Length / 2 bytes, for example 7 of a 15-byte file, so the
            // rest must come from the server and the result must equal the whole first download.
            File.WriteAllBytes(part, bytes.Take(bytes.Length / 2).ToArray());

            await endpoint.DownloadContentAsync(release);

            Assert.False(File.Exists(part));
            Assert.Equal(bytes, File.ReadAllBytes(contentFile));
            Assert.True(endpoint.IsValid(release.ContentId));
            endpoint.DeleteLocalContent(release.ContentId);
        }
    }
}
