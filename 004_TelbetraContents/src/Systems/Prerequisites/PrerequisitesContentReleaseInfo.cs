/*
 * Carries a released prerequisites content description together with the action to run once its
 * download task completes, so both can be handed on as one object.
 */
namespace Telbetra.Contents.Systems.Prerequisites
{
    using Telbetra.STS.Shared.Contents;
    using System;
    using System.Threading.Tasks;

    public class PrerequisitesContentReleaseInfo : ContentReleaseInfo
    {
        /// <summary>
        /// Only the constructors assign this, through the private setter, so the continuation stays
        /// fixed for the life of the object.
        /// </summary>
        private Action<Task> m_DownloadContinuation;

        /// <summary>
        /// Copy constructor: the base copies the release data, and the same continuation delegate
        /// instance is shared with the source object.
        /// </summary>
        public PrerequisitesContentReleaseInfo(PrerequisitesContentReleaseInfo other)
            : base(other)
        {
            this.DownloadContinuation = other.DownloadContinuation;
        }

        public PrerequisitesContentReleaseInfo(ContentReleaseInfo baseInfo, Action<Task> downloadContinuation)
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
