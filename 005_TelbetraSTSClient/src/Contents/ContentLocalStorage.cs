using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using Telbetra.Framework.Ipc;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Xml;
using Telbetra.STS.Shared.Xml.Contracts;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Contents storage.
	/// </summary>
	/// <seealso cref="ContentLocal"/>
	internal class ContentLocalStorage : IContentLocalStorage, IEnumerable<ContentLocal>, System.Collections.IEnumerable {
		/// <summary>
		/// Occurs when a content has been imported.
		/// </summary>
		public event EventHandler<ContentImportCompletedEventArgs> ImportCompleted;

		/// <summary>
		/// Occurs when a content has been exported.
		/// </summary>
		public event EventHandler<ContentExportCompletedEventArgs> ExportCompleted;

		private string m_Location = string.Empty;
		private string m_Extension = string.Empty;
		private SchemaId m_SchemaId = Id<SchemaId>.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="ContentLocalStorage" /> class.
		/// </summary>
		/// <param name="location">The location.</param>
		/// <param name="schemaId">Schemas.</param>
		public ContentLocalStorage(string location, SchemaId schemaId) {
			Location = location;
			Extension = ".local";
			SchemaId = schemaId;
		}

		/// <summary>
		/// Gets the location.
		/// </summary>
		/// <value>The location.</value>
		public string Location {
			get { return m_Location; }
			private set {
				if (value == null) {
					throw new ArgumentNullException("value");
				}
				m_Location = value;
			}
		}

		/// <summary>
		/// Gets the storage extension.
		/// </summary>
		/// <value>The extension.</value>
		public string Extension {
			get { return m_Extension; }
			private set {
				if (value == null) {
					throw new ArgumentNullException("value");
				}
				m_Extension = value;
			}
		}

		/// <summary>
		/// Gets the content schema information.
		/// </summary>
		/// <value>The content schema information.</value>
		public SchemaId SchemaId {
			get { return m_SchemaId; }
			private set {
				if (value == null) {
					throw new ArgumentNullException("value");
				}
				m_SchemaId = value;
			}
		}

		/// <summary>
		/// Gets the number of downloaded contents in the local storage.
		/// </summary>
		/// <value>The count.</value>
		public int Count {
			get { return GetDirectories().Length; }
		}

		/// <summary>
		/// Clears this instance.
		/// </summary>
		public void Clear() {
			string[] directories = GetDirectories();
			foreach (string directory in directories) {
				Directory.Delete(directory, true);
			}
		}

		/// <summary>
		/// Remove the specified downloaded content.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		public void Remove(ContentId contentId) {
			string directory = GetDirectory(contentId);
			while (Directory.Exists(directory)) {
				try {
					Directory.Delete(directory, true);
				} catch {
					Thread.Sleep(100);
					Directory.Delete(directory, true);
				}
			}
		}

		/// <summary>
		/// Removes the specified content ids.
		/// </summary>
		/// <param name="contentIds">The content ids.</param>
		public void Remove(ContentId[] contentIds) {
			contentIds = contentIds ?? throw new ArgumentNullException("contentIds");

			foreach (ContentId contentId in contentIds) {
				Remove(contentId);
			}
		}

		/// <summary>
		/// Determines whether the storage contains value
		/// with the specified content identifier.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public bool Contains(ContentId contentId) {
			return Directory.Exists(GetDirectory(contentId));
		}

		/// <summary>
		/// Returns an enumerator that iterates through a collection.
		/// </summary>
		/// <returns>
		/// An <see cref="T:System.Collections.IEnumerator" /> object that can be used to iterate through the collection.
		/// </returns>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
			return GetEnumerator();
		}

		/// <summary>
		/// Returns an enumerator that iterates through the collection.
		/// </summary>
		/// <returns>
		/// A <see cref="T:System.Collections.Generic.IEnumerator`1" /> that can be used to iterate through the collection.
		/// </returns>
		public IEnumerator<ContentLocal> GetEnumerator() {
			List<ContentLocal> items = new List<ContentLocal>(Count);

			string[] directories = GetDirectories();
			string infoFileName = string.Empty;
			foreach (string directory in directories) {
				infoFileName = GetInfoFileName(directory);
				if (File.Exists(infoFileName)) {
					items.Add(GetValue(infoFileName));
				}
			}

			return items.GetEnumerator();
		}

		/// <summary>
		/// Tries to gets the value with the specified content identifier.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="value">The value.</param>
		/// <returns></returns>
		public bool TryGetValue(ContentId contentId, out ContentLocal value) {
			value = null;
			bool success = false;

			if (Contains(contentId)) {
				try {
					value = GetValue(contentId);
					success = true;
				} catch (Exception) { }
			}

			return success;
		}

		/// <summary>
		/// Gets the value with the specified content identifier.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public ContentLocal GetValue(ContentId contentId) {
			bool found = Contains(contentId);
			if (found == false) {
				throw new ContentException(
					string.Format(CultureInfo.InvariantCulture, "Content doesn't exist. {0}", contentId.ToString()), contentId);
			}

			string infoFileName = GetInfoFileName(contentId);
			return GetValue(infoFileName);
		}

		/// <summary>
		/// Gets the value with the specified content information file.
		/// </summary>
		/// <param name="fileName">The file name.</param>
		/// <returns></returns>
		private ContentLocal GetValue(string fileName) {
			ContentLocalInfo info = LoadInfo(fileName);
			return new ContentLocalFile(info, this);
		}

		/// <summary>
		/// Gets the values.
		/// </summary>
		/// <returns></returns>
		public ContentLocal[] GetValues() {
			List<ContentLocal> contents = new List<ContentLocal>();
			contents.Capacity = Count;
			foreach (ContentLocal content in this) {
				contents.Add(content);
			}
			return contents.ToArray();
		}

		/// <summary>
		/// Adds the specified content.
		/// </summary>
		/// <param name="contentLocalInfo">The content.</param>
		/// <exception cref="Telbetra.STS.Shared.SchemaMismatchException">
		/// Content schemas mismatch.
		/// </exception>
		/// <exception cref="System.ArgumentNullException">contentLocalInfo</exception>
		/// <exception cref="Telbetra.STS.Shared.SchemaMismatchException">Content schemas mismatch.</exception>
		public void Add(ContentLocalInfo contentLocalInfo) {
			if (contentLocalInfo == null) {
				throw new ArgumentNullException("contentLocalInfo");
			}
			bool sameSchema = Id<SchemaId>.Equals(SchemaId, contentLocalInfo.SchemaId);
			if (!sameSchema) {
				throw new SchemaMismatchException(contentLocalInfo.SchemaId, SchemaId);
			}
			
			try {
				Store(contentLocalInfo);
			} catch (Exception) {
				string contentDirectory = GetDirectory(contentLocalInfo.ContentId);
				if (Directory.Exists(contentDirectory)) {
					Directory.Delete(contentDirectory, true);
				}
				throw;
			}
		}

		/// <summary>
		/// Exports a content to a directory.
		/// </summary>
		/// <param name="directory">The directory to where the content files have
		/// to be exported.</param>
		/// <param name="contentId">The content identifier.</param>
		/// <exception cref="Telbetra.STS.Shared.SchemaException">
		/// Cannot export local content to directory. Directory name: {0}, Content id: {1}
		/// </exception>
		public void ExportContentToDirectory(string directory, ContentId contentId) {
			if (directory == null) {
				throw new ArgumentNullException("directory");
			}

			if (contentId == null) {
				throw new ArgumentNullException("contentId");
			}

			try {
				string contentDirectory = GetDirectory(contentId);
				if (Directory.Exists(directory) == false) {
					Directory.CreateDirectory(directory);
				}

				string[] files = Directory.GetFiles(contentDirectory);
				foreach (string file in files) {
					File.Copy(file, Path.Combine(directory, Path.GetFileName(file)), true);
				}

				if (ExportCompleted != null) {
					ExportCompleted(this, new ContentExportCompletedEventArgs(contentId));
				}
			} catch (Exception exc) {
				string message = string.Format(CultureInfo.InvariantCulture,
					"Cannot export local content to directory. Directory name: {0}, Content id: {1}", directory, contentId.ToString());
				throw new SchemaException(message, exc, SchemaId);
			}
		}

		/// <summary>
		/// Imports a content from a local directory.
		/// </summary>
		/// <param name="directory">The directory from where the content has
		/// to be imported.</param>
		public void ImportContentFromDirectory(string directory) {
			if (directory == null) {
				throw new ArgumentNullException("directory");
			}

			ContentLocalInfo contentInfo = null;
			string contentInfoFile = GetInfoFileName(directory);
			using (FileStream contentInfoStream = new FileStream(contentInfoFile, FileMode.Open, FileAccess.Read, FileShare.Read)) {
				XmlContentInfo xmlContentInfo = XmlContentInfo.Deserialize(contentInfoStream);
				contentInfo = xmlContentInfo.ContentLocalInfo.GetDataObject();
			}

			string targetDirectory = GetDirectory(contentInfo.ContentId);
			if (Directory.Exists(targetDirectory) == false) {
				Directory.CreateDirectory(targetDirectory);
			}

			string[] sourceFiles = Directory.GetFiles(directory);
			foreach (string source in sourceFiles) {
				string target = Path.Combine(targetDirectory, Path.GetFileName(source));
				File.Copy(source, target, true);
			}

			if (ImportCompleted != null) {
				ImportCompleted(this, new ContentImportCompletedEventArgs(contentInfo));
			}
		}

		/// <summary>
		/// Returns true if the content is valid.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public bool IsValid(ContentId contentId) {
			bool success = true;

			string infoFile = GetInfoFileName(contentId);
			string infoHashFile = GetInfoHashFileName(contentId);

			byte[] hash = File.ReadAllBytes(infoHashFile);
			using (SHA1CryptoServiceProvider SHA1 = new SHA1CryptoServiceProvider()) {
				using (FileStream stream = new FileStream(infoFile, FileMode.Open, FileAccess.Read, FileShare.Read)) {
					byte[] computedHash = SHA1.ComputeHash(stream);

					string computedText = Encoding.ASCII.GetString(computedHash);
					string text = Encoding.ASCII.GetString(hash);
					success = computedText.Equals(text);
				}
			}

			success &= IsValidSignature(contentId);

			return success;
		}

		/// <summary>
		/// Validates the downloaded content storage.
		/// </summary>
		public void Validate() {
			ValidateLocation();

			string[] directories = Directory.GetDirectories(Location, "*", SearchOption.TopDirectoryOnly);
			string text = string.Empty;
			ContentId contentId = Id<ContentId>.Empty;
			bool success = false;
			foreach (string directory in directories) {
				text = Path.GetFileNameWithoutExtension(directory);
				success = Id<ContentId>.TryParse(text, out contentId);
				if (!success) {
					string message = string.Format(CultureInfo.InvariantCulture, "Invalid content directory: {0}", directory);
					throw new ContentException(message);
				}

				string infoFile = GetInfoFileName(contentId);
				string infoHashFile = GetInfoHashFileName(contentId);
				string certificateFile = GetCertificateFileName(contentId);

				bool exists = File.Exists(infoFile);
				if (exists == false) {
					throw new FileNotFoundException(
						string.Format(CultureInfo.InvariantCulture, "Content information file is missing: {0}", infoFile));
				}

				exists = File.Exists(infoHashFile);
				if (exists == false) {
					throw new FileNotFoundException(
						string.Format(CultureInfo.InvariantCulture, "Content information hash file is missing: {0}", infoHashFile));
				}

				exists = File.Exists(certificateFile);
				if (exists == false) {
					throw new FileNotFoundException(
						string.Format(CultureInfo.InvariantCulture, "Certificate file is missing: {0}", certificateFile));
				}

				success = IsValid(contentId);
				if (success == false) {
					throw new ContentException(
						string.Format(CultureInfo.InvariantCulture, "Invalid content: {0}", contentId.ToString()));
				}
			}
		}

		/// <summary>
		/// Validates the storage location.
		/// </summary>
		private void ValidateLocation() {
			bool exists = Directory.Exists(Location);
			if (exists == false) {
				throw new DirectoryNotFoundException(
					string.Format(CultureInfo.InvariantCulture, "Storage location '{0}' not found.", Location));
			}
		}

		/// <summary>
		/// Validates the specified content.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <exception cref="System.Security.Cryptography.CryptographicException">
		/// Certificate file's hash is invalid.
		/// </exception>
		/// <exception cref="System.ArgumentException">Invalid contents information file.</exception>
		private void ValidateContent(ContentId contentId) {
			try {
				bool valid = IsValidSignature(contentId);
				if (valid == false) {
					throw new ContentException(
						string.Format(CultureInfo.InvariantCulture, "Content's signature cannot be verified. Content id: '{0}'", contentId.ToString()),
						contentId);
				}
			} catch (Exception) {
				Remove(contentId);
				throw;
			}
		}

		/// <summary>
		/// Verifies the content's signature.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		private bool IsValidSignature(ContentId contentId) {
			bool valid = true;

			ContentLocal content = GetValue(contentId);
			ContentFile[] files = content.Info.GetFiles();
			foreach (ContentFile file in files) {
				if (IsContentFileLocal(contentId, file.FileId)) {
					valid &= IsValidSignature(contentId, file);
				}
			}

			return valid;
		}

		/// <summary>
		/// Verifies the content file's signature.
		/// </summary>
		/// <param name="contentId">The content id whose content file's signature
		/// has to be validated.</param>
		/// <param name="contentFile">The content file.</param>
		/// <returns></returns>
		private bool IsValidSignature(ContentId contentId, ContentFile contentFile) {
			ContentFileId contentFileId = contentFile.FileId;
			string certificateFile = GetCertificateFileName(contentId);
			string signatureFile = GetSignatureFileName(contentId, contentFileId);
			string contentFileName = GetContentFileName(contentId, contentFileId);

			X509Certificate2 certificate = new X509Certificate2(certificateFile);
			byte[] contentHash = null;
			using (SHA1CryptoServiceProvider SHA1 = new SHA1CryptoServiceProvider()) {
				using (FileStream contentStream = new FileStream(contentFileName, FileMode.Open, FileAccess.Read, FileShare.Read)) {
					contentHash = SHA1.ComputeHash(contentStream);
				}
			}

			FileInfo signatureFileInfo = new FileInfo(signatureFile);
			byte[] contentSignature = new byte[signatureFileInfo.Length];
			using (FileStream signatureStream = new FileStream(signatureFile, FileMode.Open, FileAccess.Read, FileShare.Read)) {
				signatureStream.Read(contentSignature, 0, contentSignature.Length);
			}

			RSACryptoServiceProvider provider = (RSACryptoServiceProvider) certificate.PublicKey.Key;
			return certificate.Verify() && provider.VerifyHash(contentHash, CryptoConfig.MapNameToOID("SHA1"), contentSignature);
		}

		/// <summary>
		/// Gets root directories stored in the location.
		/// </summary>
		private string[] GetDirectories() {
			string[] downloadDirectories = new string[0];
			if (Directory.Exists(Location)) {
				downloadDirectories = Directory.GetDirectories(Location, "*" + Extension, SearchOption.TopDirectoryOnly);
			}
			return downloadDirectories;
		}

		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public bool IsLocal(ContentId contentId) {
			bool isLocal = IsCertificateFileLocal(contentId);

			ContentLocal content = GetValue(contentId);
			ContentFile[] files = content.Info.GetFiles();
			foreach (ContentFile file in files) {
				ContentFileId fileId = file.FileId;
				isLocal &= IsContentFileLocal(contentId, fileId);
				isLocal &= IsSignatureFileLocal(contentId, fileId);
			}

			return isLocal;
		}

		/// <summary>
		/// Determines whether the specified content identifier is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public bool IsCertificateFileLocal(ContentId contentId) {
			string certificateFileName = GetCertificateFileName(contentId);
			return File.Exists(certificateFileName);
		}

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public bool IsContentFileLocal(ContentId contentId, ContentFileId fileId) {
			string contentFileName = GetContentFileName(contentId, fileId);
			return File.Exists(contentFileName);
		}

		/// <summary>
		/// Determines whether the specified content is local.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public bool IsSignatureFileLocal(ContentId contentId, ContentFileId fileId) {
			string signatureFileName = GetSignatureFileName(contentId, fileId);
			return File.Exists(signatureFileName);
		}

		/// <summary>
		/// Gets the directory where the content is located.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		/// <exception cref="System.ArgumentNullException">contentId</exception>
		public string GetDirectory(ContentId contentId) {
			if (contentId == null) {
				throw new ArgumentNullException("contentId");
			}

			return Path.Combine(Location, contentId.ToString()) + Extension;
		}

		/// <summary>
		/// Gets the content file name.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public string GetContentFileName(ContentId contentId, ContentFileId fileId) {
			return Path.Combine(GetDirectory(contentId), fileId.ToString()) + ContentFileLink.GetExtension();
		}

		/// <summary>
		/// Gets the certificate file name.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public string GetCertificateFileName(ContentId contentId) {
			return Path.Combine(GetDirectory(contentId), contentId.ToString()) + ClientFileExtensions.GetCertificateExtension();
		}

		/// <summary>
		/// Gets the signature file name.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <param name="fileId">The file identifier.</param>
		/// <returns></returns>
		public string GetSignatureFileName(ContentId contentId, ContentFileId fileId) {
			return Path.Combine(GetDirectory(contentId), fileId.ToString()) + ClientFileExtensions.GetSignatureExtension();
		}

		/// <summary>
		/// Gets the content's information file name.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		private string GetInfoFileName(ContentId contentId) {
			return Path.Combine(GetDirectory(contentId), "info") + ClientFileExtensions.GetInfoExtension();
		}

		/// <summary>
		/// Gets the content's information file name based on the
		/// directory.
		/// </summary>
		/// <param name="directory">The directory.</param>
		/// <returns></returns>
		private string GetInfoFileName(string directory) {
			return Path.Combine(directory, "info" + ClientFileExtensions.GetInfoExtension());
		}

		/// <summary>
		/// Gets the content's information hash file name.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		private string GetInfoHashFileName(ContentId contentId) {
			return Path.Combine(GetDirectory(contentId), "info") + ClientFileExtensions.GetHashExtension();
		}

		/// <summary>
		/// Stores the specified content.
		/// </summary>
		/// <param name="contentLocalInfo">The content's information.</param>
		/// <exception cref="System.ArgumentNullException">
		/// content;certificate;localCertificate
		/// </exception>
		/// <exception cref="System.Reflection.TargetException">
		/// If content storage already contains the specified content
		/// an exception is thrown.
		/// </exception>
		/// <exception cref="ContentException">Invalid certificate.</exception>
		private void Store(ContentLocalInfo contentLocalInfo) {
			ContentId contentId = contentLocalInfo.ContentId;

			StoreInfo(contentLocalInfo);
			ValidateContent(contentId);
		}

		/// <summary>
		/// Stores the content information.
		/// </summary>
		/// <param name="contentLocalInfo">The content's information.</param>
		private void StoreInfo(ContentLocalInfo contentLocalInfo) {
			ContentId contentId = contentLocalInfo.ContentId;
			string infoFileName = GetInfoFileName(contentId);
			string infoHashFileName = GetInfoHashFileName(contentId);
			using (MemoryStream infoStream = new MemoryStream()) {
				XmlContentInfo.Serialize(infoStream, new XmlContentInfo(contentLocalInfo));

				//Writing XML to a file.
				infoStream.Position = 0;
				StoreInfo(infoFileName, infoStream);

				infoStream.Position = 0;
				StoreInfoHash(infoHashFileName, infoStream);
			}
		}

		/// <summary>
		/// Stores the information.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <param name="infoStream">The information stream.</param>
		private void StoreInfo(string fileName, Stream infoStream) {
			try {
				using (FileStream file = new FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None)) {
					infoStream.CopyTo(file);
				}
			} catch (Exception) {
				if (File.Exists(fileName)) {
					File.Delete(fileName);
				}
				throw;
			}
		}

		/// <summary>
		/// Stores the information hash.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <param name="infoStream">The information stream.</param>
		private void StoreInfoHash(string fileName, Stream infoStream) {
			try {
				using (SHA1CryptoServiceProvider SHA1 = new SHA1CryptoServiceProvider()) {
					//Computing hash
					byte[] hash = SHA1.ComputeHash(infoStream);


					//Writing to hash file
					using (FileStream file = new FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None)) {
						file.Write(hash, 0, hash.Length);
					}
				}
			} catch (Exception) {
				if (File.Exists(fileName)) {
					File.Delete(fileName);
				}
				throw;
			}
		}

		/// <summary>
		/// Loads the content information from the specified
		/// information file.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <returns></returns>
		private ContentLocalInfo LoadInfo(string fileName) {
			ContentLocalInfo localInfo = null;
			using (FileStream infoStream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)) {
				XmlContentInfo infoXml = XmlContentInfo.Deserialize(infoStream);
				localInfo = infoXml.ContentLocalInfo.GetDataObject();
			}

			//Content information is constructed.
			return localInfo;
		}

		/// <summary>
		/// Gets the appendix of a content.
		/// </summary>
		/// <param name="contentId">The content identifier.</param>
		/// <returns></returns>
		public ContentAppendix GetAppendix(ContentId contentId) {
			return new ContentAppendix(this, contentId);
		}

		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString() {
			return Location;
		}
	}
}
