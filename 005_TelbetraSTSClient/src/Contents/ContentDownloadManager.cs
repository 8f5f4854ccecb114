/*
 * Downloads one file over FTP into a ".part" file beside the target and forwards the stream
 * copier's progress and completion as events. Each attempt resumes from the part file's current
 * length. Failed attempts are retried with a fixed wait, switching between passive and active
 * mode. After the loop, the part file's size must equal the expected size before
 * ContentDownloadPart.Publish moves it onto the target name. The constructor's credentials are
 * sent with every request, and NumRetries and WaitRetryMS are read and clamped each time a
 * download task starts.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Threading.Tasks;
using System.Threading;

using Telbetra.Framework.Diagnostics;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.IO;

namespace Telbetra.STS.Client.Contents
{
	internal class ContentDownloadManager
	{
		public event EventHandler<DownloadProgressChangedEventArgs>	DownloadProgressChanged;
		public event EventHandler<DownloadCompletedEventArgs>		DownloadCompleted;

		private String m_UserName = String.Empty;
		private String m_Password = String.Empty;

        /// <summary>
        /// Read only inside the download task, and raised to at least 3. WaitRetryMS is clamped to
        /// 500..30000 ms in the same place.
        /// </summary>
        public Int32 NumRetries { set; get; } = 5;
        public Int32 WaitRetryMS { set; get; } = 3000;

        public ContentDownloadManager(String userName, String password)
		{
			this.UserName = userName;
			this.Password = password;
		}

		public String UserName
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_UserName = value;
			}
			get
			{
				return m_UserName;
			}
		}

		public String Password
		{
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				m_Password = value;
			}
			get
			{
				return m_Password;
			}
		}

       

        public Task DownloadAsync(Uri link, String targetFileName, UInt64 expectedFileSize, ContentDateTime expectedTimestamp)
		{
			return this.DownloadAsync(link, targetFileName, expectedFileSize, expectedTimestamp, CancellationToken.None);
		}

		/// <summary>
		/// Argument checks and target-directory creation run synchronously on the caller's thread,
		/// so these errors throw before any Task is returned.
		/// </summary>
		public Task DownloadAsync(Uri link, String targetFileName, UInt64 expectedFileSize, ContentDateTime expectedTimestamp, CancellationToken cancellationToken)
		{
			if (link == null)
			{
				throw new ArgumentNullException("link");
			}

			if (targetFileName == null)
			{
				throw new ArgumentNullException("targetFileName");
			}

			String targetDirectory = Path.GetDirectoryName(targetFileName);
			if (!Directory.Exists(targetDirectory))
			{
				Directory.CreateDirectory(targetDirectory);
			}

			// The token passed to Task.Run only prevents the start: a token that is already
			// cancelled yields a cancelled task without running the body.
			return Task.Run(async delegate()
            {
                // For example, NumRetries 1 becomes 3 attempts, and WaitRetryMS 100 becomes 500 ms
                // while 60000 becomes 30000.
                var maxRetries = NumRetries;
                if (maxRetries < 3)
                    maxRetries = 3;

                var retrySleepMS = WaitRetryMS;
                if (retrySleepMS < 500)
                    retrySleepMS = 500;
                else if (retrySleepMS > 30000)
                    retrySleepMS = 30000;


                // This counts consecutive failures. The progress handler resets it to 0 whenever
                // bytes arrive, so a download that keeps making progress between failures is not
                // capped by maxRetries.
                var actualRetries = 0;
                Int64 totalBytesCopied = 0;

                FileInfo info = null;
                ContentDownloadPart downloadPart = null;

                while (actualRetries < maxRetries)
                {
                    try
                    {
                        // A new part object is created per attempt. Its file name depends only on
                        // the target and the timestamp, so every attempt appends to the same part
                        // file.
                        downloadPart = ContentDownloadPart.New(targetFileName, expectedFileSize, expectedTimestamp);

                        FtpWebRequest webRequest = (FtpWebRequest)WebRequest.Create(link);
                        webRequest.Method = WebRequestMethods.Ftp.DownloadFile;
                        webRequest.Credentials = new NetworkCredential(this.UserName, this.Password);
                        webRequest.KeepAlive = false;
                        webRequest.ServicePoint.ConnectionLimit = 20;

                        webRequest.Proxy = null;

                        // The first attempt uses passive mode, and after that odd counts use
                        // active mode and even counts passive. Retry 1 is active, retry 2 passive,
                        // retry 3 active.
                        bool overridePassive = true;
                        if (actualRetries > 0)
                        {
                            var val = actualRetries % 2;
                            overridePassive = (val == 1) ? false : true;
                        }
                        webRequest.UsePassive = overridePassive;
                        if(overridePassive)
                            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", "DownloadAsync: using FTP Passive mode");
                        else
                            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", "DownloadAsync: using FTP active mode");

                        var partFileName = downloadPart.PartFileName;
                        info = new FileInfo(partFileName);
                        info.Refresh();
                        long contentOffset = 0;
                        // Resume: if 4096 bytes already sit in the part file, ContentOffset asks
                        // the server to start at byte 4096, and the new bytes are appended after
                        // them.
                        if (info.Exists)
                        {
                            contentOffset = info.Length;
                            webRequest.ContentOffset = contentOffset;
                        }

                        Telbetra.Framework.Diagnostics.Trace.Write("STSClient", "DownloadAsync: Starting webRequest : " + webRequest.RequestUri.ToString());

                        // The part file is opened exclusively before GetResponse, so a part file
                        // locked elsewhere fails the attempt before any request is sent.
                        using (FileStream fileStream = new FileStream(partFileName, FileMode.Append, FileAccess.Write, FileShare.None))
                        {
                            using (WebResponse webResponse = webRequest.GetResponse())
                            {
                                
                                System.Diagnostics.Stopwatch stopwatch = new System.Diagnostics.Stopwatch();
                                stopwatch.Start();

                                var netStream = webResponse.GetResponseStream();
                                // The file length is refreshed and the stream is positioned at its
                                // end. Append mode forbids writing before the end, so this keeps
                                // the stream at the end.
                                info.Refresh();
                                fileStream.Seek(info.Length, SeekOrigin.Begin);

                                StreamCopier copier = new StreamCopier();
                                copier.StreamCopyProgressChanged +=
                                    delegate (Object sender, StreamCopyProgressChangedEventArgs e)
                                    {
                                        actualRetries = 0;
                                        // The copier counts only this attempt's bytes, so the
                                        // offset is added. For example, offset 4096 plus 1024
                                        // copied against 10240 expected gives 5120 bytes and 50
                                        // percent.
                                        totalBytesCopied = e.TotalBytesCopied + contentOffset;

                                        Int32 contentProgressPercentage = (Int32)((totalBytesCopied * 100) / (long)expectedFileSize);
                                        if (DownloadProgressChanged != null)
                                        {
                                            DownloadProgressChanged(this, new DownloadProgressChangedEventArgs(contentProgressPercentage, (UInt64)totalBytesCopied, Path.GetFileName(targetFileName), link, stopwatch.Elapsed));
                                        }
                                    };

                                copier.StreamCopyCompleted +=
                                    delegate (Object sender, StreamCopyCompletedEventArgs e)
                                    {
                                        stopwatch.Stop();

                                        if (DownloadCompleted != null)
                                        {
                                            // Unlike the progress event, this reports
                                            // e.TotalBytesCopied without the resumed offset, so it
                                            // is only the bytes moved in the last attempt.
                                            DownloadCompleted(this, new DownloadCompletedEventArgs((UInt64)e.TotalBytesCopied, Path.GetFileName(targetFileName), link));
                                        }
                                    };

                                Telbetra.Framework.Diagnostics.Trace.Write("STSClient", "DownloadAsync: Starting Copy-Thread. Local file : " + targetFileName);

                                await copier.CopyToAsync(netStream, fileStream, cancellationToken);
                            }
                        }

                        // Setting the counter to its limit ends the loop after a successful copy.
                        actualRetries = maxRetries;
                    }
                    catch (TaskCanceledException ctex)
                    {
                        Telbetra.Framework.Diagnostics.Trace.Write("STSClient", ctex.ToString());
                        if (ctex.InnerException != null)
                        {
                            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", ctex.InnerException.ToString());
                        }
                        throw;
                    }
                    catch (Exception ex)
                    {                      
                        Telbetra.Framework.Diagnostics.Trace.Write("STSClient", ex.ToString());
                        Telbetra.Framework.Diagnostics.Trace.Write("STSClient", "DownloadAsync RetryNr " + actualRetries.ToString());

                        // With maxRetries 3, failures at counts 0 and 1 wait and retry, and a
                        // failure at count 2 rethrows, giving three attempts in all. Thread.Sleep
                        // blocks the pool thread and does not watch the token.
                        if (actualRetries + 1 >= maxRetries)
                        {
                            Telbetra.Framework.Diagnostics.Trace.Write("STSClient", targetFileName + " download failed (>MaxRetries)");
                            throw;
                        }

                        Thread.Sleep(retrySleepMS);
                        actualRetries++;
                    }
                }

                // A size mismatch throws ContentException and leaves the part file in place for a
                // later resume. For example, 10000 bytes against 10240 expected throws. A match
                // publishes the part file, replacing any existing target.
                if (info != null && downloadPart != null)
                {
                    info.Refresh();
                    UInt64 actualSize = (UInt64)info.Length;
                    if (actualSize != expectedFileSize)
                    {
                        throw new ContentException(String.Format(CultureInfo.InvariantCulture, "Downloaded file size ({0} bytes) does not match expected size ({1} bytes).", actualSize, expectedFileSize));
                    }

                    downloadPart.Publish();
                }
			}, cancellationToken);
		}
	}
}
