using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Shared
{
    /// <summary>
    /// The installed side of a schema: reports and records the content status per language.
    /// </summary>
    public interface ISystemEndpoint
    {
        SchemaId SchemaId { get; }

        ContentStatus GetStatus(LanguageId languageId);

        void SetStatus(ContentStatus status);
    }
}
