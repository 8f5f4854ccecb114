/*
 * Extends a released content description with a callback that is meant to run after that content's
 * download task finishes.
 */
using System;
using System.Threading.Tasks;

using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.Contents.Systems.EControl
{
  public class EControlContentReleaseInfo : ContentReleaseInfo
  {
    private Action<Task> m_DownloadContinuation;

    /// <summary>
    /// Copies the base data of the other instance and shares the same continuation delegate.
    /// </summary>
    public EControlContentReleaseInfo(EControlContentReleaseInfo other) : base(other)
    {
      DownloadContinuation = other.DownloadContinuation;
    }

    public EControlContentReleaseInfo(ContentReleaseInfo baseInfo, Action<Task> downloadContinuation) : base(baseInfo)
    {
      DownloadContinuation = downloadContinuation;
    }

    public Action<Task> DownloadContinuation
    {
      get { return m_DownloadContinuation; }
      // The setter is private, so the continuation is fixed when the object is constructed.
      private set { m_DownloadContinuation = value; }
    }
  }
}
