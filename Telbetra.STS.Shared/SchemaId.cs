/*
 * Defines SchemaId, the Id<SchemaId> type for content schemas, plus shared instances for
 * well-known schemas. Because Id compares values ignoring case, an id parsed from text in
 * different letter case still equals these fields.
 */
using System;

namespace Telbetra.STS.Shared
{
    /// <summary>
    /// Identifies a content schema (a GUID string such as <c>{00000000-0000-0000-0000-000000000000}</c>).
    /// </summary>
    [Serializable]
    public sealed class SchemaId : Id<SchemaId>
    {
        /// <summary>
        /// Each field is one shared instance; == and Equals compare by value, so a new SchemaId
        /// with the same text matches it too.
        /// </summary>
        public static readonly SchemaId Global = new SchemaId("{00000000-0000-0000-0000-000000000000}");
        public static readonly SchemaId Messaging = new SchemaId("{04A9C15A-5275-488d-8796-23321EA62A5F}");
        public static readonly SchemaId Licenses = new SchemaId("{830E39C3-CF3E-41e8-B50E-3BF945798471}");
        public static readonly SchemaId Updates = new SchemaId("{6F1B2C3D-0001-4A5B-8C9D-0E1F2A3B4C01}");
        public static readonly SchemaId Hotfixes = new SchemaId("{6F1B2C3D-0002-4A5B-8C9D-0E1F2A3B4C02}");
        public static readonly SchemaId EControl = new SchemaId("{6F1B2C3D-0003-4A5B-8C9D-0E1F2A3B4C03}");
        public static readonly SchemaId Prerequisites = new SchemaId("{6F1B2C3D-0004-4A5B-8C9D-0E1F2A3B4C04}");

        public SchemaId(string value)
            : base(value)
        {
        }
    }
}
