namespace Telbetra.Contents.Systems.Updates
{
    using Telbetra.STS.Shared.Contents;
    using System;
    using System.Threading.Tasks;

    /// <summary>
    /// Release info for one language resource package of an update, paired with the action that
    /// unpacks it after download.
    /// </summary>
    public class ResourceContentReleaseInfo : ContentReleaseInfo
    {
        private Action<Task> m_DownloadContinuation;

        /// <summary>
        /// The copy shares the continuation delegate, so both instances run the same post-download
        /// action.
        /// </summary>
        public ResourceContentReleaseInfo(ResourceContentReleaseInfo other)
            : base(other)
        {
            this.DownloadContinuation = other.DownloadContinuation;
        }

        public ResourceContentReleaseInfo(ContentReleaseInfo baseInfo, Action<Task> downloadContinuation)
            : base(baseInfo)
        {
            this.DownloadContinuation = downloadContinuation;
        }

#region Properties
        public Action<Task> DownloadContinuation
        {
            get
            {
                return this.m_DownloadContinuation;
            }

            private set
            {
                this.m_DownloadContinuation = value;
            }
        }
#endregion
    }
}
