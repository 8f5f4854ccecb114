using Telbetra.Framework.ApplicationServices.Resources;

namespace Telbetra.Construction.Design.Shared
{
    /// <summary>
    /// Text lookups of the construction program's screens.
    /// </summary>
    public static class Public60
    {
        /// <summary>
        /// The tooltip text of a text key (e.g. "T000602") from the program's text table; empty when the key is unknown.
        /// </summary>
        public static string HoleToolTipText(string key)
        {
            return ResourceManager.Default.GetString(key) ?? string.Empty;
        }
    }
}
