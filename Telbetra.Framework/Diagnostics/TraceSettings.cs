using System;
using System.IO;
using Telbetra.Framework.IO;

namespace Telbetra.Framework.Diagnostics
{
    /// <summary>
    /// The trace switches, read from section [Trace] of Trace.ini beside the program; a missing switch is 0.
    /// </summary>
    public class TraceSettings : SingletonBase<TraceSettings>
    {
        private readonly string m_FileName;

        private TraceSettings()
        {
            m_FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Trace.ini");
        }

        /// <summary>
        /// The value of a trace switch, 0 when it is not set.
        /// </summary>
        public int GetSetting(string name)
        {
            int value;
            return int.TryParse(InitializationFile.ReadString(m_FileName, "Trace", name, "0"), out value) ? value : 0;
        }
    }
}
