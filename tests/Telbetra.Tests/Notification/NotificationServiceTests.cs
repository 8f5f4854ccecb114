/*
 * Drives the notification service process end to end through its IPC requests and answers its
 * dialogs with xdotool clicks located by window title. Each test builds a fresh service through
 * the fixture and sends a request as a background task. It then clicks through the dialog the
 * request opens, waits for the answer, and checks files the service wrote under its data, app-data
 * and install folders. The tests cover a content download with a hotfix whose signature fails,
 * message display and cleanup, a refused licence request, and building and importing an offline
 * download folder. They also cover when a terminate request is refused; the shared collection
 * keeps all of them from running in parallel.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared;
using Xunit;

namespace Telbetra.Tests.Notification
{
    /// <summary>
    /// The services of the notification service (007 with part 004), each requested over the IPC channel as the
    /// host does, against the server replacement's test repository (.ci/run); the dialogs are answered as a user does.
    /// </summary>
    [Collection("Notification")]
    public class NotificationServiceTests
    {
        /// <summary>
        /// A fragment of the content dialog's title, used as the regular expression for the window
        /// search.
        /// </summary>
        private const string ContentDialog = "Installation sind neue Inhalte";

        [Fact]
        public void ShowContentsInstallsTheChosenUpdateAndRefusesAHotfixWhoseSignatureFails()
        {
            // No trusted certificate for the test repository's code signing: the hotfix's signature does not verify.
            using (var service = new NotificationService(codesignCa: ""))
            {
                // The request goes out first because its answer arrives only after the dialog is
                // closed; the clicks then run on this thread.
                Task<ServiceResult> call = service.Call("show_contents");
                NotificationService.Click(ContentDialog, 24, 183);      // Updates: 9.0.0.0
                NotificationService.Click("^Herunterladen$");
                // call_return is read as text through Value, so the boolean shows as "True".
                Assert.Equal("True", Value(NotificationService.Result(call), "call_return"));

                string conf = Path.Combine(service.Downloaded, "ftpdownload-1.0.0.0.conf");
                string prerequisite = Path.Combine(service.Downloaded, "prerequisites", "9.0.0.0", "prereq.txt");
                // The download goes on after the request answers, so the test polls until the
                // prerequisite exists and the configuration file lists readme.htm.
                NotificationService.Pump(() => File.Exists(prerequisite) && File.Exists(conf) && File.ReadAllText(conf).Contains("readme.htm="));
                Assert.True(File.Exists(Path.Combine(service.Downloaded, "setup.txt")));
                Assert.Contains("NewProductVersion=9.0.0.0", File.ReadAllText(conf));

                call = service.Call("show_contents");
                NotificationService.Click(ContentDialog, 24, 239);      // Hotfixes: 1.0.0.0-1
                NotificationService.Click("^Herunterladen$");
                NotificationService.Result(call);
                // The test polls until the hotfix's appendix folder exists and holds no .cab file.
                // The one-second sleep then allows further work before the checks that no fix
                // folder appeared and the configuration gained no LastFixesVersion.
                string appendix = Path.Combine(service.Directory, "Data", "STS", "Hotfixes", "6f1d2c3b-0003-4a00-8000-000000000001.local", "appendix");
                NotificationService.Pump(() => Directory.Exists(appendix) && Directory.GetFiles(appendix, "*.cab").Length == 0);
                System.Threading.Thread.Sleep(1000);
                Assert.False(Directory.Exists(Path.Combine(service.Downloaded, "Telbetra_Fix_1")));
                Assert.DoesNotContain("LastFixesVersion", File.ReadAllText(conf));
            }
        }

        [Fact]
        public void ShowMessagesShowsNewMessagesMarksThemReadAndDeletesOldOnesOnTheNextCheck()
        {
            using (var service = new NotificationService())
            {
                string storage = Path.Combine(service.Directory, "Data", "STS", "Messaging");
                string current = Path.Combine(storage, "6f1d2c3b-0005-4a00-8000-000000000001.local");
                string old = Path.Combine(storage, "6f1d2c3b-0005-4a00-8000-000000000002.local");
                // The read marker's file name includes the current user name.
                string read = "default_" + Environment.UserName + ".read";

                // Call turns "false" into a boolean item, and any other value stays a string.
                Task<ServiceResult> call = service.Call("show_messages", "is_automatic_check=false");
                // Waits for the message window to appear before the OK click is made.
                NotificationService.Window("^Nachricht vom ");
                NotificationService.Click("^OK$");
                NotificationService.Result(call);
                // After the first check, both messages are downloaded, but only the current one
                // gets the read marker.
                Assert.True(File.Exists(Path.Combine(current, "appendix", "index.htm")));
                Assert.True(File.Exists(Path.Combine(current, "appendix", read)));
                Assert.True(File.Exists(Path.Combine(old, "appendix", "index.htm")));
                Assert.False(File.Exists(Path.Combine(old, "appendix", read)));

                // Released 120 days ago: deleted before the next check downloads.
                call = service.Call("show_messages", "is_automatic_check=false");
                NotificationService.Window("^Nachricht vom ");
                NotificationService.Click("^OK$");
                NotificationService.Result(call);
                // The second check removes only the old message's folder; the current one stays.
                Assert.True(Directory.Exists(current));
                Assert.False(Directory.Exists(old));
            }
        }

        [Fact]
        public void GetNewLicensesIsRefusedAndCopiesNothing()
        {
            using (var service = new NotificationService())
            {
                Task<ServiceResult> call = service.Call("get_new_licenses");
                NotificationService.Click("^OK$");                      // "Es sind keine neuen Lizenzen verfügbar."
                NotificationService.Result(call);
                // The licences folder may be missing or empty; either passes.
                string licenses = Path.Combine(service.Directory, "Install", "install", "licenses");
                Assert.False(Directory.Exists(licenses) && Directory.EnumerateFileSystemEntries(licenses).Any());
            }
        }

        [Fact]
        public void PrepareExternalDownloadBuildsTheOfflineFolderThatImportExternalDownloadInstalls()
        {
            using (var service = new NotificationService())
            {
                // A download first: the task window has been shown when the import's rows are added.
                Task<ServiceResult> call = service.Call("show_contents");
                NotificationService.Click(ContentDialog, 24, 183);      // Updates: 9.0.0.0
                NotificationService.Click("^Herunterladen$");
                NotificationService.Result(call);
                // Waits until the running-tasks window has closed, so the prepare step starts only
                // after it.
                NotificationService.Pump(() => !NotificationService.IsShown("^Laufende Aufgaben$"));

                string target = Path.Combine(service.Directory, "offline");
                // The prepare step writes into download_extern below the given target.
                NotificationService.Result(service.Call("prepare_external_download", "target_directory=" + target));

                string folder = Path.Combine(target, "download_extern");
                string[] programFiles =
                {
                    "Telbetra.Framework.dll", "Telbetra.Framework.ApplicationServices.dll", "Telbetra.Framework.Interop.dll", "Telbetra.Framework.Interop.Licensing.dll",
                    "Telbetra.Framework.Licensing.dll", "Telbetra.Framework.Version.dll", "Telbetra.STS.Shared.dll", "Telbetra.STS.Shared.UI.dll",
                    "Telbetra.STS.Shared.Version.dll", "Telbetra.STS.Client.dll", "Telbetra.STS.Client.UI.dll", "Telbetra.STS.Client.Web.dll",
                    "Telbetra.STS.Client.Download.exe", "res_deU.dll",
                };
                // Both lists are sorted before comparing, so the folder must hold exactly these
                // files, no more and no fewer.
                Assert.Equal(programFiles.OrderBy(name => name), Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(name => name));
                foreach (SchemaId schema in new[] { SchemaId.Updates, SchemaId.Hotfixes, SchemaId.Prerequisites })
                {
                    // Each of the three schemas must have its own .bin file under STS.
                    Assert.True(File.Exists(Path.Combine(folder, "STS", schema + ".bin")), schema.ToString());
                }

                // The offline downloader (006) fetches what the folder lists.
                var manager = new ExternalDownloadManager();
                // The offline downloader runs in this process and is waited on before the import
                // starts.
                manager.ExecuteAsync(folder, manager.GetReleasedContents(folder)).Wait();

                call = service.Call("import_external_download", "target_directory=" + folder);
                // has_update comes back as text and must read "True".
                Assert.Equal("True", Value(NotificationService.Result(call), "has_update"));
                // Files land after the answer, so the test polls for the fix file.
                NotificationService.Pump(() => File.Exists(Path.Combine(service.Downloaded, "Telbetra_Fix_1", "Files", "fix.txt")));
                Assert.True(File.Exists(Path.Combine(service.Downloaded, "setup.txt")));
                Assert.True(File.Exists(Path.Combine(service.Downloaded, "prerequisites", "9.0.0.0", "prereq.txt")));

                // The window shown modeless for the download is shown modally again: a second import, then a plain terminate.
                NotificationService.Result(service.Call("import_external_download", "target_directory=" + folder));
                // Terminate with false is accepted once nothing is running, and the process must
                // then exit within ten seconds.
                Assert.True(service.Client.RequestTerminate(false));
                Assert.True(service.Ended());
            }
        }

        [Fact]
        public void TerminateIsRefusedWhileADownloadRunsAndEndsTheServiceAfter()
        {
            // Nothing listens at the content server's address: each file is tried three times, two seconds apart.
            using (var service = new NotificationService("ftp://127.0.0.1:2139/"))
            {
                // The hotfix download starts here but cannot connect to the content server.
                Task<ServiceResult> call = service.Call("show_contents");
                NotificationService.Click(ContentDialog, 24, 239);      // Hotfixes: 1.0.0.0-1
                NotificationService.Click("^Herunterladen$");
                NotificationService.Result(call);

                // Terminate runs as a task because its answer may take a while; the pump clicks
                // away any error dialog until that task completes.
                Task<bool> terminate = Task.Run(() => service.Client.RequestTerminate(false));
                NotificationService.Pump(() =>
                {
                    // The failed download is reported (HandleException).
                    if (NotificationService.IsShown("^OK$"))
                    {
                        NotificationService.Click("^OK$");
                    }
                    return terminate.IsCompleted;
                });
                // The request completes with false: it was refused while the download was still
                // running.
                Assert.False(terminate.Result);

                // Accepted once the download is over, also while a dialog is open.
                service.Call("show_contents");
                // The new content request is never awaited; terminate must succeed while its
                // dialog is open.
                NotificationService.Window(ContentDialog);
                Assert.True(service.Client.RequestTerminate(false));
                Assert.True(service.Ended());
            }
        }

        [Fact]
        public void TerminateIsRefusedWhileTheImportWindowIsModal()
        {
            using (var service = new NotificationService())
            {
                string target = Path.Combine(service.Directory, "offline");
                string folder = Path.Combine(target, "download_extern");
                NotificationService.Result(service.Call("prepare_external_download", "target_directory=" + target));
                var manager = new ExternalDownloadManager();
                manager.ExecuteAsync(folder, manager.GetReleasedContents(folder)).Wait();

                // A pipe in the hotfix's folder holds its import (every file of the folder is copied) until it is opened for writing.
                string pipe = Path.Combine(Path.GetDirectoryName(Directory.GetFiles(folder, "Telbetra_Fix_1.content", SearchOption.AllDirectories)[0]), "hold");
                // mkfifo creates a named pipe, and opening it for reading blocks until a writer
                // opens it.
                Process.Start("mkfifo", "\"" + pipe + "\"").WaitForExit();
                Task<ServiceResult> call = service.Call("import_external_download", "target_directory=" + folder);
                // The running-tasks window shows the import is under way while the pipe holds it.
                NotificationService.Window("^Laufende Aufgaben$");
                // Terminate is refused while the import is stuck on the pipe.
                Assert.False(service.Client.RequestTerminate(false));
                // Opening the pipe for writing and closing it at once releases the blocked reader,
                // so the import can finish.
                File.Open(pipe, FileMode.Open, FileAccess.Write).Dispose();
                NotificationService.Result(call);
                // After the import answers, terminate is accepted and the process exits.
                Assert.True(service.Client.RequestTerminate(false));
                Assert.True(service.Ended());
            }
        }

        /// <summary>
        /// Fails, with the item name as message, when the answer lacks the item; otherwise returns
        /// the item's value as text.
        /// </summary>
        private static string Value(ServiceResult result, string name)
        {
            ExchangeItemValue value;
            Assert.True(result.Data.TryGetValue(name, out value), name);
            return value.GetString();
        }
    }
}
