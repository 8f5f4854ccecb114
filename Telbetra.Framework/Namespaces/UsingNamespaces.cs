// The parts name these namespaces in using directives only. A namespace exists in an assembly only through a
// type, so each holds one empty internal class.

namespace Telbetra.Framework.Debugging
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Debugging.Trace
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Error
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Primitives
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.UI.Commands
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.UI.ApplicationServices
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Win32.User32
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Environment
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Exceptions
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Net
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telbetra.Framework.Security.Cryptography
{
    internal static class NamespaceMarker
    {
    }
}
