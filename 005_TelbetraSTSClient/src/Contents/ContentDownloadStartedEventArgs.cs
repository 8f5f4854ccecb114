/*
 * Event data announcing that a content download is starting. It holds the release info, which
 * rejects null, so ToString always has a value to format.
 */
using System;

using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents
{
	public class ContentDownloadStartedEventArgs : EventArgs
	{
		private ContentReleaseInfo m_Info;

		public ContentDownloadStartedEventArgs(ContentReleaseInfo info)
		{
			this.Info = info;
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

		public override String ToString()
		{
			return this.Info.ToString();
		}
	}
}
