using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Telbetra.Framework.Ipc.Services
{
    /// <summary>
    /// A service failed.
    /// </summary>
    [Serializable]
    public class ServiceException : Exception
    {
        /// <summary>
        /// A failure of the service <paramref name="serviceName"/>.
        /// </summary>
        public ServiceException(string message, string serviceName)
            : this(message, serviceName, null)
        {
        }

        /// <summary>
        /// A failure of the service <paramref name="serviceName"/> caused by <paramref name="innerException"/>.
        /// </summary>
        public ServiceException(string message, string serviceName, Exception innerException)
            : base(message, innerException)
        {
            ServiceName = serviceName;
        }

        /// <summary>Deserialises the exception.</summary>
        protected ServiceException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            ServiceName = info.GetString("ServiceName");
        }

        /// <summary>The name of the failed service.</summary>
        public string ServiceName { get; private set; }

        /// <summary>
        /// The error texts: this message, then the messages of the causes.
        /// </summary>
        public string[] GetErrors()
        {
            var errors = new List<string> { Message };
            for (Exception cause = InnerException; cause != null; cause = cause.InnerException)
            {
                errors.Add(cause.Message);
            }

            return errors.ToArray();
        }

        /// <inheritdoc/>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("ServiceName", ServiceName);
        }
    }

    /// <summary>
    /// No service of the requested name exists.
    /// </summary>
    [Serializable]
    public class ServiceNotFoundException : ServiceException
    {
        /// <summary>
        /// The service <paramref name="serviceName"/> was not found.
        /// </summary>
        public ServiceNotFoundException(string message, string serviceName)
            : base(message, serviceName)
        {
        }

        /// <summary>Deserialises the exception.</summary>
        protected ServiceNotFoundException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
