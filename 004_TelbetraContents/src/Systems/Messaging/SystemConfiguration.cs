/*
 * Keeps per-mandator, per-user messaging state in an INI file in the messaging schema's storage
 * location. Under section STS_MESSAGING it stores one content status per language, keyed by the
 * language id, and a next_check time that holds back automatic checks until the start of the next
 * day. The file path is worked out lazily on first use, so the schema host is not queried in the
 * constructor.
 */
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;
using System;
using System.IO;
using System.Text;

namespace Telbetra.Contents.Systems.Messaging
{
  public class SystemConfiguration
  {
    private Lazy<string> m_FileName;
    private string m_Mandator = string.Empty;
    private string m_UserName = string.Empty;

    public SystemConfiguration(string mandator, string userName)
    {
      Mandator = mandator;
      UserName = userName;
      // For example, mandator "A" and user "b" give the file "A.b.ini" inside the messaging
      // storage location.
      m_FileName = new Lazy<string>(() => {
        IClientSchemaEndpoint schemaEndpoint = ClientSchemaHost.Instance.GetEndpoint(SchemaId.Messaging);
        string storageLocation = schemaEndpoint.StorageLocation;
        StringBuilder fileName = new StringBuilder();
        fileName.Append(Mandator);
        fileName.Append(".");
        fileName.Append(UserName);
        fileName.Append(".ini");
        return Path.Combine(storageLocation, fileName.ToString());
      });
    }

    private string Mandator {
      get { return m_Mandator; }
      set {
        if (value == null) {
          throw new ArgumentNullException("value");
        }
        m_Mandator = value;
      }
    }

    private string UserName {
      get { return m_UserName; }
      set {
        if (value == null) {
          throw new ArgumentNullException("value");
        }
        m_UserName = value;
      }
    }

    private string FileName {
      get { return m_FileName.Value; }
    }

    public ContentStatus GetStatus(LanguageId languageId)
    {
      if (languageId == null) {
        throw new ArgumentNullException("languageId");
      }
      ContentStatus status = null;
      string sequenceString = InitializationFile.ReadString(FileName, "STS_MESSAGING", languageId.ToString());
      // A missing or empty entry yields a status at ContentDateTime.MinValue, the earliest
      // possible time.
      if (!string.IsNullOrEmpty(sequenceString)) {
        status = new ContentStatus(new DateTimeSequenceElement(sequenceString), languageId);
      }
      else {
        status = new ContentStatus(new DateTimeSequenceElement(ContentDateTime.MinValue), languageId);
      }
      return status;
    }

    public void SetStatus(ContentStatus status)
    {
      if (status == null) {
        throw new ArgumentNullException("status");
      }
      // The storage folder is created on demand before writing, as it may not exist yet.
      string path = System.IO.Path.GetDirectoryName(FileName);
      if (!Directory.Exists(path)) {
        Directory.CreateDirectory(path);
      }
      InitializationFile.WriteString(FileName, "STS_MESSAGING", status.LanguageId.ToString(), status.Value.ToString());
    }

    public bool IsAutomaticCheckAllowed()
    {
      ContentDateTime now = ContentDateTime.Now;
      // The current time is the default, so a missing key compares now against now and allows the
      // check.
      string value = InitializationFile.ReadString(FileName, "STS_MESSAGING", "next_check", now.ToString());
      try {
        ContentDateTime nextCheck = ContentDateTime.Parse(value);
        return now.Value >= nextCheck.Value;
      }
      catch {
        return true;
      }
    }

    public void SetTimeForNextAutomaticCheck()
    {
      string path = System.IO.Path.GetDirectoryName(FileName);
      if (!Directory.Exists(path)) {
        Directory.CreateDirectory(path);
      }
      // The next check is allowed from midnight starting the following day; for example, a call at
      // 15:30 allows the next check at 00:00 of the next day.
      ContentDateTime expired = new ContentDateTime(ContentDateTime.Now.Value.AddDays(1f).Date);
      InitializationFile.WriteString(FileName, "STS_MESSAGING", "next_check", expired.ToString());
    }

    /// <summary>
    /// Returns the INI path, resolving the lazy file name on first call.
    /// </summary>
    public override string ToString()
    {
      return FileName;
    }
  }
}
