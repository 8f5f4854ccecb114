// Example host of part 003 (database management): does the native host's part, one job per command.
//   dbadmin <instance> <user|""> <password> backup   <db> <file.bkp>
//   dbadmin <instance> <user|""> <password> restore  <file.bkp> <targetDir> <targetFileName> <db> [replace] [relocate]
//   dbadmin <instance> <user|""> <password> validate <db> DataOnly|DataAndIndexes|PhysicalOnly
//   dbadmin <instance> <user|""> <password> exec     <db> <sql> [columnHeader]
//   dbadmin bridge <instance> <db> <file.bkp>   (native layout -> NativeConverter -> callback adapter)
// An empty user means a Windows (integrated) login. Exit code 0 on success, 1 on failure.

using System;
using System.Runtime.InteropServices;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;
using Telbetra.Framework.Data.Management;

static unsafe class Program
{
    static int Main(string[] args)
    {
        try
        {
            if (args[0] == "bridge")
            {
                Bridge(args[1], args[2], args[3]);
                return 0;
            }
            var login = new DatabaseServerLogin(args[0], args[1], args[2], args[1].Length == 0);
            switch (args[3])
            {
                case "backup":
                    var backup = new DatabaseBackup(login);
                    backup.PercentComplete += OnPercentComplete;
                    backup.Complete += OnComplete;
                    backup.Execute(args[4], args[5]);
                    break;
                case "restore":
                    var restore = new DatabaseRestore(login);
                    restore.PercentComplete += OnPercentComplete;
                    restore.Complete += OnComplete;
                    restore.Execute(args[4], args[5], args[6], args[7], Array.IndexOf(args, "replace", 8) > 0, Array.IndexOf(args, "relocate", 8) > 0);
                    break;
                case "validate":
                    var errors = new DatabaseValidation(login).Execute(args[4], (DatabaseValidationMode)Enum.Parse(typeof(DatabaseValidationMode), args[5]));
                    foreach (string error in errors)
                    {
                        Console.WriteLine(error);
                    }
                    Console.WriteLine(errors.Count + " error(s)");
                    return errors.Count == 0 ? 0 : 1;
                case "exec":
                    Console.Write(new DatabaseStatement(login).Execute(args[4], args[5], args.Length > 6 ? args[6] : ""));
                    break;
                default:
                    throw new ArgumentException("unknown command " + args[3]);
            }
            return 0;
        }
        catch (Exception e)
        {
            Console.Error.WriteLine(e.GetType().Name + ": " + e.Message);
            return 1;
        }
    }

    static void OnPercentComplete(object sender, PercentCompleteEventArgs e)
    {
        if (e.Percent % 25 == 0)
        {
            Console.WriteLine(e.Message);
        }
    }

    static void OnComplete(object sender, ServerMessageEventArgs e)
    {
        Console.WriteLine(e.Message);
    }

    /// <summary>
    /// Lays out the native string, login and backup implementation as the native host did, converts them through NativeConverter
    /// and backs up and validates the database, receiving the backup's notices through the native thunks.
    /// </summary>
    static void Bridge(string instance, string db, string file)
    {
        IntPtr text = Marshal.StringToHGlobalUni(db);
        var name = new K_LStringW();
        name.Base.Buffer = (char*)text;
        GCHandle loginHandle = GCHandle.Alloc(new DatabaseServerLogin(instance, "", "", true));
        IntPtr loginImpl = Marshal.AllocHGlobal(8);
        Marshal.WriteInt32(loginImpl, 4, GCHandle.ToIntPtr(loginHandle).ToInt32());
        var nativeLogin = new K_DatabaseServerLogin();
        nativeLogin.Impl = (byte*)loginImpl;

        var backup = new DatabaseBackup(NativeConverter.ToManagedServerLogin(&nativeLogin));
        GCHandle backupHandle = GCHandle.Alloc(backup);
        var nativeBackup = new K_DatabaseBackupImpl();
        nativeBackup.Root.Handle = GCHandle.ToIntPtr(backupHandle).ToInt32();
        ClassStatics.NativeCallback = (native, callback, sender, e) =>
        {
            if (!(e is PercentCompleteEventArgs p) || p.Percent % 25 == 0)
            {
                Console.WriteLine("native " + native.ToString("x") + " " + callback + ": " + e.Message);
            }
        };
        using (new DatabaseBackupCallbackAdapter(&nativeBackup))
        {
            backup.Execute(NativeConverter.ToManagedString(&name), file);
        }
        var mode = NativeConverter.ToManagedValidationMode(AT_DatabaseValidationMode.PhysicalOnly);
        Console.WriteLine(mode + ": " + new DatabaseValidation(backup.Login).Execute(NativeConverter.ToManagedString(&name), mode).Count + " error(s)");
        backupHandle.Free();
        loginHandle.Free();
        Marshal.FreeHGlobal(loginImpl);
        Marshal.FreeHGlobal(text);
    }
}
