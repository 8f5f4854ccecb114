using System;
using System.Collections.Generic;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// File checks.
    /// </summary>
    public static class FileTools
    {
        /// <summary>
        /// True when the file carries a valid Authenticode signature (checked with osslsigncode; the trusted
        /// certificates are the system's, or the file named by the environment variable TELBETRA_CODESIGN_CA).
        /// </summary>
        public static bool IsSigned(string path)
        {
            if (!System.IO.File.Exists(ToolProcess.NativePath(path)))
            {
                return false;
            }

            var arguments = new List<string> { "verify" };
            string caFile = System.Environment.GetEnvironmentVariable("TELBETRA_CODESIGN_CA");
            if (!string.IsNullOrEmpty(caFile))
            {
                arguments.Add("-CAfile");
                arguments.Add(caFile);
            }

            arguments.Add("-in");
            arguments.Add(ToolProcess.NativePath(path));
            try
            {
                string output;
                return ToolProcess.Run("osslsigncode", arguments.ToArray(), out output) == 0;
            }
            catch (System.ComponentModel.Win32Exception)
            {
                // The tool is missing: nothing can be verified.
                return false;
            }
        }
    }
}
