// Namespaces the files of this part name only in using directives.
namespace Telbetra.STS.Client.Packaging { }
namespace Telbetra.STS.Client.Schema { }
