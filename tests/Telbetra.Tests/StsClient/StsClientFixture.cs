/*
 * Holds the shared state of the StsClient collection: a temporary folder, a generated key and
 * certificate, a client configuration written there, and the schema endpoint that a freshly
 * created ClientSchemaHost singleton builds from it. MakeContentFolder writes importable content
 * folders, signed with either the fixed key file or the generated one. TestSystemEndpoint, named
 * in the configuration, answers the endpoint's questions about installed status and languages.
 * Dispose destroys the singleton and removes the folder.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Security.Cryptography;
using Telbetra.Framework;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;
using Telbetra.STS.Shared.Xml;
using Xunit;

// The collections replace the process's singletons (ClientSchemaHost, ApplicationProxy) and share Mono's WinForms: one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Telbetra.Tests.StsClient
{
    /// <summary>
    /// The schema host of the tests: a client configuration in a temporary folder with the Hotfixes
    /// schema on the server replacement (127.0.0.1:8731 / ftp 127.0.0.1:2121), its system endpoint
    /// being <see cref="TestSystemEndpoint" />. Local contents are signed with the key of the server replacement's
    /// fixtures, whose certificate .ci/run makes trusted, or with a self-made openssl key and certificate that no one trusts.
    /// </summary>
    public sealed class StsClientFixture : IDisposable
    {
        public StsClientFixture()
        {
            Directory = Path.Combine(Path.GetTempPath(), "sts-client-tests-" + Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(Directory);
            KeyFile = Path.Combine(Directory, "k.pem");
            CertificateFile = Path.Combine(Directory, "c.cer");
            // Runs once per fixture and makes an RSA 2048 key without a passphrase plus a
            // self-signed DER certificate; these are used only when MakeContentFolder gets
            // selfMade.
            Run("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout \"" + KeyFile + "\" -outform DER -out \"" + CertificateFile + "\" -subj /CN=sts-test");

            var configuration = Path.Combine(Directory, "Telbetra.STS.Configuration.Client.xml");
            // The Type attribute names TestSystemEndpoint by its full name, so renaming or moving
            // that class breaks creation of the schema's system endpoint.
            File.WriteAllText(configuration,
                "<Configuration xmlns=\"http://schemas.vendor.example/STS/2015.04/configuration/client\">" +
                "<Transfer ConnectionRetries=\"3\" ConnectionRetryWaitMS=\"500\" />" +
                "<ContentServers><ContentServer Id=\"test\" Uri=\"ftp://127.0.0.1:2121/\" Username=\"sts\" Password=\"sts\" /></ContentServers>" +
                "<Schemas><Schema Id=\"" + SchemaId.Hotfixes + "\" Name=\"Hotfixes\" StorageLocation=\"storage\">" +
                "<SchemaServer Uri=\"http://127.0.0.1:8731/sts/schema\" /><ContentServer Id=\"test\" />" +
                "<SystemEndpoint Assembly=\"Telbetra.Tests\" Type=\"" + typeof(TestSystemEndpoint).FullName + "\" /></Schema></Schemas></Configuration>");

            // Destroys any existing instance first, so CreateInstance builds from this
            // configuration rather than keeping one left by an earlier fixture.
            SingletonBase<ClientSchemaHost>.DestroyInstance();
            SingletonBase<ClientSchemaHost>.CreateInstance(configuration);
            Endpoint = ClientSchemaHost.Instance.GetEndpoint(SchemaId.Hotfixes);
        }

        /// <summary>
        /// Fixed paths outside the temporary folder; the key and certificate must already exist
        /// there, or openssl and File.Copy in MakeContentFolder fail.
        /// </summary>
        public const string TrustedKeyFile = "/tmp/sts/keys/k.pem";

        public const string TrustedCertificateFile = "/tmp/sts/keys/c.cer";

        public string Directory { get; private set; }

        public string KeyFile { get; private set; }

        public string CertificateFile { get; private set; }

        public IClientSchemaEndpoint Endpoint { get; private set; }

        /// <summary>
        /// The one language the test schema reports in GetApplicableLanguages and gives to the
        /// status of made folders.
        /// </summary>
        public static LanguageId Invariant
        {
            get { return new LanguageId(127); }
        }

        /// <summary>
        /// Writes a content folder as the storage keeps it (certificate, file, signature, info.xml,
        /// info.sha1); with <paramref name="signOther" /> the signature is made over other data, with
        /// <paramref name="selfMade" /> by the self-made key and certificate.
        /// </summary>
        public string MakeContentFolder(string contentId, bool signOther, bool selfMade = false)
        {
            var key = selfMade ? KeyFile : TrustedKeyFile;
            var certificate = selfMade ? CertificateFile : TrustedCertificateFile;
            // The folder is named by the content id, so a second call with the same id reuses it,
            // and File.Copy below throws because the certificate file already exists.
            var folder = Path.Combine(Directory, "made", contentId);
            System.IO.Directory.CreateDirectory(folder);
            var data = Path.Combine(folder, "fix" + ContentFileLink.GetExtension());
            File.WriteAllText(data, "hotfix " + contentId);
            var signed = data;
            // With signOther the signature is taken over other.txt, so it cannot match the content
            // file; other.txt is shared and rewritten on each such call.
            if (signOther)
            {
                signed = Path.Combine(Directory, "other.txt");
                File.WriteAllText(signed, "other data");
            }
            Run("openssl", "dgst -sha1 -sign \"" + key + "\" -out \"" + Path.Combine(folder, "fix.sig") + "\" \"" + signed + "\"");
            File.Copy(certificate, Path.Combine(folder, contentId + ".cer"));

            // Sizes are read from the files just written, the data file and fix.sig, and the
            // certificate size below likewise.
            var file = new ContentFile(new ContentFileId("fix"), "fix.cab", new ContentFileLink("fix.cab"), new ContentSize((ulong)new FileInfo(data).Length),
                new ContentLink("fix.cab.sig"), new ContentSize((ulong)new FileInfo(Path.Combine(folder, "fix.sig")).Length));
            var status = new ContentStatus(new PatchVersionSequenceElement(new PatchVersion(new Version(1, 0, 0, 0), 7)), Invariant);
            var release = new ContentReleaseInfo(new ContentId(contentId), SchemaId.Hotfixes, status, ContentDateTime.Now, new ContentTag[0], new[] { file },
                new ContentLink(contentId + ".cer"), new ContentSize((ulong)new FileInfo(certificate).Length));

            var info = Path.Combine(folder, "info.xml");
            using (var stream = File.Create(info))
            {
                XmlContentInfo.Serialize(stream, new XmlContentInfo(new ContentLocalInfo(release, ContentDateTime.Now)));
            }
            // info.sha1 hashes info.xml's bytes as written; this runs after the stream above is
            // closed, and any later change to info.xml would need a new hash.
            using (var sha1 = SHA1.Create())
            {
                File.WriteAllBytes(Path.Combine(folder, "info.sha1"), sha1.ComputeHash(File.ReadAllBytes(info)));
            }
            return folder;
        }

        private static void Run(string program, string arguments)
        {
            // Standard error is redirected and read to the end before WaitForExit, so a full pipe
            // cannot block openssl; its text is discarded and only the exit code is checked.
            using (var process = Process.Start(new ProcessStartInfo(program, arguments) { UseShellExecute = false, RedirectStandardError = true }))
            {
                process.StandardError.ReadToEnd();
                process.WaitForExit();
                Assert.Equal(0, process.ExitCode);
            }
        }

        public void Dispose()
        {
            SingletonBase<ClientSchemaHost>.DestroyInstance();
            // An IOException while deleting is ignored so leftovers do not fail disposal; other
            // exceptions still propagate.
            try { System.IO.Directory.Delete(Directory, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// Binds the collection name used by the test classes to a single shared StsClientFixture.
    /// </summary>
    [CollectionDefinition("StsClient")]
    public class StsClientCollection : ICollectionFixture<StsClientFixture>
    {
    }

    /// <summary>
    /// System endpoint of the test schema: installed status 1.0.0.0 (no patch), invariant language.
    /// </summary>
    public class TestSystemEndpoint : IClientSystemEndpoint
    {
        /// <summary>
        /// Created from the configuration with the schema endpoint and its services; the services
        /// are not kept.
        /// </summary>
        private readonly IClientSchemaEndpoint m_SchemaEndpoint;

        public TestSystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
        {
            m_SchemaEndpoint = schemaEndpoint;
        }

        public SchemaId SchemaId { get { return m_SchemaEndpoint.Id; } }

        public ContentStatus GetStatus(LanguageId languageId)
        {
            return new ContentStatus(new PatchVersionSequenceElement(new PatchVersion(new Version(1, 0, 0, 0))), languageId);
        }

        public void SetStatus(ContentStatus status)
        {
        }

        public LanguageId[] GetApplicableLanguages()
        {
            return new[] { StsClientFixture.Invariant };
        }

        /// <summary>
        /// Both service methods throw NotSupportedException.
        /// </summary>
        public ServiceResult ExecuteService(ServiceRequest request, string svcname, bool workAsync)
        {
            throw new NotSupportedException();
        }

        public ServiceResult GetAsyncResult(ServiceRequest request)
        {
            throw new NotSupportedException();
        }
    }
}
