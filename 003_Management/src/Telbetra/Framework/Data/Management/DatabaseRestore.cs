using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;
using System;
using System.Diagnostics;

namespace Telbetra.Framework.Data.Management
{
	using PercentCompleteEventArgs = Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs;
	using ServerMessageEventArgs = Microsoft.SqlServer.Management.Common.ServerMessageEventArgs;

	// DatabaseRestore
	// 

	/// <summary>
	/// Defines an instance of the methods to restore a database
	/// from  a backup file.
	/// </summary>
	/// 
	public class DatabaseRestore : Database
	{
		// Contructor

		/// <summary>
		/// Exposes the contructor to create a new DatabaseRestore
		/// with a deep copy of another DatabaseRestore instance.
		/// The copy will contain the properties of the copied instance.
		/// </summary>
		/// 
		/// <param name="other">The copied DatabaseRestore instance</param>
		/// 
		/// <exception cref="ArgumentNullException">other cannot be null</exception>
		/// 
		public DatabaseRestore(DatabaseRestore other) : base(other)
		{ 
		}

		/// <summary>
		/// Exposes the contructor to create a new DatabaseRestore
		/// using a login definition.
		/// </summary>
		/// 
		/// <param name="login">The login. Cannot be null</param>
		/// 
		/// <exception cref="ArgumentNullException">login cannot be null</exception>
		/// 
		public DatabaseRestore(
      DatabaseServerLogin login
      )
			: base(
        login
       )
		{ }

		// Protected methods

		[System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
		protected override void Dispose(bool disposing)
		{
			// The Dispose pattern matches DatabaseBackup: the base release always runs, even if
			// internal_dispose throws.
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
				base.Dispose(false);
			}
		}

	// Private methods

private void internal_dispose() { }

	// Events
    public event PercentCompleteEventHandler PercentComplete;
    protected void raise_PercentComplete(object sender, PercentCompleteEventArgs e)
		{
      // Copying to a local guards against a subscriber removing itself between the check and the
      // invocation.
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

		// Public methods

		/// <summary>
		/// Exposes the method to restore the database file.
		/// </summary>
		/// 
		/// <param name="backupFileName">The backup file (.bkp) of the database</param>
		/// <param name="targetDirectory"> The repository where to restore the database file</param>
		/// <param name="targetFileName">The database file</param>
		/// <param name="logicalDatabaseName">The logical name in the engine of the database file</param>
		/// <param name="replaceDatabase">True to overwrite an existing database</param>
		/// <param name="relocateDatabase">True to relocation the database to another directory</param>
		/// 
		/// <exception cref="ArgumentNullException">Any of the arguments cannot be null</exception>
		///
		public void Execute(
			string backupFileName,
			string targetDirectory,
			string targetFileName,
			string logicalDatabaseName,
			bool replaceDatabase,
			bool relocateDatabase
			)
		{
			Debug.Assert(
        backupFileName != null, 
        "backupFileName != nullptr"
        );
			if (backupFileName == null) throw new System.ArgumentNullException(
        "backupFileName"
        );

			Debug.Assert(
        targetDirectory != null, 
        "targetDirectory != nullptr"
        );
			if (targetDirectory == null) throw new System.ArgumentNullException(
        "targetDirectory"
        );

			Debug.Assert(
        targetFileName != null, 
        "targetFileName != nullptr"
        );

			if (targetFileName == null) throw new System.ArgumentNullException
        (
        "targetFileName"
        )
				;

			Debug.Assert(logicalDatabaseName != null, "logicalDatabaseName != nullptr");
			if (logicalDatabaseName == null) throw new System.ArgumentNullException(
        "logicalDatabaseName"
        )
				;

			ServerConnection 
        serverConnection = new ServerConnection(
          Login.ServerInstance, 
          Login.UserName, 
          Login.Password
          );

			// Parameterize
			serverConnection.LoginSecure = Login.LoginSecure;
      serverConnection.ConnectTimeout = Login.ConnectionTimeout;
      // Zero disables the statement timeout, so a long restore is never cut off by the client.
      serverConnection.StatementTimeout = 0;

			Server 
      server = new Server(
        serverConnection
        );

			//
			// Restore
			//
			Restore 
        restore = new Restore();

      // Use the backup file as the restore source.
      restore.Devices.Add(new BackupDeviceItem(backupFileName, DeviceType.File));

			string 
			// It is necessary to obtain:
			// * The database file name logical name
			dataFileLogical_Name = string.Empty;

			string 
			// * The log file name logical name
			logFileLogical_Name = string.Empty,
			// * The database file physical name
			dataFilePhysicalName = string.Empty,
			// * The log file physical name
			logFilePhysicalName = string.Empty;

			// Read the file list from the backup file.
			// The file list from ReadFileList is read by column position: 0 is the logical name, 1
			// is the physical name, and 2 is the type, where D is data and L is log.
			foreach (System.Data.DataRow row in restore.ReadFileList(server).Rows)
			{
				// Rows whose type starts with neither D nor L are skipped. If a backup holds
				// several data or log files, only the last of each kind is kept.
				string type = 
                row[2].ToString();

				// protect restore in a case of any backuped file type other than D or L
				if (type.StartsWith("D", System.StringComparison.OrdinalIgnoreCase))
				{
					// dataFilePhysicalName holds the full physical path from the backup.
					// Path.GetExtension is applied to it later to take only the extension.
					dataFileLogical_Name = row[0].ToString();

					// Get database .mdf physical name
					dataFilePhysicalName = row[1].ToString();
				}
				else if (type.StartsWith("L", System.StringComparison.OrdinalIgnoreCase))
				{
					logFileLogical_Name = row[0].ToString();

					// get log .ldf physical name
					logFilePhysicalName = row[1].ToString();
				}
			}

			// Relocate the database files
			if (relocateDatabase)
			{
				// Both files get targetFileName plus their original extension. For example,
				// "Sales" in "C:\Data" with source "x.mdf" and "x_log.ldf" gives
				// "C:\Data\Sales.mdf" and "C:\Data\Sales.ldf".
				string 
				dataFilePath,
				logFilePath;

				// get database .mdf new path 
				dataFilePath = System.IO.Path.Combine(
          targetDirectory, 
          targetFileName + System.IO.Path.GetExtension(
            dataFilePhysicalName
            ));

				// get database .ldf new path
				logFilePath = System.IO.Path.Combine(
          targetDirectory, 
          targetFileName + System.IO.Path.GetExtension(
          logFilePhysicalName
          ));

				// The logical names must match those in the backup for the move to apply. If no D
				// or L row was found, an empty logical name is passed.
				restore.RelocateFiles.Add(new RelocateFile(
          dataFileLogical_Name, 
          dataFilePath
          ));

				restore.RelocateFiles.Add(new RelocateFile(
          logFileLogical_Name, 
          logFilePath
          ));
			}

			// Parameterize
			restore.Action = RestoreActionType.Database;       
			// Without ReplaceDatabase, SQL Server refuses to restore over an existing database
			// with a different name or origin.
			restore.ReplaceDatabase = replaceDatabase;

      // The restored database takes this name, which can differ from the name stored in the
      // backup.
      restore.Database = logicalDatabaseName;

			//
			restore.PercentCompleteNotification = 1;
			restore.PercentComplete += OnPercentComplete;
			restore.NextMedia += OnNextMedia;
			restore.Complete += OnComplete;
			// SqlRestore blocks until the restore finishes, and the progress events fire during
			// this call.
			restore.SqlRestore(server);
		}

	#region // Event handlers

		void OnPercentComplete(
			object sender,
			PercentCompleteEventArgs e
			)
		{
      PercentCompleteEventHandler handler = PercentComplete;
      if (handler != null)
        handler(sender, e);
    }

		void OnNextMedia(
			object sender,
			ServerMessageEventArgs e
			)
		{
      ServerMessageEventHandler handler = NextMedia;
      if (handler != null)
        handler(sender, e);
    }

		void OnComplete(
			object sender,
			ServerMessageEventArgs e
			)
		{
      ServerMessageEventHandler handler = Complete;
      if (handler != null)
        handler(sender, e);
    }

		#endregion
	} // end-of-class
} // namespace
