using System;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// A request to end the service process; the handler sets <see cref="CanTerminate"/>.
    /// </summary>
    public class TerminateEventArgs : EventArgs
    {
        /// <summary>
        /// A terminate request; <paramref name="required"/> when the caller insists.
        /// </summary>
        public TerminateEventArgs(bool required)
        {
            Required = required;
            CanTerminate = true;
        }

        /// <summary>True when the caller insists on the end.</summary>
        public bool Required { get; private set; }

        /// <summary>True when the process may end; true unless a handler refuses.</summary>
        public bool CanTerminate { get; set; }

        /// <inheritdoc/>
        public override string ToString()
        {
            return string.Format("Terminate {0}", Required ? "required" : "requested");
        }
    }
}
