namespace Telbetra.STS.Shared.Metadata
{
    /// <summary>
    /// Holds the namespace Telbetra.STS.Shared.Metadata, which the contents library imports.
    /// </summary>
    internal static class NamespaceDoc
    {
    }
}
