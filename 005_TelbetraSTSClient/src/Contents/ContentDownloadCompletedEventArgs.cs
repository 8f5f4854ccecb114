/*
 * Event data for a finished content download: the total bytes received and the release info.
 */
using System;

using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents
{
	public class ContentDownloadCompletedEventArgs : EventArgs
	{
		private UInt64 m_TotalBytesReceived;
		private ContentReleaseInfo m_Info;

		public ContentDownloadCompletedEventArgs(UInt64 totalBytesReceived, ContentReleaseInfo info)
		{
			this.TotalBytesReceived = totalBytesReceived;
			this.Info = info;
		}

		public UInt64 TotalBytesReceived
		{
			private set
			{
				m_TotalBytesReceived = value;
			}
			get
			{
				return m_TotalBytesReceived;
			}
		}

		public ContentReleaseInfo Info
		{
			// A null Info is rejected here, so ToString can format Info without checking for null.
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

		public override String ToString()
		{
			return this.Info.ToString();
		}
	}
}
