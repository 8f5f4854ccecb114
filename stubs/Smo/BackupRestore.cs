// Stand-in for SQL Server's management objects (SMO), Microsoft.SqlServer.Management.Smo.Backup and Restore: full
// backup and restore of a database as part 003 calls them. A backup file is a zip holding filelist.tsv (LogicalName,
// PhysicalName, Type D/L, Size) and the entries D (data file) and L (log file).

using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    public enum DeviceType
    {
        File
    }

    public enum BackupTruncateLogType
    {
        TruncateOnly
    }

    public enum RestoreActionType
    {
        Database
    }

    /// <summary>
    /// Progress of a backup or restore.
    /// </summary>
    public class PercentCompleteEventArgs : ServerMessageEventArgs
    {
        public PercentCompleteEventArgs(int percent, string message)
            : base(message)
        {
            m_Percent = percent;
        }

        public int Percent
        {
            get
            {
                return m_Percent;
            }
        }

        private readonly int m_Percent;
    }

    public delegate void PercentCompleteEventHandler(object sender, PercentCompleteEventArgs e);

    public class BackupDeviceItem
    {
        public BackupDeviceItem(string name, DeviceType deviceType)
        {
            Name = name;
        }

        internal string Name { get; private set; }
    }

    public class RelocateFile
    {
        public RelocateFile(string logicalFileName, string physicalFileName)
        {
            LogicalFileName = logicalFileName;
            PhysicalFileName = physicalFileName;
        }

        internal string LogicalFileName { get; private set; }

        internal string PhysicalFileName { get; private set; }
    }

    /// <summary>
    /// What Backup and Restore share: the device (one file), the database, and the progress events.
    /// </summary>
    public abstract class BackupRestoreBase
    {
        public List<BackupDeviceItem> Devices { get; } = new List<BackupDeviceItem>();

        public string Database { get; set; }

        /// <summary>
        /// PercentComplete is raised every this many percent; 0 = never.
        /// </summary>
        public int PercentCompleteNotification { get; set; }

        public event PercentCompleteEventHandler PercentComplete;

        /// <summary>
        /// Never raised: the only device is one file.
        /// </summary>
        public event ServerMessageEventHandler NextMedia;

        public event ServerMessageEventHandler Complete;

        internal string DeviceFile
        {
            get
            {
                return Devices[0].Name;
            }
        }

        /// <summary>
        /// Copies source to target, counting the bytes against total for PercentComplete.
        /// </summary>
        internal void Copy(Stream source, Stream target, long total)
        {
            var buffer = new byte[4096];
            int read;
            while ((read = source.Read(buffer, 0, buffer.Length)) > 0)
            {
                target.Write(buffer, 0, read);
                m_Done += read;
                Progress(total == 0 ? 100 : (int)(m_Done * 100 / total));
            }
        }

        internal void Finish(string message)
        {
            Progress(100);
            m_Done = 0;
            m_Reported = 0;
            ServerMessageEventHandler handler = Complete;
            if (handler != null)
            {
                handler(this, new ServerMessageEventArgs(message));
            }
        }

        private void Progress(int percent)
        {
            PercentCompleteEventHandler handler = PercentComplete;
            while (PercentCompleteNotification > 0 && m_Reported + PercentCompleteNotification <= percent)
            {
                m_Reported += PercentCompleteNotification;
                if (handler != null)
                {
                    handler(this, new PercentCompleteEventArgs(m_Reported, m_Reported + " percent processed."));
                }
            }
        }

        private long m_Done;
        private int m_Reported;
    }

    /// <summary>
    /// A full backup of a database into one file.
    /// </summary>
    public class Backup : BackupRestoreBase
    {
        /// <summary>
        /// True overwrites the backup file; false refuses an existing one (sets are not appended).
        /// </summary>
        public bool Initialize { get; set; }

        /// <summary>
        /// Applies to log backups only; a full backup leaves the log as it is.
        /// </summary>
        public BackupTruncateLogType LogTruncation { get; set; }

        /// <exception cref="InvalidOperationException">The database does not exist.</exception>
        public void SqlBackup(Server server)
        {
            string[] files = server.FindDatabase(Database);
            if (files == null)
            {
                throw new InvalidOperationException("Database '" + Database + "' does not exist.");
            }
            long total = new FileInfo(files[1]).Length + new FileInfo(files[2]).Length;
            using (var stream = new FileStream(DeviceFile, Initialize ? FileMode.Create : FileMode.CreateNew))
            using (var archive = new ZipArchive(stream, ZipArchiveMode.Create))
            {
                using (var list = new StreamWriter(archive.CreateEntry("filelist.tsv").Open()))
                {
                    list.WriteLine(files[0] + "\t" + files[1] + "\tD\t" + new FileInfo(files[1]).Length);
                    list.WriteLine(files[0] + "_log\t" + files[2] + "\tL\t" + new FileInfo(files[2]).Length);
                }
                for (int i = 1; i <= 2; i++)
                {
                    using (Stream source = File.OpenRead(files[i]))
                    using (Stream target = archive.CreateEntry(i == 1 ? "D" : "L").Open())
                    {
                        Copy(source, target, total);
                    }
                }
            }
            Finish("BACKUP DATABASE successfully processed " + total + " bytes.");
        }
    }

    /// <summary>
    /// Restores a database from a backup file, under the name Database, its files moved by RelocateFiles.
    /// </summary>
    public class Restore : BackupRestoreBase
    {
        public List<RelocateFile> RelocateFiles { get; } = new List<RelocateFile>();

        public RestoreActionType Action { get; set; }

        /// <summary>
        /// True allows restoring over an existing database.
        /// </summary>
        public bool ReplaceDatabase { get; set; }

        /// <summary>
        /// The files in the backup: 0 LogicalName, 1 PhysicalName, 2 Type (D data, L log), 3 Size.
        /// </summary>
        public DataTable ReadFileList(Server server)
        {
            var table = new DataTable();
            table.Columns.Add("LogicalName");
            table.Columns.Add("PhysicalName");
            table.Columns.Add("Type");
            table.Columns.Add("Size", typeof(long));
            using (ZipArchive archive = ZipFile.OpenRead(DeviceFile))
            using (var list = new StreamReader(archive.GetEntry("filelist.tsv").Open()))
            {
                string line;
                while ((line = list.ReadLine()) != null)
                {
                    string[] fields = line.Split('\t');
                    table.Rows.Add(fields[0], fields[1], fields[2], long.Parse(fields[3]));
                }
            }
            return table;
        }

        /// <exception cref="InvalidOperationException">The database exists and ReplaceDatabase is false; a logical
        /// name to relocate is not in the backup; a target file belongs to another database.</exception>
        public void SqlRestore(Server server)
        {
            DataRow[] rows = ReadFileList(server).Select();
            string[] existing = server.FindDatabase(Database);
            if (existing != null && !ReplaceDatabase)
            {
                throw new InvalidOperationException("Database '" + Database + "' already exists; restoring over it needs ReplaceDatabase.");
            }
            RelocateFile unknown = RelocateFiles.FirstOrDefault(r => !rows.Any(row => (string)row[0] == r.LogicalFileName));
            if (unknown != null)
            {
                throw new InvalidOperationException("Logical file '" + unknown.LogicalFileName + "' is not part of the backup.");
            }
            var targets = new Dictionary<string, string>();
            foreach (DataRow row in rows)
            {
                RelocateFile relocate = RelocateFiles.LastOrDefault(r => r.LogicalFileName == (string)row[0]);
                string path = Path.GetFullPath(relocate != null ? relocate.PhysicalFileName : (string)row[1]);
                server.CheckFileFree(path, Database);
                targets[(string)row[2]] = path;
            }
            long total = rows.Sum(row => (long)row[3]);
            using (ZipArchive archive = ZipFile.OpenRead(DeviceFile))
            {
                foreach (KeyValuePair<string, string> target in targets)
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(target.Value));
                    using (Stream source = archive.GetEntry(target.Key).Open())
                    using (Stream file = File.Create(target.Value))
                    {
                        Copy(source, file, total);
                    }
                }
            }
            if (existing != null)
            {
                foreach (string old in existing.Skip(1).Except(targets.Values))
                {
                    File.Delete(old);
                }
            }
            server.SetDatabase(Database, targets["D"], targets["L"]);
            Finish("RESTORE DATABASE successfully processed " + total + " bytes.");
        }
    }
}
