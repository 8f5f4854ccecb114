using System;
using System.Runtime.Serialization;

namespace Telbetra.Framework.Exchange
{
    /// <summary>
    /// A failed data exchange with a service or gateway; the service's own error is the inner exception.
    /// </summary>
    [Serializable]
    public class ExchangeException : Exception
    {
        /// <summary>An exchange error.</summary>
        public ExchangeException(string message)
            : this(message, null, false)
        {
        }

        /// <summary>An exchange error caused by <paramref name="innerException"/>.</summary>
        public ExchangeException(string message, Exception innerException)
            : this(message, innerException, false)
        {
        }

        /// <summary>An exchange error; <paramref name="isTransferException"/> marks a failed transfer.</summary>
        public ExchangeException(string message, Exception innerException, bool isTransferException)
            : base(message, innerException)
        {
            IsTransferException = isTransferException;
        }

        /// <summary>Deserialises the exception.</summary>
        protected ExchangeException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            IsTransferException = info.GetBoolean("IsTransferException");
        }

        /// <summary>True when the transfer itself failed (the service could not be reached).</summary>
        public bool IsTransferException { get; private set; }

        /// <inheritdoc/>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("IsTransferException", IsTransferException);
        }
    }
}
