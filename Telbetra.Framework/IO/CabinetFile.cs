using System;
using System.Diagnostics;
using System.IO;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// Cabinet (.cab) files, unpacked with cabextract.
    /// </summary>
    public static class CabinetFile
    {
        /// <summary>
        /// Unpacks every file of the cabinet into <paramref name="targetDir"/>, overwriting existing files.
        /// </summary>
        /// <exception cref="IOException">cabextract failed.</exception>
        public static void Extract(string cabPath, string targetDir)
        {
            if (!System.IO.File.Exists(ToolProcess.NativePath(cabPath)))
            {
                throw new FileNotFoundException("Cabinet file not found.", cabPath);
            }

            Directory.CreateDirectory(ToolProcess.NativePath(targetDir));
            string output;
            int exitCode = ToolProcess.Run("cabextract", new[] { "-q", "-d", ToolProcess.NativePath(targetDir), ToolProcess.NativePath(cabPath) }, out output);
            if (exitCode != 0)
            {
                throw new IOException(string.Format("cabextract failed on '{0}' (exit code {1}): {2}", cabPath, exitCode, output));
            }
        }
    }
}
