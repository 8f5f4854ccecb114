using System;

namespace Telbetra.Framework.Diagnostics
{
    /// <summary>
    /// Time measurement of program blocks.
    /// </summary>
    public static class PerformanceStatistics
    {
        /// <summary>
        /// Times the block of a using statement and writes the duration to the trace.
        /// </summary>
        public sealed class Measure : IDisposable
        {
            private readonly string m_Category;
            private readonly string m_Name;
            private readonly bool m_Enabled;
            private readonly System.Diagnostics.Stopwatch m_Stopwatch;

            /// <summary>
            /// Starts measuring.
            /// </summary>
            public Measure(string category, string name, bool enabled)
            {
                m_Category = category;
                m_Name = name;
                m_Enabled = enabled;
                m_Stopwatch = System.Diagnostics.Stopwatch.StartNew();
            }

            /// <summary>
            /// Stops measuring and writes the time.
            /// </summary>
            public void Dispose()
            {
                m_Stopwatch.Stop();
                if (m_Enabled)
                {
                    Trace.Write("PerformanceStatistics", string.Format("{0}/{1}: {2} ms", m_Category, m_Name, m_Stopwatch.ElapsedMilliseconds));
                }
            }
        }
    }
}
