// The parts name this namespace in using directives only. A namespace exists in an assembly only through a type,
// so it holds one empty internal class.

namespace Telbetra.Framework.ApplicationServices.Config
{
    internal static class NamespaceMarker
    {
    }
}
