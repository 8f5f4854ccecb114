/*
 * Event data for download progress across a whole content item and within its current file. It
 * carries two percentages, two byte counts, the file name, the link, the release info and the
 * elapsed time. All values are set once in the constructor through private setters. FileName, Link
 * and Info reject null, so a null in any of them throws ArgumentNullException and ToString can
 * rely on Info.
 */
using System;

using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents
{
	public class ContentDownloadProgressChangedEventArgs : EventArgs
	{
		private Int32 m_ContentProgressPercentage;
		private Int32 m_FileProgressPercentage;
		private UInt64 m_ContentBytesReceived;
		private UInt64 m_FileBytesReceived;
		private String m_FileName = String.Empty;
		private Uri m_Link;
		private ContentReleaseInfo m_Info;
		private TimeSpan m_Elapsed;

		/// <summary>
		/// In both the percentage pair and the byte-count pair, the content value comes before the
		/// file value. Swapped arguments still compile because the types match.
		/// </summary>
		public ContentDownloadProgressChangedEventArgs(Int32 contentProgressPercentage, Int32 fileProgressPercentage, UInt64 contentBytesReceived, UInt64 fileBytesReceived, String fileName, Uri link, ContentReleaseInfo info, TimeSpan elapsed)
		{
			this.ContentProgressPercentage = contentProgressPercentage;
			this.FileProgressPercentage = fileProgressPercentage;
			this.ContentBytesReceived = contentBytesReceived;
			this.FileBytesReceived = fileBytesReceived;
			this.FileName = fileName;
			this.Link = link;
			this.Info = info;
			this.Elapsed = elapsed;
		}

		/// <summary>
		/// The percentages are stored as given, with no clamp or range check, so any Int32 passes
		/// through to handlers.
		/// </summary>
		public Int32 ContentProgressPercentage
		{
			private set
			{
				m_ContentProgressPercentage = value;
			}
			get
			{
				return m_ContentProgressPercentage;
			}
		}

		public Int32 FileProgressPercentage
		{
			private set
			{
				m_FileProgressPercentage = value;
			}
			get
			{
				return m_FileProgressPercentage;
			}
		}

		public UInt64 ContentBytesReceived
		{
			private set
			{
				m_ContentBytesReceived = value;
			}
			get
			{
				return m_ContentBytesReceived;
			}
		}

		public UInt64 FileBytesReceived
		{
			private set
			{
				m_FileBytesReceived = value;
			}
			get
			{
				return m_FileBytesReceived;
			}
		}

		/// <summary>
		/// Null throws, but an empty name is accepted, which is also the field's initial value.
		/// </summary>
		public String FileName
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_FileName = value;
			}
			get
			{
				return m_FileName;
			}
		}

		public Uri Link
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Link = value;
			}
			get
			{
				return m_Link;
			}
		}

		public ContentReleaseInfo Info
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Info = value;
			}
			get
			{
				return m_Info;
			}
		}

		/// <summary>
		/// Elapsed is stored unchecked, and a TimeSpan cannot be null, so no guard is needed.
		/// </summary>
		public TimeSpan Elapsed
		{
			private set
			{
				m_Elapsed = value;
			}
			get
			{
				return m_Elapsed;
			}
		}

		/// <summary>
		/// Formats only the release info. The percentages, byte counts and file name do not appear
		/// in the text.
		/// </summary>
		public override String ToString()
		{
			return this.Info.ToString();
		}
	}
}
