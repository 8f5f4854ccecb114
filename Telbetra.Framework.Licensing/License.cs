// Stand-in for the licence service (an outside program that can't be had). It ALWAYS refuses: no feature is
// licensed, every text is empty, every list is empty, the raw licence data is empty. No key, setting, date or
// switch changes that.
using System;
using System.Collections.Generic;

namespace Telbetra.Framework.Licensing
{
    /// <summary>
    /// The licence of the installation, as the licence service answers for it: nothing is licensed.
    /// </summary>
    public class License
    {
        private License()
        {
        }

        /// <summary>
        /// The current licence.
        /// </summary>
        public static License CreateNew()
        {
            return new License();
        }

        /// <summary>
        /// The raw licence data sent to the content server: empty.
        /// </summary>
        public static LicenseData GetRaw()
        {
            return new LicenseData();
        }

        /// <summary>
        /// Reads a feature switch: never licensed, <paramref name="value"/> becomes false.
        /// </summary>
        /// <returns>false: the licence holds no such value.</returns>
        public bool TryGetBooleanValue(string key, ref bool value)
        {
            value = false;
            return false;
        }

        /// <summary>
        /// Reads a licence text: <paramref name="value"/> becomes empty.
        /// </summary>
        /// <returns>false: the licence holds no such value.</returns>
        public bool TryGetStringValue(string key, ref string value)
        {
            value = string.Empty;
            return false;
        }

        /// <summary>
        /// A list option of the licence: empty.
        /// </summary>
        public StringCollectionOption GetStringCollectionOption(string key)
        {
            return new StringCollectionOption();
        }

        /// <summary>
        /// A list value of the licence: empty.
        /// </summary>
        public IEnumerable<string> GetStringCollectionValue(string key)
        {
            return new string[0];
        }
    }

    /// <summary>
    /// A list option of the licence; the refusing licence gives no values.
    /// </summary>
    public class StringCollectionOption
    {
        /// <summary>
        /// The values joined into one text: empty.
        /// </summary>
        public string GetConcatenatedValues()
        {
            return string.Empty;
        }
    }

    /// <summary>
    /// The raw licence data: empty (no EControl, no creation date).
    /// </summary>
    [Serializable]
    public class LicenseData
    {
        /// <summary>True when EControl is licensed: never.</summary>
        public bool HasEControl
        {
            get { return false; }
        }

        /// <summary>The date the licence was made: none.</summary>
        public DateTime CreationDate
        {
            get { return DateTime.MinValue; }
        }
    }
}
