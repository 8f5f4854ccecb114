/*
 * A panel that runs one content download and shows its progress. The constructor finds the schema
 * endpoint for the release and subscribes to its progress and completion events. It then starts a
 * background task that takes the content's write lock and downloads with this panel's cancellation
 * token. Endpoint events for other contents are ignored; matching ones update the controls through
 * Invoke. The completion handler also stores its args for the panel's own ContentDownloadCompleted
 * event. The cancel button cancels the token and raises ContentDownloadCancelled, and Dispose
 * unsubscribes from the endpoint.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Windows;
using Telbetra.Framework.UI;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.Contents.Tasks
{
	[System.Reflection.Obfuscation(ApplyToMembers = true, Exclude = true, StripAfterObfuscation = true)]
	internal class TaskPanelDownload : UserControl
	{
		private System.ComponentModel.IContainer components;

		private global::System.Windows.Forms.Label m_LabelSchemaName;

		private global::System.Windows.Forms.Label m_LabelStatus;

		private global::System.Windows.Forms.Button m_ButtonCancel;

		private global::System.Windows.Forms.ProgressBar m_ProgressBar;

		private global::System.Windows.Forms.Label m_LabelSize;

		private global::System.Windows.Forms.Label m_LabelContentName;

		private global::System.Windows.Forms.Label m_LabelAction;

		private global::System.Windows.Forms.Label m_LablePercentage;

		private global::System.Windows.Forms.Label m_LabelReceived;

		/// <summary>
		/// Shared by the download task and the cancel button, and exposed so owners can cancel too.
		/// </summary>
		private CancellationTokenSource m_CancellationTokenSource = new CancellationTokenSource();		
        private ContentReleaseInfo m_ContentReleaseInfo;
		private IClientSchemaEndpoint m_SchemaEndpoint;

        private Task m_Task;

	    public event EventHandler<ContentDownloadCompletedEventArgs> ContentDownloadCompleted;
        public event EventHandler<EventArgs> ContentDownloadCancelled;

        /// <summary>
        /// Written from the endpoint's event thread and read when completion is posted to the UI
        /// thread.
        /// </summary>
        private ContentDownloadCompletedEventArgs m_ContentDownloadCompletedEventArgs;

		/// <summary>
		/// Must be created on a thread with a current SynchronizationContext, since completion is
		/// posted through it.
		/// </summary>
		public TaskPanelDownload(ContentReleaseInfo contentReleaseInfo, ContentTag tag, Action<Task> continuation)
		{
			InitializeComponent();
			m_ButtonCancel.Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("KC_TASK_PANEL_CANCEL");
			ContentReleaseInfo = contentReleaseInfo;
			m_LabelStatus.Text = contentReleaseInfo.Status.Value.ToString();
			m_LabelSize.Text = contentReleaseInfo.TotalSize.ToString(true);
			m_LabelAction.Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("KC_TASK_PANEL_ACTION_DOWNLOAD");
			SchemaId schemaId = contentReleaseInfo.SchemaId;
			SchemaEndpoint = ClientSchemaHost.Instance.GetEndpoint(schemaId);
			SchemaEndpoint.ContentDownloadProgressChanged += SchemaEndpoint_ContentDownloadProgressChanged;
			SchemaEndpoint.ContentDownloadCompleted += SchemaEndpoint_ContentDownloadCompleted;
			m_LabelSchemaName.Text = SchemaEndpoint.Name;
			// The designer creates the button disabled; it is enabled only once the download is
			// set up.
			m_ButtonCancel.Enabled = true;

            // On a fault, ContentDownloadCompleted still fires, with the args last stored for this
            // content; they stay null if no matching completion event arrived. A cancelled task
            // raises nothing here; cancellation is reported only from the cancel button. Completion
            // is raised on the thread that made the panel once it is free, so the task window has
            // subscribed even when the download ended before.
            SynchronizationContext context = SynchronizationContext.Current;
            Action<Task> contDownloadCompleted = (Task task) =>
            {
                if (task.IsFaulted)
                {
                    // The AggregateException is flattened before handling, and then completion is
                    // still posted.
                    ApplicationProxy.Current.HandleException(task.Exception.Flatten());
                    context.Post(state => ContentDownloadCompleted?.Invoke(this, m_ContentDownloadCompletedEventArgs), null);
				}
                else if (task.IsCompleted && !task.IsCanceled)
				{
                    if (continuation != null)
                    {
                        // The continuation runs on its own thread, and Join makes the task thread
                        // wait. So ContentDownloadCompleted is posted only after the continuation
                        // ends. The continuation receives null, not the finished task.
                        var thread = new Thread(() => continuation(null));
                        thread.Start();
                        thread.Join();
                    }

                    context.Post(state => ContentDownloadCompleted?.Invoke(this, m_ContentDownloadCompletedEventArgs), null);
				}
			};

            // ContinueWhenAny over a single task runs contDownloadCompleted once, whatever state that
            // task ends in.
            m_Task = Task.Factory.ContinueWhenAny(
                new Task[] { Task.Run(async () =>
                {
				    // The write lock is held for the whole download. It is released when the using
				    // block ends, whether the download succeeds, faults or is cancelled.
				    using (var contentLock = new Telbetra.STS.Client.Contents.Locking.ContentReaderWriterLock(schemaId, ContentReleaseInfo.ContentId))
				    {
					    contentLock.EnterWriteLock();
                        await SchemaEndpoint.DownloadContentAsync(contentReleaseInfo, tag, m_CancellationTokenSource.Token);
				    }
                }) }, contDownloadCompleted);

		}

		private ContentReleaseInfo ContentReleaseInfo
		{
			get
			{
				return m_ContentReleaseInfo;
			}
			set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				m_ContentReleaseInfo = value;
			}
		}

		public CancellationTokenSource CancellationTokenSource
		{
			get { return m_CancellationTokenSource; }
		}

		/// <summary>
		/// Unlike ContentReleaseInfo this setter accepts null, so Dispose checks for it before
		/// unsubscribing.
		/// </summary>
		private IClientSchemaEndpoint SchemaEndpoint
		{
			get
			{
				return m_SchemaEndpoint;
			}
			set
			{
				m_SchemaEndpoint = value;
			}
		}

		/// <summary>
		/// Runs on the endpoint's thread. Invoke blocks until the controls are reset, and only then
		/// are the args stored.
		/// </summary>
		private void SchemaEndpoint_ContentDownloadCompleted(object sender, ContentDownloadCompletedEventArgs e)
		{
			if (ContentReleaseInfo.ContentId == e.Info.ContentId)
			{
                m_ProgressBar.Invoke(new MethodInvoker(() =>
				    {
					    m_LabelContentName.Text = e.Info.ContentId.ToString();
					    m_ProgressBar.Value = 0;
					    m_LablePercentage.Text = string.Empty;
					    m_LabelReceived.Text = string.Empty;
				    }));

                m_ContentDownloadCompletedEventArgs = e;
			}
		}

		/// <summary>
		/// The file name without its extension is used as the file id. For example, "data.cab"
		/// looks up "data"; the file's name is shown if found, otherwise "data". At 100% the bar
		/// switches to marquee and the action label changes to decompressing.
		/// </summary>
		private void SchemaEndpoint_ContentDownloadProgressChanged(object sender, ContentDownloadProgressChangedEventArgs e)
		{
			if (ContentReleaseInfo.ContentId == e.Info.ContentId)
			{
				m_ProgressBar.Invoke(new MethodInvoker(() =>
					{
						string currentFilePath = Path.GetFileNameWithoutExtension(e.FileName);
						Telbetra.STS.Shared.Contents.ContentFile currentContentFile = null;
						if (e.Info.TryGetFile(new Telbetra.STS.Shared.Contents.ContentFileId(currentFilePath), out currentContentFile))
						{
							m_LabelContentName.Text = currentContentFile.Name;
						}
						else
						{
							m_LabelContentName.Text = currentFilePath;
						}

						// The bar keeps its default range of 0 to 100, matching the percentage.
						m_ProgressBar.Value = e.ContentProgressPercentage;
						m_LablePercentage.Text = e.ContentProgressPercentage.ToString() + "%";
						m_LabelReceived.Text = new ContentSize(e.ContentBytesReceived).ToString(true);

						if (e.ContentProgressPercentage == 100)
						{
							m_LablePercentage.Text = string.Empty;
							m_LabelReceived.Text = string.Empty;
							m_ProgressBar.Style = ProgressBarStyle.Marquee;
							m_LabelAction.Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("KC_TASK_PANEL_ACTION_DECOMPRESS");
						}
					}));
			}
		}

		/// <summary>
		/// The button disables itself, so the token is cancelled and the event raised at most once
		/// per click. The event is raised synchronously on the UI thread.
		/// </summary>
		private void m_ButtonCancel_Click(object sender, EventArgs e)
		{
			m_CancellationTokenSource.Cancel();
			m_ButtonCancel.Enabled = false;

            if (ContentDownloadCancelled != null)
            {
                ContentDownloadCancelled(this, EventArgs.Empty);
            }
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();

                if (m_Task != null)
                {
                    m_Task.Dispose();
                }
			}
			// Unsubscribing keeps the endpoint from calling Invoke on controls of a disposed
			// panel.
			if (disposing && SchemaEndpoint != null)
			{
				SchemaEndpoint.ContentDownloadProgressChanged -= SchemaEndpoint_ContentDownloadProgressChanged;
				SchemaEndpoint.ContentDownloadCompleted -= SchemaEndpoint_ContentDownloadCompleted;
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
            this.m_LabelSchemaName = new global::System.Windows.Forms.Label();
            this.m_LabelStatus = new global::System.Windows.Forms.Label();
            this.m_ButtonCancel = new global::System.Windows.Forms.Button();
            this.m_ProgressBar = new global::System.Windows.Forms.ProgressBar();
            this.m_LabelSize = new global::System.Windows.Forms.Label();
            this.m_LabelContentName = new global::System.Windows.Forms.Label();
            this.m_LabelAction = new global::System.Windows.Forms.Label();
            this.m_LablePercentage = new global::System.Windows.Forms.Label();
            this.m_LabelReceived = new global::System.Windows.Forms.Label();
            base.SuspendLayout();
            this.m_LabelSchemaName.Location = new global::System.Drawing.Point(3, 8);
            this.m_LabelSchemaName.Name = "m_LabelSchemaName";
            this.m_LabelSchemaName.Size = new global::System.Drawing.Size(195, 13);
            this.m_LabelSchemaName.TabIndex = 0;
            this.m_LabelSchemaName.Text = "<SchemaName>";
            this.m_LabelStatus.Location = new global::System.Drawing.Point(3, 30);
            this.m_LabelStatus.Name = "m_LabelStatus";
            this.m_LabelStatus.Size = new global::System.Drawing.Size(195, 13);
            this.m_LabelStatus.TabIndex = 1;
            this.m_LabelStatus.Text = "<Status>";
            this.m_ButtonCancel.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            this.m_ButtonCancel.Enabled = false;
            this.m_ButtonCancel.Location = new global::System.Drawing.Point(568, 3);
            this.m_ButtonCancel.Name = "m_ButtonCancel";
            this.m_ButtonCancel.Size = new global::System.Drawing.Size(107, 23);
            this.m_ButtonCancel.TabIndex = 2;
            this.m_ButtonCancel.Text = "&Abbrechen";
            this.m_ButtonCancel.UseVisualStyleBackColor = true;
            this.m_ButtonCancel.Click += new global::System.EventHandler(this.m_ButtonCancel_Click);
            this.m_ProgressBar.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            this.m_ProgressBar.Location = new global::System.Drawing.Point(302, 7);
            this.m_ProgressBar.Name = "m_ProgressBar";
            this.m_ProgressBar.Size = new global::System.Drawing.Size(256, 15);
            this.m_ProgressBar.TabIndex = 3;
            this.m_LabelSize.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            this.m_LabelSize.Location = new global::System.Drawing.Point(213, 8);
            this.m_LabelSize.Name = "m_LabelSize";
            this.m_LabelSize.Size = new global::System.Drawing.Size(80, 13);
            this.m_LabelSize.TabIndex = 4;
            this.m_LabelSize.Text = "<Size>";
            this.m_LabelContentName.Location = new global::System.Drawing.Point(3, 52);
            this.m_LabelContentName.Name = "m_LabelContentName";
            this.m_LabelContentName.Size = new global::System.Drawing.Size(290, 13);
            this.m_LabelContentName.TabIndex = 5;
            this.m_LabelContentName.Text = "<Name>";
            this.m_LabelAction.AutoSize = true;
            this.m_LabelAction.Location = new global::System.Drawing.Point(299, 30);
            this.m_LabelAction.Name = "m_LabelAction";
            this.m_LabelAction.Size = new global::System.Drawing.Size(83, 13);
            this.m_LabelAction.TabIndex = 6;
            this.m_LabelAction.Text = "Herunterladen...";
            this.m_LablePercentage.Location = new global::System.Drawing.Point(301, 52);
            this.m_LablePercentage.Name = "m_LablePercentage";
            this.m_LablePercentage.Size = new global::System.Drawing.Size(60, 13);
            this.m_LablePercentage.TabIndex = 7;
            this.m_LablePercentage.Text = "0%";
            this.m_LabelReceived.Location = new global::System.Drawing.Point(381, 51);
            this.m_LabelReceived.Name = "m_LabelReceived";
            this.m_LabelReceived.Size = new global::System.Drawing.Size(177, 14);
            this.m_LabelReceived.TabIndex = 8;
            this.m_LabelReceived.Text = "0 Bytes";
            this.m_LabelReceived.TextAlign = global::System.Drawing.ContentAlignment.TopRight;
            base.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            base.Controls.Add(this.m_LabelReceived);
            base.Controls.Add(this.m_LablePercentage);
            base.Controls.Add(this.m_LabelAction);
            base.Controls.Add(this.m_LabelContentName);
            base.Controls.Add(this.m_LabelSize);
            base.Controls.Add(this.m_ProgressBar);
            base.Controls.Add(this.m_ButtonCancel);
            base.Controls.Add(this.m_LabelStatus);
            base.Controls.Add(this.m_LabelSchemaName);
            base.Name = "TaskPanelDownload";
            base.Size = new global::System.Drawing.Size(681, 82);
            base.ResumeLayout(false);
            base.PerformLayout();
        }
	}
}
