namespace Telbetra.STS.Shared.Data
{
    /// <summary>
    /// Holds the namespace Telbetra.STS.Shared.Data, which the contents library imports.
    /// </summary>
    internal static class NamespaceDoc
    {
    }
}
