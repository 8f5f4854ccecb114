using System;

namespace Telbetra.Framework.Interop.Krl32.DataTypes
{
    /// <summary>
    /// The id of an entity (article, user) sent with gateway requests.
    /// </summary>
    [Serializable]
    public class Id
    {
        private readonly int m_Value;

        /// <summary>
        /// An id of the given number.
        /// </summary>
        public Id(int value)
        {
            m_Value = value;
        }

        /// <summary>The number of the id.</summary>
        public int Value
        {
            get { return m_Value; }
        }

        /// <inheritdoc/>
        public override string ToString()
        {
            return m_Value.ToString();
        }
    }
}
