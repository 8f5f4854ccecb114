using System;
using System.ComponentModel;
using System.Net;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Event argument for a download progress event.
	/// </summary>
	internal class DownloadProgressChangedEventArgs : ProgressChangedEventArgs {
		private Uri m_Link;
		private string m_FileName = string.Empty;
		private TimeSpan m_Elapsed;

		/// <summary>
		/// Initializes a new instance of the <see cref="DownloadProgressChangedEventArgs"/> class.
		/// </summary>
		/// <param name="progressPercentage">Progress percentage.</param>
		/// <param name="totalBytesReceived">Total bytes received by the client.</param>
		/// <param name="fileName">Downloaded file name.</param>
		/// <param name="link">The link from where the file has been downloaded.</param>
		/// <param name="elapsed">The amount of time elapsed downloading the file.</param>
		public DownloadProgressChangedEventArgs(int progressPercentage, ulong totalBytesReceived, string fileName, Uri link, TimeSpan elapsed)
			: base(progressPercentage, totalBytesReceived) {
			FileName = fileName;
			Link = link;
			Elapsed = elapsed;
		}

		/// <summary>
		/// Gets the total bytes.
		/// </summary>
		/// <value>The total bytes.</value>
		public ulong TotalBytesReceived {
			get {
				return (ulong) UserState;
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
		/// Gets the elapsed.
		/// </summary>
		/// <value>The elapsed.</value>
		public TimeSpan Elapsed {
			get {
				return m_Elapsed;
			}
			private set {
				m_Elapsed = value;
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
