/*
 * Describes one update release as its invariant content plus the prerequisites, EControl and
 * per-language resource releases that belong to it, along with the continuation to run after the
 * invariant download. Constructors fill these parts once, and the private setters and the private
 * list keep them from being replaced afterwards. CalculateSize adds up the sizes that make up the
 * download.
 */
namespace Telbetra.Contents.Systems.Updates
{
    using Telbetra.Contents.Systems.EControl;
    using Telbetra.Contents.Systems.Prerequisites;
    using Telbetra.STS.Shared.Contents;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading.Tasks;

    public class UpdateContentReleaseInfo : ContentReleaseInfo
    {
        private Action<Task> m_DownloadContinuation;
        private PrerequisitesContentReleaseInfo m_Prerequisites;
        private Telbetra.Contents.Systems.EControl.EControlContentReleaseInfo m_EControl;
        /// <summary>
        /// Initialised here, so the list is never null; a null resources argument simply leaves it
        /// empty.
        /// </summary>
        private List<ResourceContentReleaseInfo> m_Resources = new List<ResourceContentReleaseInfo>();

        /// <summary>
        /// The resource list is copied into this object's own list, but the resource objects, the
        /// prerequisites, the EControl info and the continuation are shared with the source.
        /// </summary>
        public UpdateContentReleaseInfo(UpdateContentReleaseInfo other)
            : base(other)
        {
            this.DownloadContinuation = other.DownloadContinuation;
            this.Prerequisites = other.Prerequisites;
            this.EControl = other.EControl;
            this.Resources.AddRange(other.Resources);
        }

        /// <summary>
        /// prerequisites and econtrol may be null, as the Updates endpoint passes null when no
        /// tagged release exists.
        /// </summary>
        public UpdateContentReleaseInfo(ContentReleaseInfo invariant, Action<Task> downloadContinuation, PrerequisitesContentReleaseInfo prerequisites, EControlContentReleaseInfo econtrol, IEnumerable<ResourceContentReleaseInfo> resources)
            : base(invariant)
        {
            this.DownloadContinuation = downloadContinuation;
            this.Prerequisites = prerequisites;
            this.EControl = econtrol;

            if (resources != null)
            {
                this.Resources.AddRange(resources);
            }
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

        public PrerequisitesContentReleaseInfo Prerequisites
        {
            get
            {
                return this.m_Prerequisites;
            }

            private set
            {
                this.m_Prerequisites = value;
            }
        }

        public EControlContentReleaseInfo EControl
        {
            get
            {
                return this.m_EControl;
            }

            private set
            {
                this.m_EControl = value;
            }
        }

        /// <summary>
        /// Kept private so that callers only see the snapshots made by GetResources.
        /// </summary>
        private List<ResourceContentReleaseInfo> Resources
        {
            get
            {
                return this.m_Resources;
            }
        }
#endregion

        /// <summary>
        /// Returns a new array on each call, so changes to it do not reach the internal list.
        /// </summary>
        public ResourceContentReleaseInfo[] GetResources()
        {
            return this.Resources.ToArray();
        }

        /// <summary>
        /// Adds the invariant size, the prerequisites size when present, and every resource size as
        /// ulong; the EControl size is not included. Example: an invariant of 100, prerequisites of
        /// 40 and two resources of 10 give 160.
        /// </summary>
        public ContentSize CalculateSize()
        {
            ulong size = (ulong)this.TotalSize;

            if (this.Prerequisites != null)
            {
                size = size + (ulong)this.Prerequisites.TotalSize;
            }

            foreach (var resource in this.Resources)
            {
                size = size + (ulong)resource.TotalSize;
            }

            return new ContentSize(size);
        }
    }
}
