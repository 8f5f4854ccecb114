/*
 * The messaging system endpoint reports the schema id of its schema endpoint and delegates status
 * reads and writes to a SystemConfiguration. That configuration is built from the start info's
 * mandator and user name, so status is kept per user. Only the start language is offered as
 * applicable.
 */
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Globalization;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using System;
using System.Collections.Generic;

namespace Telbetra.Contents.Systems.Messaging
{
  public class SystemEndpoint : SystemEndpointBase
  {
    private IClientSchemaEndpoint m_SchemaEndpoint;
    private SystemConfiguration m_SystemConfiguration;

    public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
      : base(services)
    {
      SchemaEndpoint = schemaEndpoint;
      // The configuration only resolves its INI file when first used, not here.
      m_SystemConfiguration = new SystemConfiguration(StartInfo.Instance.Mandator, StartInfo.Instance.UserName);
    }

    public IClientSchemaEndpoint SchemaEndpoint {
      get { return m_SchemaEndpoint; }
      set {
        if (value == null) {
          throw new ArgumentNullException("value");
        }
        m_SchemaEndpoint = value;
      }
    }

    private SystemConfiguration SystemConfiguration {
      get { return m_SystemConfiguration; }
    }

    public override SchemaId SchemaId {
      get { return SchemaEndpoint.Id; }
    }

    public override ContentStatus GetStatus(LanguageId languageId)
    {
      return SystemConfiguration.GetStatus(languageId);
    }

    public override void SetStatus(ContentStatus status)
    {
      SystemConfiguration.SetStatus(status);
    }

    /// <summary>
    /// Returns exactly one language: the LCID of the culture for the start language.
    /// </summary>
    public override LanguageId[] GetApplicableLanguages()
    {
      SpecialCulture culture = SpecialCulture.GetSpecialCulture(StartInfo.Instance.Language);
      return new[] { new LanguageId(culture.LCID) };
    }
  }
}
