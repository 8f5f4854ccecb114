// Stand-in for the native half of part 003's mixed-mode assembly and its native (32-bit C++) host: the native types
// that NativeConverter and the two callback adapters use, laid out as they read them. Compiled into part 003's assembly.
// A host (examples/dbadmin, "bridge") lays these blocks out in unmanaged memory and receives the thunks' calls
// through ClassStatics.NativeCallback.

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;
using Telbetra.Framework.Data.Management;

[assembly: InternalsVisibleTo("dbadmin")]
[assembly: InternalsVisibleTo("Telbetra.Tests")]

/// <summary>
/// Native wide-string base: its buffer of wchar_t.
/// </summary>
unsafe struct dl
{
    public char* Buffer;
}

/// <summary>
/// Native wide string, derived from dl.
/// </summary>
struct K_LStringW
{
    public dl Base;
}

/// <summary>
/// Native login: implementation pointer at +4; the implementation holds the login's GCHandle (as int) at +4.
/// </summary>
[StructLayout(LayoutKind.Explicit)]
unsafe struct K_DatabaseServerLogin
{
    [FieldOffset(4)]
    public byte* Impl;
}

enum AT_DatabaseValidationMode
{
    DataOnly,
    DataAndIndexes,
    PhysicalOnly
}

/// <summary>
/// gcroot of a DatabaseBackup: its GCHandle as int.
/// </summary>
struct DatabaseBackupRoot
{
    public int Handle;
}

/// <summary>
/// gcroot of a DatabaseRestore: its GCHandle as int.
/// </summary>
struct DatabaseRestoreRoot
{
    public int Handle;
}

/// <summary>
/// Native backup implementation: the gcroot of its DatabaseBackup at +8.
/// </summary>
[StructLayout(LayoutKind.Explicit)]
struct K_DatabaseBackupImpl
{
    [FieldOffset(8)]
    public DatabaseBackupRoot Root;
}

/// <summary>
/// Native restore implementation: the gcroot of its DatabaseRestore at +8.
/// </summary>
[StructLayout(LayoutKind.Explicit)]
struct K_DatabaseRestoreImpl
{
    [FieldOffset(8)]
    public DatabaseRestoreRoot Root;
}

/// <summary>
/// gcroot dereferences and the thunks into the native implementations' callback members.
/// </summary>
static unsafe class ClassStatics
{
    /// <summary>
    /// The native side: called with the implementation pointer, the callback's name, the sender and the notice.
    /// </summary>
    internal static Action<IntPtr, string, object, ServerMessageEventArgs> NativeCallback;

    internal static DatabaseBackup GetDatabaseBackup(DatabaseBackupRoot* root)
    {
        return (DatabaseBackup)GCHandle.FromIntPtr(new IntPtr(root->Handle)).Target;
    }

    internal static DatabaseRestore GetDatabaseRestore(DatabaseRestoreRoot* root)
    {
        return (DatabaseRestore)GCHandle.FromIntPtr(new IntPtr(root->Handle)).Target;
    }

    internal static void n_OnPercentCompleteThunk(K_DatabaseBackupImpl* native, object sender, PercentCompleteEventArgs e)
    {
        Call(native, "OnPercentComplete", sender, e);
    }

    internal static void n_OnNextMediaThunk(K_DatabaseBackupImpl* native, object sender, ServerMessageEventArgs e)
    {
        Call(native, "OnNextMedia", sender, e);
    }

    internal static void n_OnCompleteThunk(K_DatabaseBackupImpl* native, object sender, ServerMessageEventArgs e)
    {
        Call(native, "OnComplete", sender, e);
    }

    internal static void n_OnPercentCompleteThunk(K_DatabaseRestoreImpl* native, object sender, PercentCompleteEventArgs e)
    {
        Call(native, "OnPercentComplete", sender, e);
    }

    internal static void n_OnNextMediaThunk(K_DatabaseRestoreImpl* native, object sender, ServerMessageEventArgs e)
    {
        Call(native, "OnNextMedia", sender, e);
    }

    internal static void n_OnCompleteThunk(K_DatabaseRestoreImpl* native, object sender, ServerMessageEventArgs e)
    {
        Call(native, "OnComplete", sender, e);
    }

    private static void Call(void* native, string callback, object sender, ServerMessageEventArgs e)
    {
        Action<IntPtr, string, object, ServerMessageEventArgs> handler = NativeCallback;
        if (handler != null)
        {
            handler(new IntPtr(native), callback, sender, e);
        }
    }
}
