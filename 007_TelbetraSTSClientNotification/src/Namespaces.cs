// Namespaces the files of this part name only in using directives.
namespace Telbetra.STS.Client.Framework { }
namespace Telbetra.STS.Client.Notification.Services { }
