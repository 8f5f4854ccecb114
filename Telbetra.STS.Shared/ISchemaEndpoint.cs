namespace Telbetra.STS.Shared
{
    /// <summary>
    /// A schema endpoint: one configured content schema with its local storage.
    /// </summary>
    public interface ISchemaEndpoint
    {
        SchemaId Id { get; }

        string Name { get; }

        string StorageLocation { get; }
    }
}
