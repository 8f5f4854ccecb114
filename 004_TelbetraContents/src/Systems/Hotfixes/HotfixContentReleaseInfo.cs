/*
 * Pairs a released hotfix content description with the callback to run once its download task has
 * finished, so both travel as one object. Each constructor copies the base release data and sets
 * the continuation, which can't be changed afterwards.
 */
using System;
using System.Threading.Tasks;

using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.IO;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.Contents.Systems.Hotfixes
{
  public class HotfixContentReleaseInfo : ContentReleaseInfo
  {
    private Action<Task> m_DownloadContinuation;

    //--- Con-/Destructors ---

    public HotfixContentReleaseInfo(HotfixContentReleaseInfo other)
      : base(other)
    {
      this.DownloadContinuation = other.DownloadContinuation;
    }

    public HotfixContentReleaseInfo(ContentReleaseInfo baseInfo, Action<Task> downloadContinuation)
      : base(baseInfo)
    {
      this.DownloadContinuation = downloadContinuation;
    }

    //--- Properties ---

    public Action<Task> DownloadContinuation
    {
      get { return m_DownloadContinuation; }
      private set { m_DownloadContinuation = value; }
    }
  }
}
