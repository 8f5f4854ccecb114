// Stand-in for the native K3Tec 3D/CAD engine: namespaces of its .NET faces that part 002 only imports,
// and the initializer of the engine interface.
namespace Telbetra.Telbetra3d.Extern
{
    internal static class NamespaceDoc
    {
    }
}

namespace KUIDotNet
{
    internal static class NamespaceDoc
    {
    }
}

namespace KUIDotNet.TELBETRA3D
{
    internal static class NamespaceDoc
    {
    }
}

namespace KUIDotNet.ScriptEngine
{
    internal static class NamespaceDoc
    {
    }
}

namespace KUIDotNet.Interoperation
{
    internal static class NamespaceDoc
    {
    }
}

namespace KUIDotNet.VB6
{
    internal static class NamespaceDoc
    {
    }
}

namespace Telbetra.Construction.K3TecInterface
{
    /// <summary>
    /// Starts the engine interface; the stand-in has no engine to start.
    /// </summary>
    public static class K3TecInitializer
    {
        public static void InitTelbetra3dInterface()
        {
        }
    }
}
