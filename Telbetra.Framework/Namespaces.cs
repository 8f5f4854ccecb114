namespace Telbetra.Framework
{
    /// <summary>
    /// XML namespaces of the serialised types.
    /// </summary>
    public static class Namespaces
    {
        /// <summary>Serialisation namespaces.</summary>
        public static class Serialization
        {
            /// <summary>Namespaces of the data types.</summary>
            public static class Types
            {
                /// <summary>Namespaces of the construction types.</summary>
                public static class Construction
                {
                    /// <summary>The current construction types namespace.</summary>
                    public const string Current = "urn:telbetra:serialization:types:construction";
                }
            }
        }
    }
}
