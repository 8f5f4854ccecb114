using System;
using System.Collections.Generic;
using System.Threading;

namespace Telbetra.Framework.Ipc
{
    /// <summary>
    /// The link to the process that started this one: the cancellation sources registered here are cancelled
    /// when this process shuts down.
    /// </summary>
    public class MasterProcessLink
    {
        private static readonly MasterProcessLink s_Instance = new MasterProcessLink();
        private readonly List<CancellationTokenSource> m_Sources = new List<CancellationTokenSource>();

        private MasterProcessLink()
        {
        }

        /// <summary>The link of this process.</summary>
        public static MasterProcessLink Instance
        {
            get { return s_Instance; }
        }

        /// <summary>
        /// Registers a cancellation source (created when null) to be cancelled at shutdown.
        /// </summary>
        public void AddCancellationToken(ref CancellationTokenSource source)
        {
            if (source == null)
            {
                source = new CancellationTokenSource();
            }

            lock (m_Sources)
            {
                m_Sources.Add(source);
            }
        }

        /// <summary>
        /// Cancels every registered source; called when shutdown begins.
        /// </summary>
        public void Cancel()
        {
            CancellationTokenSource[] sources;
            lock (m_Sources)
            {
                sources = m_Sources.ToArray();
                m_Sources.Clear();
            }

            foreach (CancellationTokenSource source in sources)
            {
                try
                {
                    source.Cancel();
                }
                catch (ObjectDisposedException)
                {
                    // Already released by its owner.
                }
            }
        }
    }
}
