/*
 * Carries a released content description for this system together with the action to run after its
 * download task finishes, so that both travel together.
 */
namespace Telbetra.Contents.Systems.Veka
{
    using Telbetra.Contents.Systems.Updates;
    using Telbetra.STS.Shared.Contents;
    using System;
    using System.Threading.Tasks;

    public class VekaContentReleaseInfo : ContentReleaseInfo
    {
        /// <summary>
        /// Assigned only in the constructors, through the private setter, so it cannot be replaced
        /// later.
        /// </summary>
        private Action<Task> m_DownloadContinuation;

        /// <summary>
        /// Copies the base release data and shares the same continuation delegate instance with the
        /// source object.
        /// </summary>
        public VekaContentReleaseInfo(VekaContentReleaseInfo other)
            : base(other)
        {
            this.DownloadContinuation = other.DownloadContinuation;
        }

        public VekaContentReleaseInfo(ContentReleaseInfo baseInfo, Action<Task> downloadContinuation)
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
