using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace Telbetra.Framework.IO
{
    /// <summary>
    /// A memory stream that serialises exchange items (binary formatter) one after the other.
    /// </summary>
    public class ExchangeItemStream : MemoryStream
    {
        /// <summary>
        /// Appends the serialised item.
        /// </summary>
        public void WriteItem(object item)
        {
            new BinaryFormatter().Serialize(this, item);
        }
    }
}
