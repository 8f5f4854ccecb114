/*
 * Describes the license schema to the content system. Its status is the creation date of the
 * current raw license, and it works with the invariant language only. It can also copy the first
 * released license content. The schema endpoint given to the constructor must not be null and
 * serves all later lookups.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;

using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.ClientInfo;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

using Framework = Telbetra.Framework;
using LicenseData = Telbetra.Framework.Licensing.LicenseData;
using License = Telbetra.Framework.Licensing.License;

namespace Telbetra.Contents.Systems.Licenses
{
  public class SystemEndpoint : SystemEndpointBase
  {
    private IClientSchemaEndpoint m_SchemaEndpoint;

    //--- Con-/Destructors ---

    public SystemEndpoint(IClientSchemaEndpoint schemaEndpoint, IEnumerable<SystemEndpointService> services)
      : base(services)
    {
      this.SchemaEndpoint = schemaEndpoint;
    }

    //--- Properties ---

    private IClientSchemaEndpoint SchemaEndpoint
    {
      get { return m_SchemaEndpoint; }
      set
      {
        if(value == null)
        {
          throw new ArgumentNullException("value");
        }

        m_SchemaEndpoint = value;
      }
    }

    public override SchemaId SchemaId
    {
      get { return SchemaEndpoint.Id; }
    }

    //--- Methods ---

    public ContentReleaseInfo GetLatestReleasedContent()
    {
      ContentReleaseInfo latestContent = null;
      var contents = this.SchemaEndpoint.GetReleasedContents(this.GetApplicableLanguages(), ContentTag.Empty);

      // When the schema lists no released content, the result is null; otherwise the first entry
      // is copied into a new ContentReleaseInfo.
      if(contents.Length > 0)
      {
        latestContent = new ContentReleaseInfo(contents[0]);
      }

      return latestContent;
    }

    public override ContentStatus GetStatus(LanguageId languageId = null)
    {
      // Without a language argument the first applicable language is used, which here is always
      // the invariant one.
      languageId = languageId ?? this.GetApplicableLanguages()[0];

      // The status is built from the creation date in the raw license data, which is read anew on
      // every call.
      var licenseData = License.GetRaw();
      var licenseInfo = new ClientLicenseInfo(licenseData);
      ContentDateTime cDateValue = new ContentDateTime(licenseInfo.CreationDate);
      var createDateElement = new DateTimeSequenceElement(cDateValue);
      return new ContentStatus(createDateElement, languageId);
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
