using System;
using Telbetra.Stubs.RecordEngine;

namespace Telbetra.Framework.Interop
{
    /// <summary>
    /// The front of the native keyed record engine (Btrieve-style calls). The engine is outside the program; the
    /// calls go to its stand-in in stubs/RecordEngine.
    /// </summary>
    public class NativeInterface
    {
        private NativeInterface()
        {
        }

        /// <summary>
        /// Runs one engine operation (open, close, get equal/next/greater, create, file time) on the file of the
        /// position block.
        /// </summary>
        public short SqlBtrCall(short operation, byte[] positionBlock, byte[] dataBuffer, ref int dataLength, byte[] keyBuffer, byte keyLength, byte keyNumber)
        {
            return RecordEngine.SqlBtrCall(operation, positionBlock, dataBuffer, ref dataLength, keyBuffer, keyLength, keyNumber);
        }
    }
}
