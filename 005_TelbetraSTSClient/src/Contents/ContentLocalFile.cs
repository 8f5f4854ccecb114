using System;
using System.IO;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Local content whose files are kept in a local storage.
	/// </summary>
	/// <seealso cref="ContentLocal" />
	internal class ContentLocalFile : ContentLocal {
		private IContentLocalStorage m_Storage;

		/// <summary>
		/// Initializes a new instance of the <see cref="ContentLocalFile" /> class.
		/// </summary>
		/// <param name="info">The information.</param>
		/// <param name="storage">The storage.</param>
		public ContentLocalFile(ContentLocalInfo info, IContentLocalStorage storage)
			: base(info) {
			m_Storage = storage;
		}

		/// <summary>
		/// Gets the storage.
		/// </summary>
		/// <value>The storage.</value>
		private IContentLocalStorage Storage {
			get { return m_Storage; }
		}

		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public override bool IsLocal(ContentId contentId) {
			return Storage.IsLocal(contentId);
		}

		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public override bool IsCertificateFileLocal(ContentId contentId) {
			return Storage.IsCertificateFileLocal(contentId);
		}

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public override bool IsContentFileLocal(ContentId contentId, ContentFileId fileId) {
			return Storage.IsContentFileLocal(contentId, fileId);
		}

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public override bool IsSignatureFileLocal(ContentId contentId, ContentFileId fileId) {
			return Storage.IsSignatureFileLocal(contentId, fileId);
		}

		/// <summary>
		/// Stores this content to another directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <remarks>Overwrite option would be enabled.</remarks>
		public override void StoreToDirectory(string directory) {
			StoreToDirectory(directory, true);
		}

		/// <summary>
		/// Stores this content to another directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <param name="overwriteExisting">if set to <c>true</c> [overwrite existing].</param>
		public override void StoreToDirectory(string directory, bool overwriteExisting) {
			ContentFile[] files = Info.GetFiles();
			foreach (ContentFile file in files) {
				string sourceFileName = Storage.GetContentFileName(Info.ContentId, file.FileId);
				string targetFileName = GetTargetFileName(directory, file.Name);
				File.Copy(sourceFileName, targetFileName, overwriteExisting);
			}
		}

		/// <summary>
		/// Combines the directory with the content file name and makes sure
		/// the resulting path lies within that directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <param name="fileName">The content file name.</param>
		/// <returns></returns>
		private static string GetTargetFileName(string directory, string fileName) {
			string baseDirectory = Path.GetFullPath(directory.Length == 0 ? "." : directory);
			if (!baseDirectory.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal)) {
				baseDirectory += Path.DirectorySeparatorChar;
			}
			string targetFileName = Path.GetFullPath(Path.Combine(baseDirectory, fileName));
			if (!targetFileName.StartsWith(baseDirectory, StringComparison.OrdinalIgnoreCase)) {
				throw new ArgumentException("Content file name points outside the target directory: " + fileName);
			}
			return targetFileName;
		}

		/// <summary>
		/// Retrives the local file name for the specified content file.
		/// </summary>
		/// <param name="contentFile">The content file.</param>
		/// <returns></returns>
		public override string GetContentFilePath(ContentFile contentFile) {
			return Storage.GetContentFileName(Info.ContentId, contentFile.FileId);
		}

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns></returns>
		public override object Clone() {
			return new ContentLocalFile(Info, Storage);
		}

		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString() {
			return Info.ToString();
		}
	}
}
