using System;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Event argument for an exported content.
	/// </summary>
	public class ContentExportCompletedEventArgs : EventArgs {
		private ContentId m_ContentId = Id<ContentId>.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="ContentExportCompletedEventArgs"/> class.
		/// </summary>
		/// <param name="contentId">The content id.</param>
		public ContentExportCompletedEventArgs(ContentId contentId) {
			if (Id<ContentId>.IsNullOrEmpty(contentId) == false) {
				ContentId = contentId;
			}
		}

		/// <summary>
		/// Gets the content id.
		/// </summary>
		/// <value>The content id.</value>
		public ContentId ContentId {
			get { return m_ContentId; }
			private set { m_ContentId = value; }
		}

		/// <summary>
		/// Returns a <see cref="System.String" /> that represents this instance.
		/// </summary>
		/// <returns>A <see cref="System.String" /> that represents this instance.</returns>
		public override string ToString() {
			return ContentId.ToString();
		}
	}
}
