// The parts name these namespaces in using directives only. A namespace exists in an assembly only through a
// type, so each holds one empty internal class.

namespace Telbetra.Framework.Interop.ActiveX
{
    internal static class NamespaceMarker
    {
    }
}
