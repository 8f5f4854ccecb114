using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;
using System;
using System.Diagnostics;

namespace Telbetra.Framework.Data.Management
{
  using PercentCompleteEventArgs = Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs;
  using ServerMessageEventArgs = Microsoft.SqlServer.Management.Common.ServerMessageEventArgs;

  // Backup
  // 

  /// <summary>
  /// Defines an instance of the methods to backup a database.
  /// </summary>
  /// 
  public class DatabaseBackup : Database
  {
    // Contructor
    // 
    /// <summary>
    /// Exposes the contructor to create a new DatabaseBackup
    /// with a deep copy of another DatabaseBackup instance.
    /// The copy will contain the properties of the copied instance.
    /// </summary>
    /// 
    /// <param name="other">The copied DatabaseBackup instance</param>
    /// 
    /// <exception cref="ArgumentNullException">other cannot be null</exception>
    /// 
    public DatabaseBackup(DatabaseBackup other) : base(other)
    { }

    /// <summary>
    /// Exposes the contructor to create a new DatabaseBackup
    /// using a login definition that contains the credentials
    /// to connect to a database engine instance.
    /// </summary>
    /// 
    /// <param name="login">The login. Cannot be null</param>
    /// 
    /// <exception cref="ArgumentNullException">login cannot be null</exception>
    /// 
    public DatabaseBackup(DatabaseServerLogin login)
      : base(login)
    { }

    /// <summary>
    /// Dispose(true) runs internal_dispose before the base release; the finally block makes sure
    /// the base class still releases its resources if internal_dispose throws.
    /// </summary>
    [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        try
        {
          internal_dispose();
        }
        finally
        {
          base.Dispose(true);
        }
      }
      else
      {
        // When called from a finalizer, only the base Dispose(false) runs, because this class has
        // no managed state of its own to touch there.
        base.Dispose(false);
      }
    }

    private void internal_dispose() { }

    public event PercentCompleteEventHandler PercentComplete;
    protected void raise_PercentComplete(object sender, PercentCompleteEventArgs e)
    {
      // The delegate is copied to a local first, so a subscriber removed on another thread between
      // the null check and the call cannot cause a NullReferenceException.
      PercentCompleteEventHandler handler = PercentComplete;
      if (handler != null)
        handler(sender, e);
    }
    public event ServerMessageEventHandler NextMedia;
    protected void raise_NextMedia(object sender, ServerMessageEventArgs e)
    {
      ServerMessageEventHandler handler = NextMedia;
      if (handler != null)
        handler(sender, e);
    }
    public event ServerMessageEventHandler Complete;
    protected void raise_Complete(object sender, ServerMessageEventArgs e)
    {
      ServerMessageEventHandler handler = Complete;
      if (handler != null)
        handler(sender, e);
    }

    /// <summary>
    /// Exposes the method to initiate a backup operation of the database.
    /// </summary>
    /// 
    /// <param name="logicalDatabaseName">The logical name of the database</param>
    /// <param name="backupFileName">The .bkp file name receiving the database backup data</param>
    /// 
    /// <exception cref="ArgumentNullException">logicalDatabaseName and backupFileName cannot be null</exception>
    /// 
    public void Execute(string logicalDatabaseName, string backupFileName)
    {
      Debug.Assert(logicalDatabaseName != null, "logicalDatabaseName != nullptr");
      if (logicalDatabaseName == null) throw new ArgumentNullException("logicalDatabaseName");

      Debug.Assert(backupFileName != null, "backupFileName != nullptr");
      if (backupFileName == null) throw new ArgumentNullException("backupFileName");

      //
      // Create server connection
      ServerConnection serverConnection = new ServerConnection(Login.ServerInstance, Login.UserName, Login.Password);

      // Parameterize
      serverConnection.LoginSecure = Login.LoginSecure;
      serverConnection.ConnectTimeout = Login.ConnectionTimeout;
      // Zero means no statement timeout. A backup of a large database can run far longer than any
      // fixed limit, and a timeout would abort it partway.
      serverConnection.StatementTimeout = 0;

      Server server = new Server(serverConnection);

      //
      // Backup
      Backup backup = new Backup();

      // Initialize overwrites the existing backup sets in the file instead of appending to them,
      // so each run leaves exactly one backup in the target file.
      backup.Initialize = true;
      backup.LogTruncation = BackupTruncateLogType.TruncateOnly;
      backup.Database = logicalDatabaseName;
      // The device is a plain file path as the SQL Server service sees it, not as the calling
      // process sees it.
      backup.Devices.Add(new BackupDeviceItem(backupFileName, DeviceType.File));

      // A notification every 1 percent gives callers up to 100 PercentComplete events per backup.
      backup.PercentCompleteNotification = 1;
      backup.PercentComplete += OnPercentComplete;
      backup.NextMedia += OnNextMedia;
      backup.Complete += OnComplete;
      // SqlBackup blocks until the backup finishes. The three events below are raised on the SMO
      // side during this call and are forwarded to this instance's subscribers.
      backup.SqlBackup(server);
    }

    #region Event handlers

    /// <summary>
    /// OnPercentComplete, OnNextMedia and OnComplete relay SMO events, keeping the original sender,
    /// to the public events of the same name.
    /// </summary>
    void OnPercentComplete(object sender, PercentCompleteEventArgs e)
    {
      PercentCompleteEventHandler handler = PercentComplete;
      if (handler != null)
        handler(sender, e);
    }

    void OnNextMedia(object sender, ServerMessageEventArgs e)
    {
      ServerMessageEventHandler handler = NextMedia;
      if (handler != null)
        handler(sender, e);
    }

    void OnComplete(object sender, ServerMessageEventArgs e)
    {
      ServerMessageEventHandler handler = Complete;
      if (handler != null)
        handler(sender, e);
    }

    #endregion
  } // end-of-class
} // namespace
