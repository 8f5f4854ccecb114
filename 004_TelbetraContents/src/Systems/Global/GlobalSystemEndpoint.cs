using System;
using System.Collections.Generic;
using System.Globalization;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.Contents.Systems.Global
{
  /// <summary>
  /// System endpoint of the Global schema: it has no contents and no status of its own and only
  /// offers the global services (show_contents, prepare_external_download, import_external_download).
  /// </summary>
  public class GlobalSystemEndpoint : SystemEndpointBase
  {
    public GlobalSystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
      : base(services)
    {
    }

    public override SchemaId SchemaId
    {
      get { return SchemaId.Global; }
    }

    /// <summary>
    /// The Global schema keeps no status.
    /// </summary>
    public override ContentStatus GetStatus(LanguageId languageId)
    {
      return null;
    }

    public override void SetStatus(ContentStatus status)
    {
    }

    public override LanguageId[] GetApplicableLanguages()
    {
      return new[] { new LanguageId(CultureInfo.InvariantCulture.LCID) };
    }
  }
}
