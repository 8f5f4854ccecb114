/*
 * Copies one stream into another in 81920-byte chunks. After each written chunk it raises a
 * progress event with the running total, and once the destination is flushed it raises a
 * completion event. Every await uses ConfigureAwait(false), so the events need not be raised on
 * the caller's synchronization context. The token is passed to each read, write and flush, and it
 * is checked again after each read.
 */
using System;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

namespace Telbetra.STS.Shared.IO
{
    /// <summary>
    /// Copies a stream to another and reports the bytes copied so far.
    /// </summary>
    public class StreamCopier
    {
        private const int BufferSize = 81920;

        public event EventHandler<StreamCopyProgressChangedEventArgs> StreamCopyProgressChanged;

        public event EventHandler<StreamCopyCompletedEventArgs> StreamCopyCompleted;

        /// <summary>
        /// Copies <paramref name="source" /> to <paramref name="destination" />; a cancelled token
        /// ends the copy with a <see cref="TaskCanceledException" />.
        /// </summary>
        public async Task CopyToAsync(Stream source, Stream destination, CancellationToken cancellationToken)
        {
            if (source == null) throw new ArgumentNullException("source");
            if (destination == null) throw new ArgumentNullException("destination");

            var buffer = new byte[BufferSize];
            long total = 0;
            int read;
            while ((read = await source.ReadAsync(buffer, 0, buffer.Length, cancellationToken).ConfigureAwait(false)) > 0)
            {
                // A read that completes after cancellation still returns data; this check drops
                // that chunk unwritten, so the destination holds only chunks copied before
                // cancellation.
                if (cancellationToken.IsCancellationRequested)
                {
                    throw new TaskCanceledException();
                }

                await destination.WriteAsync(buffer, 0, read, cancellationToken).ConfigureAwait(false);
                // The total is a long, so it counts past 2 GB; for example, after three full reads
                // it is 3 × 81920 = 245760.
                total += read;
                if (StreamCopyProgressChanged != null)
                {
                    StreamCopyProgressChanged(this, new StreamCopyProgressChangedEventArgs(total));
                }
            }

            // Reached only after a read returns 0 at the end of the source; an empty source still
            // flushes and reports completion with 0 bytes.
            await destination.FlushAsync(cancellationToken).ConfigureAwait(false);
            if (StreamCopyCompleted != null)
            {
                StreamCopyCompleted(this, new StreamCopyCompletedEventArgs(total));
            }
        }
    }

    /// <summary>
    /// Bytes copied so far.
    /// </summary>
    public class StreamCopyProgressChangedEventArgs : EventArgs
    {
        public StreamCopyProgressChangedEventArgs(long totalBytesCopied)
        {
            TotalBytesCopied = totalBytesCopied;
        }

        public long TotalBytesCopied { get; private set; }
    }

    /// <summary>
    /// Bytes copied in all.
    /// </summary>
    public class StreamCopyCompletedEventArgs : EventArgs
    {
        public StreamCopyCompletedEventArgs(long totalBytesCopied)
        {
            TotalBytesCopied = totalBytesCopied;
        }

        public long TotalBytesCopied { get; private set; }
    }
}
