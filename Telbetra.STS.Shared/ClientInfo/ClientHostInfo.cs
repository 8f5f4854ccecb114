using System;
using Telbetra.Framework.Licensing;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.ClientInfo
{
    /// <summary>
    /// What a client tells the schema server about itself: schema, licence, operating system,
    /// its content statuses per language (in <see cref="SystemInfo" />) and an optional tag.
    /// </summary>
    [Serializable]
    public sealed class ClientHostInfo
    {
        private readonly SchemaId m_SchemaId;
        private readonly ClientLicenseInfo m_LicenseInfo;
        private readonly OperatingSystemInfo m_OperatingSystemInfo;
        private readonly SystemInfo m_SystemInfo;
        private readonly ContentTag m_Tag;

        public ClientHostInfo(SchemaId schemaId, ClientLicenseInfo licenseInfo, OperatingSystemInfo operatingSystemInfo, SystemInfo systemInfo, ContentTag tag)
        {
            if (schemaId == null) throw new ArgumentNullException("schemaId");
            if (licenseInfo == null) throw new ArgumentNullException("licenseInfo");
            if (operatingSystemInfo == null) throw new ArgumentNullException("operatingSystemInfo");
            if (systemInfo == null) throw new ArgumentNullException("systemInfo");
            m_SchemaId = schemaId;
            m_LicenseInfo = licenseInfo;
            m_OperatingSystemInfo = operatingSystemInfo;
            m_SystemInfo = systemInfo;
            m_Tag = tag ?? ContentTag.Empty;
        }

        /// <summary>
        /// Describes this client for a schema: the licence of this installation, this operating
        /// system and the given content statuses.
        /// </summary>
        public static ClientHostInfo New(SchemaId schemaId, ContentStatusDictionary contentStatuses, ContentTag tag)
        {
            return new ClientHostInfo(schemaId, new ClientLicenseInfo(License.GetRaw()), OperatingSystemInfo.Current, new SystemInfo(contentStatuses), tag);
        }

        public SchemaId SchemaId { get { return m_SchemaId; } }

        public ClientLicenseInfo LicenseInfo { get { return m_LicenseInfo; } }

        public OperatingSystemInfo OperatingSystemInfo { get { return m_OperatingSystemInfo; } }

        public SystemInfo SystemInfo { get { return m_SystemInfo; } }

        public ContentTag Tag { get { return m_Tag; } }
    }

    /// <summary>
    /// The operating system of a client.
    /// </summary>
    [Serializable]
    public sealed class OperatingSystemInfo
    {
        private readonly string m_Version;
        private readonly bool m_Is64Bit;

        public OperatingSystemInfo(string version, bool is64Bit)
        {
            m_Version = version ?? string.Empty;
            m_Is64Bit = is64Bit;
        }

        public static OperatingSystemInfo Current
        {
            get { return new OperatingSystemInfo(Environment.OSVersion.VersionString, Environment.Is64BitOperatingSystem); }
        }

        public string Version { get { return m_Version; } }

        public bool Is64Bit { get { return m_Is64Bit; } }
    }

    /// <summary>
    /// The installed state of a client: its content statuses per language.
    /// </summary>
    [Serializable]
    public sealed class SystemInfo
    {
        private readonly ContentStatusDictionary m_ContentStatuses;

        public SystemInfo(ContentStatusDictionary contentStatuses)
        {
            if (contentStatuses == null) throw new ArgumentNullException("contentStatuses");
            m_ContentStatuses = new ContentStatusDictionary(contentStatuses);
        }

        public ContentStatusDictionary ContentStatuses { get { return m_ContentStatuses; } }
    }

    /// <summary>
    /// What the licence of a client grants that the schema server needs to know.
    /// </summary>
    [Serializable]
    public sealed class ClientLicenseInfo
    {
        private readonly bool m_HasEControl;
        private readonly DateTime m_CreationDate;

        public ClientLicenseInfo(LicenseData licenseData)
            : this(licenseData != null && licenseData.HasEControl, licenseData != null ? licenseData.CreationDate : DateTime.MinValue)
        {
        }

        internal ClientLicenseInfo(bool hasEControl, DateTime creationDate)
        {
            m_HasEControl = hasEControl;
            m_CreationDate = creationDate;
        }

        public bool HasEControl { get { return m_HasEControl; } }

        public DateTime CreationDate { get { return m_CreationDate; } }
    }
}
