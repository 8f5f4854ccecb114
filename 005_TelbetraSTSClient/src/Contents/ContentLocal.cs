using System;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Content meant for use in client applications.
	/// Unlike normal contents, local contents are persisted to a local storage
	/// and can be loaded when they are needed.
	/// </summary>
	public abstract class ContentLocal : Content<ContentLocalInfo>, ICloneable {
		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public abstract bool IsLocal(ContentId contentId);

		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public abstract bool IsCertificateFileLocal(ContentId contentId);

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public abstract bool IsContentFileLocal(ContentId contentId, ContentFileId fileId);

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public abstract bool IsSignatureFileLocal(ContentId contentId, ContentFileId fileId);

		/// <summary>
		/// Stores this content to another directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <remarks>Overwrite option would be enabled.</remarks>
		public abstract void StoreToDirectory(string directory);

		/// <summary>
		/// Stores this content to another directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <param name="overwriteExisting">if set to <c>true</c> [overwrite existing].</param>
		public abstract void StoreToDirectory(string directory, bool overwriteExisting);

		/// <summary>
		/// Retrives the local file name for the specified content file.
		/// </summary>
		/// <param name="contentFile">The content file.</param>
		/// <returns></returns>
		public abstract string GetContentFilePath(ContentFile contentFile);

		/// <summary>
		/// When overridden, creates a new object that is a copy
		/// of the current instance.
		/// </summary>
		/// <returns></returns>
		public abstract object Clone();

		/// <summary>
		/// Initializes a new instance of the <see cref="ContentLocal"/> class.
		/// </summary>
		/// <param name="info">The locla content information.</param>
		protected ContentLocal(ContentLocalInfo info)
		: base(info) {
		}
	}
}
