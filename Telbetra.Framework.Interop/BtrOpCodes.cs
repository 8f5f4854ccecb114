namespace Telbetra.Framework.Interop
{
    /// <summary>
    /// Operation codes of the record engine.
    /// </summary>
    public static class BtrOpCodes
    {
        /// <summary>Read the record whose key equals the key buffer.</summary>
        public const short GETEQUAL = 5;
    }
}
