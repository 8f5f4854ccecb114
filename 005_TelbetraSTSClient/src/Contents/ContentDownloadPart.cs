/*
 * Names the temporary file a download is written to and turns it into the final file. The part
 * name is the target path plus the expected timestamp and ".part". A different expected timestamp
 * therefore points at a different part file, and older partial data for the same target is not
 * resumed.
 */
using System;
using System.Globalization;
using System.IO;

using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents
{
	internal class ContentDownloadPart
	{
		private String m_TargetFileName = String.Empty;
		private UInt64 m_ExpectedSize;
		private ContentDateTime m_ExpectedTimestamp = ContentDateTime.MinValue;

		public static String GetPartFileName(String contentFileName, ContentDateTime expectedTimestamp)
		{
			// The timestamp uses the invariant culture and a fixed underscore-separated pattern,
			// so the name does not depend on the machine's locale.
			return contentFileName + "-" + expectedTimestamp.ToString("yyyy_MM_dd_HH_mm_ss_fffZ", CultureInfo.InvariantCulture) + ".part";
		}

		public static ContentDownloadPart New(String targetFileName, UInt64 expectedSize, ContentDateTime expectedTimestamp)
		{
			return new ContentDownloadPart(targetFileName, expectedSize, expectedTimestamp);
		}

		private ContentDownloadPart(String targetFileName, UInt64 expectedSize, ContentDateTime expectedTimestamp)
		{
			this.TargetFileName = targetFileName;
			this.ExpectedSize = expectedSize;
			this.ExpectedTimestamp = expectedTimestamp;
		}

		public String TargetFileName
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_TargetFileName = value;
			}
			get
			{
				return m_TargetFileName;
			}
		}

		public String PartFileName
		{
			get
			{
				return GetPartFileName(this.TargetFileName, this.ExpectedTimestamp);
			}
		}

		public UInt64 ExpectedSize
		{
			private set
			{
				m_ExpectedSize = value;
			}
			get
			{
				return m_ExpectedSize;
			}
		}

		public ContentDateTime ExpectedTimestamp
		{
			private set
			{
				m_ExpectedTimestamp = value;
			}
			get
			{
				return m_ExpectedTimestamp;
			}
		}

		/// <summary>
		/// An existing target is deleted before the move, because File.Move fails when the
		/// destination exists. ExpectedSize is not checked here; the caller compares sizes first.
		/// </summary>
		public void Publish()
		{
			String targetFile = this.TargetFileName;
			if (File.Exists(targetFile))
			{
				File.Delete(targetFile);
			}

			File.Move(this.PartFileName, targetFile);
		}
	}
}
