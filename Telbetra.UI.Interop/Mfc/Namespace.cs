namespace Telbetra.UI.Interop.Mfc
{
    /// <summary>
    /// The MFC side of the front-end interop; the panels only import this namespace.
    /// </summary>
    internal static class NamespaceDoc
    {
    }
}
