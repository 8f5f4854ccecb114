/*
 * Turns native interop structures into managed values. Strings are copied from a native character
 * buffer, server logins come back through a GCHandle stored in native memory, and validation modes
 * are mapped enum to enum.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using Telbetra.Framework.Data.Management;


sealed unsafe class NativeConverter
{
	[SuppressUnmanagedCodeSecurity]
	internal static char* GetStringBuffer(dl* pString) => pString->Buffer;

	[SecuritySafeCritical]
	internal static DatabaseServerLogin GetManagedServerLogin(void* root)
	{
		// The int at root is taken as the handle's value; the handle must still be allocated and
		// point to a DatabaseServerLogin, or the cast fails.
		GCHandle handle = GCHandle.FromIntPtr(new IntPtr(*(int*)root));
		return (DatabaseServerLogin)handle.Target;
	}

	internal static string ToManagedString(K_LStringW* psValue)
	{
		// Copies characters up to the first null, so the buffer must be null-terminated.
		return new string(GetStringBuffer((dl*)psValue));
	}

	internal static DatabaseServerLogin ToManagedServerLogin(K_DatabaseServerLogin* pkValue)
	{
		// Follows a pointer stored 4 bytes into the native login; the handle is read 4 bytes into
		// that block.
		byte* impl = *(byte**)((byte*)pkValue + 4);
		return new DatabaseServerLogin(GetManagedServerLogin(impl + 4));
	}

	internal static DatabaseValidationMode ToManagedValidationMode(AT_DatabaseValidationMode paValue)
	{
		if (paValue == AT_DatabaseValidationMode.DataAndIndexes)
		{
			return DatabaseValidationMode.DataAndIndexes;
		}
		if (paValue == AT_DatabaseValidationMode.PhysicalOnly)
		{
			return DatabaseValidationMode.PhysicalOnly;
		}
		// Every other value falls back to DataOnly.
		return DatabaseValidationMode.DataOnly;
	}
}
