using System;

namespace Telbetra.Framework
{
    /// <summary>
    /// The bounds of a fixed-size array of a record type: 0 to <see cref="UpperBound"/>.
    /// </summary>
    public class Dimension
    {
        private readonly int m_UpperBound;

        /// <summary>
        /// A dimension from 0 to <paramref name="upperBound"/>.
        /// </summary>
        public Dimension(int upperBound)
        {
            m_UpperBound = upperBound;
        }

        /// <summary>The lowest index, always 0.</summary>
        public int LowerBound
        {
            get { return 0; }
        }

        /// <summary>The highest index.</summary>
        public int UpperBound
        {
            get { return m_UpperBound; }
        }

        /// <summary>The number of elements.</summary>
        public int Size
        {
            get { return m_UpperBound + 1; }
        }
    }
}
