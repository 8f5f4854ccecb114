/*
 * Lists the contents released for the application's root directory next to those already present
 * there, then downloads the ones still missing. On load, a background task queries an
 * ExternalDownloadManager for released and then local contents, adding each list row on the UI
 * thread through Invoke and filling m_DownloadContents. A released content that is also found
 * locally is removed from that dictionary, so it ends up holding only what still needs
 * downloading. The download button passes those values to a new manager, whose started, progress
 * and completed events drive the progress bar, status texts and Downloaded column.
 */
using Telbetra.STS.Client.ExternalDownload;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Telbetra.STS.Client.Download
{
    public partial class FormMain : Form
    {
        /// <summary>
        /// Holds the listing task started in FormMain_Load so the fault-only continuation can be
        /// attached to it.
        /// </summary>
        private Task m_Task;
        /// <summary>
        /// Keyed by content id and filled on the worker task; Dictionary.Add throws on a repeated
        /// id, which faults the task and lands in the continuation. The download click reads it
        /// only after the Download button is enabled.
        /// </summary>
        private Dictionary<Shared.Contents.ContentId, Telbetra.STS.Shared.Contents.ContentReleaseInfo> m_DownloadContents =
            new Dictionary<Shared.Contents.ContentId, Telbetra.STS.Shared.Contents.ContentReleaseInfo>();

        public FormMain()
        {
            // Besides process-wide exceptions, this handler is called directly by the listing
            // task's fault continuation, so both paths show errors the same way.
            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
            InitializeComponent();

            Icon = Client.Download.Properties.Resources.Download;
        }

        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            var exception = (System.Exception)e.ExceptionObject;
            // ToString gives the type, message and stack trace, not just the message.
            MessageBox.Show(exception.ToString());
        }

        private void FormMain_Load(object sender, System.EventArgs e)
        {
            // The same directory is shown in the read-only text box, and the download click reads
            // it back from there.
            var targetDirectory = Telbetra.Framework.ApplicationServices.Paths.GetDirectory(Telbetra.Framework.ApplicationServices.ApplicationDirectory.Root);
            m_TextBoxTargetDirectory.Text = targetDirectory;

            UseWaitCursor = true;

            // Fetching the release and local lists runs off the UI thread so the form stays
            // responsive; the buttons stay disabled until the final Invoke turns them on (after a
            // failure, the continuation below turns on Close).
            m_Task = Task.Run(() =>
            {
                var externalDownloadManager = new ExternalDownloadManager();
                var releasedContents = externalDownloadManager.GetReleasedContents(targetDirectory);
                foreach (var releasedContent in releasedContents)
                {
                    // The first file's name labels the row; a content with no files throws here
                    // and faults the whole listing.
                    var fileName = releasedContent.GetFiles()[0].Name;
                    var contentId = releasedContent.ContentId;
                    var status = releasedContent.Status;
                    // Invoke blocks until the row is added, so rows appear in release-list order;
                    // the lambda captures this iteration's locals, not shared variables.
                    Invoke(new MethodInvoker(() =>
                    {
                        var listViewItem = new ListViewItem(contentId.ToString());
                        listViewItem.Tag = releasedContent;
                        listViewItem.SubItems.Add(fileName);
                        listViewItem.SubItems.Add(releasedContent.TotalSize.ToString(true));
                        listViewItem.SubItems.Add(status.Value.ToString());
                        // The fifth sub-item is the Downloaded column, which later code addresses
                        // as SubItems[4].
                        listViewItem.SubItems.Add("no");
                        m_ListViewFiles.Items.Add(listViewItem);
                    }));
                    m_DownloadContents.Add(contentId, releasedContent);
                }

                var localContents = externalDownloadManager.GetLocalContents(targetDirectory);
                foreach (var localContent in localContents)
                {
                    var localContentInfo = localContent.Info;
                    var contentId = localContentInfo.ContentId;
                    // A local content with no matching release gets its own row marked "yes" but
                    // never enters the dictionary, so it is not downloaded.
                    if (!m_DownloadContents.ContainsKey(contentId))
                    {
                        var fileName = localContentInfo.GetFiles()[0].Name;
                        var status = localContentInfo.Status;
                        Invoke(new MethodInvoker(() =>
                        {
                            var listViewItem = new ListViewItem(contentId.ToString());
                            listViewItem.Tag = localContentInfo;
                            listViewItem.SubItems.Add(fileName);
                            listViewItem.SubItems.Add(localContentInfo.TotalSize.ToString(true));
                            listViewItem.SubItems.Add(status.Value.ToString());
                            listViewItem.SubItems.Add("yes");
                            m_ListViewFiles.Items.Add(listViewItem);
                        }));
                    }
                    else
                    {
                        Invoke(new MethodInvoker(() =>
                        {
                            foreach (ListViewItem listViewItem in m_ListViewFiles.Items)
                            {
                                // Tag holds either a release info or a local info; both are read
                                // here as ContentDetailsInfo to compare ids.
                                var contentInfo = (Shared.Contents.ContentDetailsInfo)listViewItem.Tag;
                                if (contentId == contentInfo.ContentId)
                                {
                                    listViewItem.SubItems[4].Text = "yes";
                                }
                            }
                        }));
                        // Removing the id means the later download skips it. For example, with
                        // releases A and B and local A, only B remains.
                        m_DownloadContents.Remove(contentId);
                    }
                }

                Invoke(new MethodInvoker(() =>
                {
                    // A count of zero means nothing was released or every release is already
                    // local, so Download stays disabled.
                    if (m_DownloadContents.Count == 0)
                    {
                        MessageBox.Show("Sorry, no updates available.");
                    }
                    else
                    {
                        m_ButtonDownload.Enabled = true;
                    }

                    m_ButtonClose.Enabled = true;

                    UseWaitCursor = false;
                }));

            });
            // A fault of the worker task reaches no unhandled-exception handler, so it is shown here the same way;
            // then Close is enabled and the wait cursor ends, as at the end of a listing.
            m_Task.ContinueWith(task =>
            {
                // The task's exception is an AggregateException; its first inner exception is the
                // one the worker threw.
                CurrentDomain_UnhandledException(this, new UnhandledExceptionEventArgs(task.Exception.InnerException, false));
                m_ButtonClose.Enabled = true;
                UseWaitCursor = false;
            }, System.Threading.CancellationToken.None, TaskContinuationOptions.OnlyOnFaulted, TaskScheduler.FromCurrentSynchronizationContext());
        }

        private void m_ButtonClose_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// The handler is async void, so an exception from ExecuteAsync surfaces on the UI context
        /// after the finally block re-enables Close. Download stays disabled either way, so each
        /// form instance runs at most one download.
        /// </summary>
        private async void m_ButtonDownload_Click(object sender, System.EventArgs e)
        {
            var targetDirectory = m_TextBoxTargetDirectory.Text;

            try
            {
                m_ButtonDownload.Enabled = false;
                m_ButtonClose.Enabled = false;

                var externalDownloadManager = new ExternalDownloadManager();

                // Each manager event handler updates controls only through Invoke, so it works
                // whichever thread raises the event.
                externalDownloadManager.ExecuteStarted += (eventSender, args) =>
                {
                    Invoke(new MethodInvoker(() =>
                    {
                        // Resets the style to Blocks because the progress handler switches to
                        // Marquee near the end of each content.
                        m_ProgressBarDownload.Style = ProgressBarStyle.Blocks;
                    }));
                };

                externalDownloadManager.ExecuteProgressChanged += (eventSender, args) =>
                {
                    // The label text is built before Invoke so that work stays off the UI thread.
                    var totalFileSize = args.Info.TotalSize.ToString(true);
                    var currentFileSize = new Shared.Contents.ContentSize(args.ContentBytesReceived).ToString(true, true);
                    var text = new StringBuilder("Downloading: ");
                    text.Append(args.Info.GetFiles()[0].Name);
                    text.Append(" [");
                    text.Append(currentFileSize);
                    text.Append("/");
                    text.Append(totalFileSize);
                    text.Append("]");

                    Invoke(new MethodInvoker(() =>
                    {
                        m_ProgressBarDownload.Value = args.ContentProgressPercentage;
                        m_TextBoxPercentage.Text = args.ContentProgressPercentage.ToString() + "%";
                        m_TextBoxFileDownload.Text = text.ToString();
                        // At 99 or above the bar turns to Marquee and the label reads
                        // "Decompressing". For example, 98 shows "98%" and a byte count, while 99
                        // clears the percentage.
                        if (args.ContentProgressPercentage >= 99)
                        {
                            m_ProgressBarDownload.Style = ProgressBarStyle.Marquee;
                            m_TextBoxPercentage.Text = string.Empty;
                            m_TextBoxFileDownload.Text = "Decompressing: " + args.Info.GetFiles()[0].Name;
                        }
                    }));
                };

                externalDownloadManager.ExecuteCompleted += (eventSender, args) =>
                {
                    var fileName = args.Info.GetFiles()[0].Name;
                    var contentId = args.Info.ContentId;
                    Invoke(new MethodInvoker(() =>
                    {
                        // Each completed content resets the bar and texts before the next one
                        // starts, and its row is marked "yes".
                        m_ProgressBarDownload.Value = 0;
                        m_TextBoxPercentage.Text = string.Empty;
                        m_TextBoxFileDownload.Text = string.Empty;
                        foreach (ListViewItem listViewItem in m_ListViewFiles.Items)
                        {
                            var contentInfo = (Shared.Contents.ContentDetailsInfo)listViewItem.Tag;
                            if (contentId == contentInfo.ContentId)
                            {
                                listViewItem.SubItems[4].Text = "yes";
                            }
                        }
                    }));
                };

                // Takes a snapshot of the values, so the dictionary is not enumerated while the
                // download runs.
                var downloadContents = new List<Shared.Contents.ContentReleaseInfo>(m_DownloadContents.Values);
                await externalDownloadManager.ExecuteAsync(targetDirectory, downloadContents.ToArray());

                // This is reached only if ExecuteAsync completes without throwing; otherwise the
                // bar stays visible.
                m_ProgressBarDownload.Visible = false;
            }
            finally
            {
                m_ButtonClose.Enabled = true;
            }
        }

        #region Dispose

        /// <summary>
        /// Disposes the designer component container when one exists, then lets the base Form
        /// release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Dispose

        #region InitializeComponent

        private IContainer components;
        private ListView m_ListViewFiles;
        private Button m_ButtonDownload;
        private TextBox m_TextBoxTargetDirectory;
        private Button m_ButtonClose;
        private ColumnHeader m_ColumnHeaderFileName;
        private ColumnHeader m_ColumnHeaderSize;
        private ColumnHeader m_ColumnHeaderContentId;
        private ProgressBar m_ProgressBarDownload;
        private TextBox m_TextBoxPercentage;
        private TextBox m_TextBoxFileDownload;
        private ColumnHeader m_ColumnHeaderStatus;
        private ColumnHeader m_ColumnHeaderDownloaded;

        /// <summary>
        /// The column order ContentId, Filename, Size, Status, Downloaded fixes the sub-item
        /// indices used above. Both buttons start disabled and are enabled only by the load and
        /// download code.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_ListViewFiles = new System.Windows.Forms.ListView();
            this.m_ColumnHeaderContentId = new System.Windows.Forms.ColumnHeader();
            this.m_ColumnHeaderFileName = new System.Windows.Forms.ColumnHeader();
            this.m_ColumnHeaderSize = new System.Windows.Forms.ColumnHeader();
            this.m_ColumnHeaderStatus = new System.Windows.Forms.ColumnHeader();
            this.m_ColumnHeaderDownloaded = new System.Windows.Forms.ColumnHeader();
            this.m_ButtonDownload = new System.Windows.Forms.Button();
            this.m_TextBoxTargetDirectory = new System.Windows.Forms.TextBox();
            this.m_ButtonClose = new System.Windows.Forms.Button();
            this.m_ProgressBarDownload = new System.Windows.Forms.ProgressBar();
            this.m_TextBoxPercentage = new System.Windows.Forms.TextBox();
            this.m_TextBoxFileDownload = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // m_ListViewFiles
            // 
            this.m_ListViewFiles.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ListViewFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.m_ColumnHeaderContentId,
            this.m_ColumnHeaderFileName,
            this.m_ColumnHeaderSize,
            this.m_ColumnHeaderStatus,
            this.m_ColumnHeaderDownloaded});
            this.m_ListViewFiles.FullRowSelect = true;
            this.m_ListViewFiles.GridLines = true;
            this.m_ListViewFiles.Location = new System.Drawing.Point(12, 38);
            this.m_ListViewFiles.Name = "m_ListViewFiles";
            this.m_ListViewFiles.Size = new System.Drawing.Size(886, 342);
            this.m_ListViewFiles.TabIndex = 0;
            this.m_ListViewFiles.UseCompatibleStateImageBehavior = false;
            this.m_ListViewFiles.View = System.Windows.Forms.View.Details;
            // 
            // m_ColumnHeaderContentId
            // 
            this.m_ColumnHeaderContentId.Text = "ContentId";
            this.m_ColumnHeaderContentId.Width = 240;
            // 
            // m_ColumnHeaderFileName
            // 
            this.m_ColumnHeaderFileName.Text = "Filename";
            this.m_ColumnHeaderFileName.Width = 220;
            // 
            // m_ColumnHeaderSize
            // 
            this.m_ColumnHeaderSize.Text = "Size";
            this.m_ColumnHeaderSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.m_ColumnHeaderSize.Width = 80;
            // 
            // m_ColumnHeaderStatus
            // 
            this.m_ColumnHeaderStatus.Text = "Status";
            this.m_ColumnHeaderStatus.Width = 160;
            // 
            // m_ColumnHeaderDownloaded
            // 
            this.m_ColumnHeaderDownloaded.Text = "Downloaded";
            this.m_ColumnHeaderDownloaded.Width = 80;
            // 
            // m_ButtonDownload
            // 
            this.m_ButtonDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonDownload.Enabled = false;
            this.m_ButtonDownload.Location = new System.Drawing.Point(708, 413);
            this.m_ButtonDownload.Name = "m_ButtonDownload";
            this.m_ButtonDownload.Size = new System.Drawing.Size(109, 23);
            this.m_ButtonDownload.TabIndex = 1;
            this.m_ButtonDownload.Text = "&Start download";
            this.m_ButtonDownload.UseVisualStyleBackColor = true;
            this.m_ButtonDownload.Click += new System.EventHandler(this.m_ButtonDownload_Click);
            // 
            // m_TextBoxTargetDirectory
            // 
            this.m_TextBoxTargetDirectory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_TextBoxTargetDirectory.Location = new System.Drawing.Point(12, 12);
            this.m_TextBoxTargetDirectory.Name = "m_TextBoxTargetDirectory";
            this.m_TextBoxTargetDirectory.ReadOnly = true;
            this.m_TextBoxTargetDirectory.Size = new System.Drawing.Size(886, 20);
            this.m_TextBoxTargetDirectory.TabIndex = 2;
            // 
            // m_ButtonClose
            // 
            this.m_ButtonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_ButtonClose.Enabled = false;
            this.m_ButtonClose.Location = new System.Drawing.Point(823, 413);
            this.m_ButtonClose.Name = "m_ButtonClose";
            this.m_ButtonClose.Size = new System.Drawing.Size(75, 23);
            this.m_ButtonClose.TabIndex = 3;
            this.m_ButtonClose.Text = "&Close";
            this.m_ButtonClose.UseVisualStyleBackColor = true;
            this.m_ButtonClose.Click += new System.EventHandler(this.m_ButtonClose_Click);
            // 
            // m_ProgressBarDownload
            // 
            this.m_ProgressBarDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_ProgressBarDownload.Location = new System.Drawing.Point(12, 413);
            this.m_ProgressBarDownload.Name = "m_ProgressBarDownload";
            this.m_ProgressBarDownload.Size = new System.Drawing.Size(397, 23);
            this.m_ProgressBarDownload.TabIndex = 4;
            // 
            // m_TextBoxPercentage
            // 
            this.m_TextBoxPercentage.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_TextBoxPercentage.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.m_TextBoxPercentage.Location = new System.Drawing.Point(415, 418);
            this.m_TextBoxPercentage.Name = "m_TextBoxPercentage";
            this.m_TextBoxPercentage.ReadOnly = true;
            this.m_TextBoxPercentage.Size = new System.Drawing.Size(54, 13);
            this.m_TextBoxPercentage.TabIndex = 5;
            // 
            // m_TextBoxFileDownload
            // 
            this.m_TextBoxFileDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.m_TextBoxFileDownload.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.m_TextBoxFileDownload.Location = new System.Drawing.Point(12, 390);
            this.m_TextBoxFileDownload.Name = "m_TextBoxFileDownload";
            this.m_TextBoxFileDownload.ReadOnly = true;
            this.m_TextBoxFileDownload.Size = new System.Drawing.Size(397, 13);
            this.m_TextBoxFileDownload.TabIndex = 6;
            // 
            // FormMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.m_ButtonClose;
            this.ClientSize = new System.Drawing.Size(910, 442);
            this.Controls.Add(this.m_TextBoxFileDownload);
            this.Controls.Add(this.m_TextBoxPercentage);
            this.Controls.Add(this.m_ProgressBarDownload);
            this.Controls.Add(this.m_ButtonClose);
            this.Controls.Add(this.m_TextBoxTargetDirectory);
            this.Controls.Add(this.m_ButtonDownload);
            this.Controls.Add(this.m_ListViewFiles);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormMain";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Text = "Telbetra-Download";
            this.Load += new System.EventHandler(this.FormMain_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion InitializeComponent
    }
}
