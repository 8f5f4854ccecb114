/*
 * Shows one row for a single content import and runs that import in the background. The
 * constructor fills the labels and looks up the schema endpoint for the content's schema. It
 * listens there for the completion event with its own ContentId, then starts the import through a
 * continuation that reports to the thread that created the row. The cancel button signals the
 * token source and raises ContentImportCancelled. ContentImportCompleted passes on whatever
 * arguments the endpoint delivered.
 */
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Telbetra.Contents.Tasks
{
    internal class TaskPanelImport : UserControl
    {
        #region Private Fields
        ContentReleaseInfo m_ContentReleaseInfo;
        IClientSchemaEndpoint m_SchemaEndpoint;
        CancellationTokenSource m_CancellationTokenSource = new CancellationTokenSource();
        Task m_Task;
        /// <summary>
        /// Set by the endpoint's completion event for this ContentId and passed on with
        /// ContentImportCompleted; it stays null if no matching event arrived before the posted
        /// call runs.
        /// </summary>
        ContentImportCompletedEventArgs m_ContentImportCompletedEventArgs;
        #endregion

        #region Public Events
        public event EventHandler<ContentImportCompletedEventArgs> ContentImportCompleted;
        public event EventHandler<EventArgs> ContentImportCancelled;
        #endregion
        #region Ctor

        public TaskPanelImport(ContentReleaseInfo contentReleaseInfo, ContentTag tag, Action<Task> continuation, Telbetra.STS.Client.ExternalDownload.ClientSchemaEndpointImport schemaEndpointImport)
        {
            InitializeComponent();

            m_ButtonCancel.Text = ResourceManager.Default.GetString("KC_TASK_PANEL_CANCEL");

            // Set first, so a null release info throws ArgumentNullException before any label
            // reads it.
            ContentReleaseInfo = contentReleaseInfo;

            m_LabelStatus.Text = contentReleaseInfo.Status.Value.ToString();
            m_LabelSize.Text = contentReleaseInfo.TotalSize.ToString(true);
            // The row is labelled by the first file, so a release info with no files throws here.
            m_LabelContentName.Text = contentReleaseInfo.GetFiles()[0].Name;
            m_LabelAction.Text = ResourceManager.Default.GetString("KC_TASK_PANEL_ACTION_IMPORT");

            SchemaId schemaId = contentReleaseInfo.SchemaId;

            SchemaEndpoint = ClientSchemaHost.Instance.GetEndpoint(schemaId);
            // The handler below keeps only events whose ContentId matches this row.
            SchemaEndpoint.ContentImportCompleted += SchemaEndpoint_ContentImportCompleted;

            m_ProgressBar.Style = ProgressBarStyle.Marquee;

            m_LabelSchemaName.Text = SchemaEndpoint.Name;

            m_ButtonCancel.Enabled = true;

            // A fault is reported and completion is raised without running the continuation. A
            // success runs the continuation with null, then raises completion. A cancelled task, or
            // one that finishes after the cancel button was clicked, raises nothing here, since the
            // cancel button has already raised ContentImportCancelled. Completion is raised on the thread that made the panel once it
            // is free, so the task window has subscribed even when the import ended before.
            SynchronizationContext context = SynchronizationContext.Current;
            // The context is null when the panel is made on a thread without a synchronization
            // context, and Post would then throw inside the continuation, so panels must be made
            // on the UI thread.
            Action<Task> contImportCompleted = (task) =>
            {
                if(task.IsFaulted)
                {
                    ApplicationProxy.Current.HandleException(task.Exception.Flatten());

                    context.Post(state => ContentImportCompleted?.Invoke(this, m_ContentImportCompletedEventArgs), null);
                }
                else if(task.IsCompleted && task.IsCanceled == false && m_CancellationTokenSource.IsCancellationRequested == false)
                {
                    try
                    {
                        continuation(null);
                    }
                    catch(Exception ex)
                    {
                        ApplicationProxy.Current.HandleException(ex);
                    }
                    
                    context.Post(state => ContentImportCompleted?.Invoke(this, m_ContentImportCompletedEventArgs), null);
                }
            };

            // ContinueWhenAny over a single task just runs contImportCompleted once the import
            // task ends in any state, and m_Task holds that continuation. The token only keeps the
            // import from starting if it is cancelled beforehand; the import call itself receives
            // no token.
            m_Task = Task.Factory.ContinueWhenAny(
                new[] 
                { 
                    Task.Run(() =>
                    {
                        try
                        {
                            // The import endpoint gives the directory for this ContentId, and the
                            // schema endpoint imports from there.
                            string directory = schemaEndpointImport.GetDirectory(contentReleaseInfo.ContentId);

                            SchemaEndpoint.ImportContentFromDirectory(directory);
                        }
                        catch(TaskCanceledException)
                        {
                            // Rethrown, so the task does not count as completed. Any other
                            // exception is reported below and the task then completes normally, so
                            // the continuation still runs it and raises completion.
                            throw;
                        }
                        catch(Exception ex)
                        {
                            ApplicationProxy.Current.HandleException(ex);
                        }
                    }, m_CancellationTokenSource.Token) 
                },
                contImportCompleted
            );
        }

        #endregion
        #region Properties

        ContentReleaseInfo ContentReleaseInfo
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

        /// <summary>
        /// Cancelling through this property does not raise ContentImportCancelled; only the button
        /// does.
        /// </summary>
        public CancellationTokenSource CancellationTokenSource
        {
            get
            {
                return m_CancellationTokenSource;
            }
        }

        IClientSchemaEndpoint SchemaEndpoint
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
        #endregion
        #region Event Handlers

        /// <summary>
        /// Only stores the arguments; the completion posted later reads them.
        /// </summary>
        void SchemaEndpoint_ContentImportCompleted(object sender, ContentImportCompletedEventArgs e)
        {
            if (ContentReleaseInfo.ContentId == e.Info.ContentId)
            {
                m_ContentImportCompletedEventArgs = e;
            }
        }

        /// <summary>
        /// Disabling the button prevents a second click. ContentImportCancelled is raised
        /// synchronously here, and from then on the continuation raises no completion for this row.
        /// </summary>
        private void m_ButtonCancel_Click(object sender, EventArgs e)
        {
            m_CancellationTokenSource.Cancel();

            m_ButtonCancel.Enabled = false;

            if (ContentImportCancelled != null)
            {
                ContentImportCancelled(this, EventArgs.Empty);
            }
        }

        #endregion
        #region Win32

        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// The constructor later replaces the placeholder texts, the cancel button's text and
        /// enabled state, and the progress bar style, so changes to those belong there.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_LabelSchemaName = new System.Windows.Forms.Label();
            this.m_LabelStatus = new System.Windows.Forms.Label();
            this.m_ButtonCancel = new System.Windows.Forms.Button();
            this.m_ProgressBar = new System.Windows.Forms.ProgressBar();
            this.m_LabelSize = new System.Windows.Forms.Label();
            this.m_LabelContentName = new System.Windows.Forms.Label();
            this.m_LabelAction = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // m_LabelSchemaName
            // 
            this.m_LabelSchemaName.Location = new System.Drawing.Point(3, 8);
            this.m_LabelSchemaName.Name = "m_LabelSchemaName";
            this.m_LabelSchemaName.Size = new System.Drawing.Size(195, 13);
            this.m_LabelSchemaName.TabIndex = 0;
            this.m_LabelSchemaName.Text = "<SchemaName>";
            // 
            // m_LabelStatus
            // 
            this.m_LabelStatus.Location = new System.Drawing.Point(3, 30);
            this.m_LabelStatus.Name = "m_LabelStatus";
            this.m_LabelStatus.Size = new System.Drawing.Size(195, 13);
            this.m_LabelStatus.TabIndex = 1;
            this.m_LabelStatus.Text = "<Status>";
            // 
            // m_ButtonCancel
            // 
            this.m_ButtonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonCancel.Enabled = false;
            this.m_ButtonCancel.Location = new System.Drawing.Point(568, 3);
            this.m_ButtonCancel.Name = "m_ButtonCancel";
            this.m_ButtonCancel.Size = new System.Drawing.Size(107, 23);
            this.m_ButtonCancel.TabIndex = 2;
            this.m_ButtonCancel.Text = "&Abbrechen";
            this.m_ButtonCancel.UseVisualStyleBackColor = true;
            this.m_ButtonCancel.Click += new System.EventHandler(this.m_ButtonCancel_Click);
            // 
            // m_ProgressBar
            // 
            this.m_ProgressBar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ProgressBar.Location = new System.Drawing.Point(302, 7);
            this.m_ProgressBar.Name = "m_ProgressBar";
            this.m_ProgressBar.Size = new System.Drawing.Size(256, 15);
            this.m_ProgressBar.TabIndex = 3;
            // 
            // m_LabelSize
            // 
            this.m_LabelSize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_LabelSize.Location = new System.Drawing.Point(213, 8);
            this.m_LabelSize.Name = "m_LabelSize";
            this.m_LabelSize.Size = new System.Drawing.Size(80, 13);
            this.m_LabelSize.TabIndex = 4;
            this.m_LabelSize.Text = "<Size>";
            // 
            // m_LabelContentName
            // 
            this.m_LabelContentName.Location = new System.Drawing.Point(3, 52);
            this.m_LabelContentName.Name = "m_LabelContentName";
            this.m_LabelContentName.Size = new System.Drawing.Size(367, 13);
            this.m_LabelContentName.TabIndex = 5;
            this.m_LabelContentName.Text = "<Name>";
            // 
            // m_LabelAction
            // 
            this.m_LabelAction.AutoSize = true;
            this.m_LabelAction.Location = new System.Drawing.Point(299, 30);
            this.m_LabelAction.Name = "m_LabelAction";
            this.m_LabelAction.Size = new System.Drawing.Size(83, 13);
            this.m_LabelAction.TabIndex = 6;
            this.m_LabelAction.Text = "Herunterladen...";
            // 
            // TaskPanelImport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_LabelAction);
            this.Controls.Add(this.m_LabelContentName);
            this.Controls.Add(this.m_LabelSize);
            this.Controls.Add(this.m_ProgressBar);
            this.Controls.Add(this.m_ButtonCancel);
            this.Controls.Add(this.m_LabelStatus);
            this.Controls.Add(this.m_LabelSchemaName);
            this.Name = "TaskPanelImport";
            this.Size = new System.Drawing.Size(681, 82);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label m_LabelSchemaName;
        private System.Windows.Forms.Label m_LabelStatus;
        private System.Windows.Forms.Button m_ButtonCancel;
        private System.Windows.Forms.ProgressBar m_ProgressBar;
        private System.Windows.Forms.Label m_LabelSize;
        private System.Windows.Forms.Label m_LabelContentName;
        private System.Windows.Forms.Label m_LabelAction;
        #endregion
    }
}
