/*
 * Declares COM interfaces for shell folders, folder items and item collections, called through
 * their dispatch ids. Folder.Items returns a FolderItems collection that can be walked with
 * foreach because its enumerator is marshalled from the COM enumeration. Each FolderItem exposes
 * its name, full path and a folder flag, and Folder.CopyHere copies an item into that folder.
 * CabinetArchive uses this chain: it opens a folder, enumerates its items and copies each file
 * item into a target folder.
 */
using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Shell32
{
  [ComImport]
  [Guid("BBCBDE60-C3FF-11CE-8350-444553540000")]
  [DefaultMember("Title")] // [DispId (0)]
  [SuppressMessage("Microsoft.Design", "CA1040:AvoidEmptyInterfaces")]
  [SuppressMessage("Microsoft.Interoperability", "CA1408:DoNotUseAutoDualClassInterfaceType")]
  [SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords")]
  public interface Folder
  {
    /// <summary>
    /// Dispatch id 0 makes Title the default member, matching the DefaultMember attribute on the
    /// interface.
    /// </summary>
    [DispId(0)]
    string Title
    {
      [DispId(0)]
      [MethodImpl(MethodImplOptions.InternalCall)]
      [return: MarshalAs(UnmanagedType.BStr)]
      get;
    }
    
    /// <summary>
    /// Returns the folder's contents as a FolderItems collection.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x60020004)]
    [return: MarshalAs(UnmanagedType.Interface)]
    FolderItems Items();

    /// <summary>
    /// Both arguments are marshalled as VARIANTs, so a FolderItem object can be passed directly;
    /// the options argument may be omitted.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x60020008)]
    void CopyHere([MarshalAs(UnmanagedType.Struct), In] object vItem, [In, MarshalAs(UnmanagedType.Struct), Optional] object vOptions);
  }

  [ComImport]
  [SuppressMessage("Microsoft.Design", "CA1040:AvoidEmptyInterfaces")]
  [SuppressMessage("Microsoft.Interoperability", "CA1408:DoNotUseAutoDualClassInterfaceType")]
  [DefaultMember("Name")] // [DispId (0)]
  [Guid("FAC32C80-CBE4-11CE-8350-444553540000")]
  public interface FolderItem
  {
    /// <summary>
    /// Name is the default member of an item and can be read or set.
    /// </summary>
    [DispId(0)]
    string Name
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(0)]
      [return: MarshalAs(UnmanagedType.BStr)]
      get;

      [DispId(0)]
      [MethodImpl(MethodImplOptions.InternalCall)]
      [param: MarshalAs(UnmanagedType.BStr), In]
      set;
    }

    /// <summary>
    /// Returns the item's full path as a BSTR. CabinetArchive uses this path to compute where the
    /// item is extracted.
    /// </summary>
    [DispId(0x60020004)]
    string Path
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(0x60020004)]
      [return: MarshalAs(UnmanagedType.BStr)]
      get;
    }

    /// <summary>
    /// Lets callers skip subfolders when copying only files.
    /// </summary>
    [DispId(0x60020008)]
    bool IsFolder
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(0x60020008)]
      get;
    }
  }

  [ComImport]
  [SuppressMessage("Microsoft.Design", "CA1040:AvoidEmptyInterfaces")]
  [SuppressMessage("Microsoft.Interoperability", "CA1408:DoNotUseAutoDualClassInterfaceType")]
  [Guid("744129E0-CBE5-11CE-8350-444553540000")]
  public interface FolderItems : IEnumerable
  {
    /// <summary>
    /// Dispatch id -4 is the standard COM enumerator id. The custom marshaler wraps the returned
    /// COM enumerator as an IEnumerator so foreach works over the items.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(-4)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    new IEnumerator GetEnumerator();
  }
}
