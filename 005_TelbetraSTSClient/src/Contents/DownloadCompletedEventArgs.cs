using System;
using System.Net.NetworkInformation;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Event argument for a completed download event.
	/// </summary>
	public class DownloadCompletedEventArgs : EventArgs {
		private ulong m_TotalBytesReceived;
		private Uri m_Link;
		private string m_FileName = string.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="DownloadCompletedEventArgs"/> class.
		/// </summary>
		/// <param name="totalBytesReceived">Total bytes received by the client.</param>
		/// <param name="fileName">Downloaded file name.</param>
		/// <param name="link">The link from where the file has been downloaded.</param>
		public DownloadCompletedEventArgs(ulong totalBytesReceived, string fileName, Uri link) {
			TotalBytesReceived = totalBytesReceived;
			FileName = fileName;
			Link = link;
		}

		/// <summary>
		/// Gets the total bytes.
		/// </summary>
		/// <value>The total bytes.</value>
		public ulong TotalBytesReceived {
			get {
				return m_TotalBytesReceived;
			}
			private set {
				m_TotalBytesReceived = value;
			}
		}

		/// <summary>
		/// Gets the name of the file.
		/// </summary>
		/// <value>The name of the file.</value>
		public string FileName {
			get { return m_FileName; }
			private set {
				if (value == null) {
					throw new ArgumentNullException("value");
				}
				m_FileName = value;
			}
		}

		/// <summary>
		/// Gets the link.
		/// </summary>
		/// <value>The link.</value>
		public Uri Link {
			get { return m_Link; }
			private set {
				if (value == null) {
					throw new ArgumentNullException("value");
				}
				m_Link = value;
			}
		}

		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString() {
			return FileName;
		}
	}
}
