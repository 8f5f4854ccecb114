/*
 * Checks the local content store with folders built by the fixture's MakeContentFolder: they are
 * imported into the shared endpoint, validated, listed, exported and deleted. Two variants carry a
 * signature that must not pass validation. A file-based reader-writer lock must refuse a writer
 * while another machine's record holds the lock file. Each test makes its content id unique with a
 * new GUID, so repeated runs in the same store do not collide, and each deletes what it imported.
 */
using System;
using System.IO;
using Telbetra.STS.Client.Contents.Locking;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Xunit;

namespace Telbetra.Tests.StsClient
{
    /// <summary>
    /// Jobs of the local content store that need no server: import, validate, export, remove, lock.
    /// </summary>
    [Collection("StsClient")]
    public class ContentStorageTests
    {
        private readonly StsClientFixture m_Fixture;

        public ContentStorageTests(StsClientFixture fixture)
        {
            m_Fixture = fixture;
        }

        [Fact]
        public void ImportedContentIsValidExportedAndRemoved()
        {
            var endpoint = m_Fixture.Endpoint;
            // The N format gives 32 hex digits without dashes, so the id is a single plain name.
            var contentId = new ContentId("local-" + Guid.NewGuid().ToString("N"));
            endpoint.ImportContentFromDirectory(m_Fixture.MakeContentFolder(contentId.ToString(), false));

            Assert.True(endpoint.HasLocalContent(contentId));
            Assert.True(endpoint.IsValid(contentId));
            Assert.Contains(endpoint.GetLocalContents(), local => local.Info.ContentId == contentId);

            var target = Path.Combine(m_Fixture.Directory, "export-" + contentId);
            endpoint.ExportContentToDirectory(target, contentId);
            // An export must hold at least info.xml and the content file under the name
            // MakeContentFolder gave it.
            Assert.True(File.Exists(Path.Combine(target, "info.xml")));
            Assert.True(File.Exists(Path.Combine(target, "fix" + ContentFileLink.GetExtension())));

            endpoint.DeleteLocalContent(contentId);
            Assert.False(endpoint.HasLocalContent(contentId));
        }

        [Fact]
        public void ContentWithForeignSignatureFailsValidation()
        {
            var endpoint = m_Fixture.Endpoint;
            var contentId = new ContentId("bad-" + Guid.NewGuid().ToString("N"));
            // signOther true: the signature covers data other than the content file, so validation
            // must fail.
            endpoint.ImportContentFromDirectory(m_Fixture.MakeContentFolder(contentId.ToString(), true));

            Assert.False(endpoint.IsValid(contentId));
            // Invalid content is imported but left out of GetLocalContents; the delete below still
            // removes its folder.
            Assert.DoesNotContain(endpoint.GetLocalContents(), local => local.Info.ContentId == contentId);
            endpoint.DeleteLocalContent(contentId);
        }

        [Fact]
        public void ContentWithUntrustedCertificateFailsValidation()
        {
            // Rightly signed, but by a self-made certificate that no trusted root vouches for.
            var endpoint = m_Fixture.Endpoint;
            var contentId = new ContentId("untrusted-" + Guid.NewGuid().ToString("N"));
            // The third argument, selfMade, makes the fixture sign with the key and certificate it
            // generated in its own temporary folder.
            endpoint.ImportContentFromDirectory(m_Fixture.MakeContentFolder(contentId.ToString(), false, true));

            Assert.False(endpoint.IsValid(contentId));
            endpoint.DeleteLocalContent(contentId);
        }

        [Fact]
        public void SecondWriterIsRefusedTheContentLock()
        {
            var contentId = new ContentId("locked-" + Guid.NewGuid().ToString("N"));
            // A lock record for another machine and user; its ToString form is written into the
            // lock file to stand as a foreign holder.
            var other = new ContentLock(SchemaId.Hotfixes, contentId, ContentLockType.Write, "other-machine", "other", "", "user", "mandator", DateTime.Now);
            string lockFile;

            using (var first = new ContentReaderWriterLock(SchemaId.Hotfixes, contentId))
            {
                // The same holder may enter again; a writer of another machine holds the lock next.
                first.EnterWriteLock();
                first.EnterWriteLock();
                first.ExitWriteLock();
                // FileName is the lock file both instances for this schema and content id use;
                // overwriting it replaces the first holder's record with the foreign one.
                lockFile = first.FileName;
                File.WriteAllText(lockFile, other.ToString() + Environment.NewLine);

                using (var second = new ContentReaderWriterLock(SchemaId.Hotfixes, contentId))
                {
                    // The second instance meets the foreign record in the lock file and must throw
                    // rather than take the lock.
                    Assert.Throws<ContentLockException>(() => second.EnterWriteLock());
                }
                Assert.True(File.Exists(first.FileName));
            }
            // The first holder released its lock before, so its disposal leaves the other writer's lock alone.
            Assert.True(File.Exists(lockFile));
            // The test removes the foreign lock file itself, since neither lock instance does.
            File.Delete(lockFile);
        }
    }
}
