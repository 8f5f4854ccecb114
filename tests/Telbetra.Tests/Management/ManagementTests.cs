/*
 * Runs database backup, restore, validation and plain statements against a store folder created
 * for each test and named through an environment variable. The constructor creates a Sales
 * database holding an Orders table, an index and two rows, and Dispose deletes the whole folder.
 * The tests cover backup progress and messages, restore under a new name and folder, and refusal
 * to restore over an existing database without replace. They also cover validation after bytes of
 * the data file are overwritten, statement output with and without a header, login checking
 * against a logins file, and the native bridge that relays backup events.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using Telbetra.Framework.Data.Management;
using Xunit;

namespace Telbetra.Tests.Management
{
    /// <summary>
    /// Part 003's jobs through its own classes, against a fresh SQLite store (stubs/Smo) with one database, Sales.
    /// </summary>
    public class ManagementTests : IDisposable
    {
        /// <summary>
        /// xUnit builds one class instance per test, so each test gets its own store folder.
        /// </summary>
        private readonly string m_Store = Path.Combine(Path.GetTempPath(), "sqlstore-" + Guid.NewGuid().ToString("N"));
        private readonly DatabaseServerLogin m_Login = new DatabaseServerLogin("local", "", "", true);

        public ManagementTests()
        {
            // The variable is process-wide and is set before the first database call of the test.
            Environment.SetEnvironmentVariable("TELBETRA_SQLSTORE", m_Store);
            // The database is created through master first, then filled by a second statement run
            // against Sales itself.
            new DatabaseStatement(m_Login).Execute("master", "CREATE DATABASE Sales", "");
            new DatabaseStatement(m_Login).Execute("Sales", "CREATE TABLE Orders(Id INTEGER PRIMARY KEY, Customer TEXT); CREATE INDEX IxCustomer ON Orders(Customer); INSERT INTO Orders(Customer) VALUES ('Meier'), ('Huber')", "");
        }

        public void Dispose()
        {
            Directory.Delete(m_Store, true);
        }

        [Fact]
        public void BackupThenRestoreUnderNewNameWithRelocation()
        {
            string file = Path.Combine(m_Store, "Sales.bkp");
            var percents = new List<int>();
            var messages = new List<string>();
            var backup = new DatabaseBackup(m_Login);
            backup.PercentComplete += (s, e) => percents.Add(e.Percent);
            backup.Complete += (s, e) => messages.Add(e.Message);
            backup.Execute("Sales", file);
            // One progress event per percent: a single backup must raise exactly 100 of them.
            Assert.Equal(100, percents.Count);
            Assert.StartsWith("BACKUP DATABASE successfully processed", Assert.Single(messages));

            string target = Path.Combine(m_Store, "Moved");
            var restore = new DatabaseRestore(m_Login);
            restore.Complete += (s, e) => messages.Add(e.Message);
            // The fifth argument is the replace flag, as the refusal test shows; it is false here
            // because Sales2 does not exist yet.
            restore.Execute(file, target, "Sales2", "Sales2", false, true);
            // messages[0] still holds the backup's message, so the restore's message is at index
            // 1.
            Assert.StartsWith("RESTORE DATABASE successfully processed", messages[1]);
            Assert.True(File.Exists(Path.Combine(target, "Sales2.mdf")) && File.Exists(Path.Combine(target, "Sales2.ldf")));
            // Rows come back as comma-and-tab separated fields, one row per line, which shows the
            // restored copy holds the original rows.
            Assert.StartsWith("1,\tMeier" + Environment.NewLine + "2,\tHuber", new DatabaseStatement(m_Login).Execute("Sales2", "SELECT Id, Customer FROM Orders ORDER BY Id", ""));
        }

        [Fact]
        public void RestoreWithoutReplaceOntoExistingDatabaseIsRefused()
        {
            string file = Path.Combine(m_Store, "Sales.bkp");
            new DatabaseBackup(m_Login).Execute("Sales", file);
            // Emptying the table after the backup makes a later restore visible through the
            // returning Meier row.
            new DatabaseStatement(m_Login).Execute("Sales", "DELETE FROM Orders", "");

            // Without replace, the existing Sales must stay untouched; the next assertion shows
            // that the refused call left the table empty.
            Assert.Throws<InvalidOperationException>(() => new DatabaseRestore(m_Login).Execute(file, m_Store, "Sales", "Sales", false, false));
            Assert.DoesNotContain("Meier", new DatabaseStatement(m_Login).Execute("Sales", "SELECT Customer FROM Orders", ""));
            // The same restore with replace set to true succeeds and brings the backed-up rows
            // back.
            new DatabaseRestore(m_Login).Execute(file, m_Store, "Sales", "Sales", true, false);
            Assert.Contains("Meier", new DatabaseStatement(m_Login).Execute("Sales", "SELECT Customer FROM Orders", ""));
        }

        [Fact]
        public void ValidateReturnsOnlyErrors()
        {
            // A healthy database yields no entries in any validation mode.
            foreach (DatabaseValidationMode mode in Enum.GetValues(typeof(DatabaseValidationMode)))
            {
                Assert.Empty(new DatabaseValidation(m_Login).Execute("Sales", mode));
            }

            // Page 2 holds the Orders table: its cell pointers are overwritten.
            using (FileStream data = File.OpenWrite(Path.Combine(m_Store, "local", "Data", "Sales.mdf")))
            {
                // 4096 + 8 places the write 8 bytes into the second 4096-byte block of the data
                // file.
                data.Seek(4096 + 8, SeekOrigin.Begin);
                data.Write(new byte[] { 0xFF, 0xFF, 0xFF, 0xFF }, 0, 4);
            }
            // After the damage, only the data-and-indexes mode is checked, and it must report
            // something.
            Assert.NotEmpty(new DatabaseValidation(m_Login).Execute("Sales", DatabaseValidationMode.DataAndIndexes));
        }

        [Fact]
        public void StatementWithAndWithoutColumnHeader()
        {
            string nl = Environment.NewLine;
            // With a header, the header text comes first. Output always ends with a blank line,
            // the row count and another blank line.
            Assert.Equal("Id,\tCustomer" + nl + "1,\tMeier" + nl + "2,\tHuber" + nl + nl + "(2 row(s) affected)" + nl + nl,
                new DatabaseStatement(m_Login).Execute("Sales", "SELECT Id, Customer FROM Orders ORDER BY Id", "Id,\tCustomer"));
            Assert.Equal("1,\tMeier" + nl + "2,\tHuber" + nl + nl + "(2 row(s) affected)" + nl + nl,
                new DatabaseStatement(m_Login).Execute("Sales", "SELECT Id, Customer FROM Orders ORDER BY Id", ""));
        }

        [Fact]
        public void LoginNotInTheServersLoginsIsRefused()
        {
            // The logins file holds one tab-separated name and password. The login with the right
            // password reads rows, and the one with the wrong password throws
            // UnauthorizedAccessException.
            File.WriteAllText(Path.Combine(m_Store, "local", "logins.tsv"), "admin\tsecret\n");

            Assert.Throws<UnauthorizedAccessException>(() => new DatabaseStatement(new DatabaseServerLogin("local", "admin", "wrong", false)).Execute("Sales", "SELECT 1", ""));
            Assert.Contains("Meier", new DatabaseStatement(new DatabaseServerLogin("local", "admin", "secret", false)).Execute("Sales", "SELECT Customer FROM Orders", ""));
        }

        [Fact]
        public unsafe void NativeHostGetsTheBackupNoticesThroughTheBridge()
        {
            // Builds native-shaped structures by hand: a string buffer, a login whose
            // implementation block holds a GCHandle to the managed login at offset 4, and a backup
            // whose root holds a GCHandle to the managed backup.
            IntPtr text = Marshal.StringToHGlobalUni("Sales");
            var name = new K_LStringW();
            name.Base.Buffer = (char*)text;
            GCHandle loginHandle = GCHandle.Alloc(m_Login);
            IntPtr loginImpl = Marshal.AllocHGlobal(8);
            Marshal.WriteInt32(loginImpl, 4, GCHandle.ToIntPtr(loginHandle).ToInt32());
            var nativeLogin = new K_DatabaseServerLogin();
            nativeLogin.Impl = (byte*)loginImpl;
            var backup = new DatabaseBackup(NativeConverter.ToManagedServerLogin(&nativeLogin));
            GCHandle backupHandle = GCHandle.Alloc(backup);
            var nativeBackup = new K_DatabaseBackupImpl();
            nativeBackup.Root.Handle = GCHandle.ToIntPtr(backupHandle).ToInt32();
            var calls = new List<string>();
            // Records the name of each callback the bridge forwards, in place of a native call.
            ClassStatics.NativeCallback = (native, callback, sender, e) => calls.Add(callback);

            // The adapter relays events only while it lives. The second backup after disposal adds
            // nothing, so 100 progress calls plus one OnComplete make 101.
            using (new DatabaseBackupCallbackAdapter(&nativeBackup))
            {
                backup.Execute(NativeConverter.ToManagedString(&name), Path.Combine(m_Store, "Sales.bkp"));
            }
            backup.Execute("Sales", Path.Combine(m_Store, "Sales.bkp"));
            Assert.Equal(101, calls.Count);
            Assert.Equal("OnComplete", calls[100]);
            // The validation mode mapping is checked for one value.
            Assert.Equal(DatabaseValidationMode.PhysicalOnly, NativeConverter.ToManagedValidationMode(AT_DatabaseValidationMode.PhysicalOnly));
            // Handles and unmanaged blocks are freed only after both backups, since the converted
            // login and backup were reached through them.
            backupHandle.Free();
            loginHandle.Free();
            Marshal.FreeHGlobal(loginImpl);
            Marshal.FreeHGlobal(text);
        }
    }
}
