/*
 * Extracts every non-folder item of a cabinet file into a target directory through the Windows
 * Shell COM objects declared in Shell32. An existing file at a destination path is first renamed
 * with a timestamped backup suffix, the shell copies the item into that folder, and the backup is
 * then deleted.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

using Shell32;

namespace Telbetra.Contents.IO
{
  public static class CabinetArchive
  {
    #region Operations -> (Decompress)

    public static void Decompress(string archiveFileName, string targetDirectory)
    {
      // Creates the Shell COM object from a fixed class id and opens the archive, by its full
      // path, as a shell namespace folder.
      Shell shell = (Shell)Activator.CreateInstance(Marshal.GetTypeFromCLSID(new Guid("13709620-C279-11CE-A49E-444553540000")));
      Folder cabFolder = shell.NameSpace(Path.GetFullPath(archiveFileName));
      DateTime timestamp = DateTime.Now;
      // The suffix is ".bak_" followed by year-month-day-hour_minute-second without zero padding;
      // it is built once, so every item in one call shares the same suffix.
      StringBuilder extractedFileBackupExtension = new StringBuilder(".bak_");
      extractedFileBackupExtension.Append(timestamp.Year.ToString());
      extractedFileBackupExtension.Append("-");
      extractedFileBackupExtension.Append(timestamp.Month.ToString());
      extractedFileBackupExtension.Append("-");
      extractedFileBackupExtension.Append(timestamp.Day.ToString());
      extractedFileBackupExtension.Append("-");
      extractedFileBackupExtension.Append(timestamp.Hour.ToString());
      extractedFileBackupExtension.Append("_");
      extractedFileBackupExtension.Append(timestamp.Minute.ToString());
      extractedFileBackupExtension.Append("-");
      extractedFileBackupExtension.Append(timestamp.Second.ToString());

      foreach (FolderItem folderItem in cabFolder.Items())
      {
        if (folderItem.IsFolder == false)
        {
          string cabFileName = Path.GetFileName(archiveFileName).ToLowerInvariant();
          // Maps the item path into the target directory by replacing the lowercased full archive
          // path. For example, "c:\dl\a.cab\x.dll" with targetDirectory "D:\Out" becomes
          // "D:\Out\x.dll". The rest of the path stays lowercased.
          string newFileName = folderItem.Path.ToLowerInvariant().Replace(Path.GetFullPath(archiveFileName).ToLowerInvariant(), targetDirectory);
          string backupFileName = newFileName + extractedFileBackupExtension;
          string targetDirectoryName = Path.GetDirectoryName(newFileName);

          // Cab folder does not overwrite existing files
          if (!Directory.Exists(targetDirectoryName))
          {
            Directory.CreateDirectory(targetDirectoryName);
          }
          if (File.Exists(newFileName))
          {
            // Renaming the existing file frees the destination name, so the shell copy lands on an
            // empty path.
            File.Move(newFileName, backupFileName);
          }

          Folder targetDirectoryFolder = shell.NameSpace(Path.GetFullPath(targetDirectoryName));
          // The options value 0 is passed unchanged to the shell's CopyHere.
          targetDirectoryFolder.CopyHere(folderItem, 0);

          // The backup is removed whether or not the copy produced a new file.
          if (File.Exists(backupFileName))
          {
            File.Delete(backupFileName);
          }
        }
      }
    }

    #endregion
  }
}
