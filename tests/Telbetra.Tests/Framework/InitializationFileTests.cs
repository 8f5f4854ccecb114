/*
 * Writes two keys into an INI file in a fresh temporary path and overwrites one of them. It then
 * reads them back through the managed wrapper and through the raw profile call. The checks cover
 * section and key lookup without regard to case, and the defaults returned for a missing key or
 * section.
 */
using System.IO;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Framework.IO;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// INI files as the profile-string calls handle them.
    /// </summary>
    public class InitializationFileTests
    {
        [Fact]
        public void ValuesRoundTripAndAMissingKeyGivesTheDefault()
        {
            // The path includes a fresh random folder name, so no file left by an earlier run can
            // supply values.
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Download.ini");
            InitializationFile.WriteString(file, "FtpConfig", "LastFixesInstalled", "3");
            InitializationFile.WriteString(file, "FtpConfig", "NewProductVersion", "1.0.0.0");
            // Writing the same key again replaces its value, so the reads below must see 4 and not
            // 3.
            InitializationFile.WriteString(file, "FtpConfig", "LastFixesInstalled", "4");

            Assert.Equal("4", InitializationFile.ReadString(file, "ftpconfig", "LASTFIXESINSTALLED"));
            Assert.Equal("1.0.0.0", InitializationFile.ReadString(file, "FtpConfig", "NewProductVersion"));
            Assert.Equal("none", InitializationFile.ReadString(file, "FtpConfig", "Missing", "none"));
            Assert.Equal(string.Empty, InitializationFile.ReadString(file, "Other", "NewProductVersion"));
            // The integer call gets the same file and is given its own default, which the read of
            // the missing key below must return.
            Assert.Equal(4, Kernel32.GetPrivateProfileInt("FtpConfig", "LastFixesInstalled", 0, file));
            Assert.Equal(9, Kernel32.GetPrivateProfileInt("FtpConfig", "Missing", 9, file));
        }
    }
}
