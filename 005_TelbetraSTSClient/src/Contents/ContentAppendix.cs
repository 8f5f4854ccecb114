/*
 * Keeps one content item's "appendix" subdirectory inside local storage and creates it on
 * construction. It checks whether a file exists there, builds paths under it, and empties it.
 */
using System;
using System.IO;

using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents
{
	public class ContentAppendix
	{
		private String m_FilePath = String.Empty;

		/// <summary>
		/// The storage maps the content id to its directory, and "appendix" is appended to it.
		/// GetFullPath makes FilePath absolute, and the folder is created only when it is missing.
		/// </summary>
		internal ContentAppendix(IContentLocalStorage storage, ContentId contentId)
		{
			if (storage == null)
			{
				throw new ArgumentNullException("storage");
			}

			String directory = storage.GetDirectory(contentId);

			directory = Path.Combine(directory, "appendix");
			directory = Path.GetFullPath(directory);
			if (!Directory.Exists(directory))
			{
				Directory.CreateDirectory(directory);
			}

			this.FilePath = directory;
		}

		public String FilePath
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_FilePath = value;
			}
			get
			{
				return m_FilePath;
			}
		}

		public Boolean FileExists(String fileName)
		{
			// Any directory part is stripped, so "sub/a.txt" is looked up as "a.txt" directly
			// under the appendix folder.
			fileName = Path.GetFileName(fileName);
			return File.Exists(this.CombineWithRoot(fileName));
		}

		public void Clear()
		{
			// Subdirectories are deleted recursively first and the top-level files after them. The
			// appendix folder itself stays, so FilePath remains valid.
			String[] childDirectories = Directory.GetDirectories(this.FilePath);
			foreach (String childDirectory in childDirectories)
			{
				Directory.Delete(childDirectory, true);
			}

			String[] files = Directory.GetFiles(this.FilePath);
			foreach (String file in files)
			{
				File.Delete(file);
			}
		}

		public String CombineWithRoot(String fileName)
		{
			return Path.Combine(this.FilePath, fileName);
		}

		public override String ToString()
		{
			return this.FilePath;
		}
	}
}
