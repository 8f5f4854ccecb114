/*
 * Hosts one row per running download or import panel and keeps the window alive while any row
 * remains. Panels raise completed or cancelled events, and the handlers marshal onto the UI thread
 * to remove the row. When the last row goes, the form and its tray icon are hidden and
 * CheckForClose runs. Closing with rows left only hides the window, so the tray icon appears. Once
 * the application cancellation token is cancelled, a close is refused until CheckForClose finds no
 * rows, sets m_AllowRealClose and closes for real.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Diagnostics;
using System.Threading;
using Telbetra.Framework.Ipc;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Client.ExternalDownload;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.Contents.Tasks
{
    internal partial class TaskDialog : Form
    {
        /// <summary>
        /// Tray icon shown while the form is hidden but panels are still running; hidden again when
        /// the last panel finishes.
        /// </summary>
        TaskNotifyIcon m_NotifyIcon;
        /// <summary>
        /// Application-wide cancellation source handed to MasterProcessLink; once its token is
        /// cancelled, closing switches from hiding the window to shutting it down.
        /// </summary>
        CancellationTokenSource m_ApplicationCancellation;
        /// <summary>
        /// Set only by CheckForClose, immediately before Close, so that OnFormClosing lets that one
        /// close through during termination.
        /// </summary>
        bool m_AllowRealClose;

        TaskNotifyIcon NotifyIcon
        {
            get { return m_NotifyIcon; }
        }

        public TaskDialog()
        {
            m_NotifyIcon = new TaskNotifyIcon();

            m_ApplicationCancellation = new CancellationTokenSource();

            InitializeComponent();

            Text = ResourceManager.Default.GetString("KC_TASK_DIALOG_TEXT");

            MasterProcessLink.Instance.AddCancellationToken(ref m_ApplicationCancellation);
        }

        public void Download(ContentReleaseInfo contentReleaseInfo, ContentTag tag, Action<System.Threading.Tasks.Task> continuation)
        {
            var panel = new TaskPanelDownload(contentReleaseInfo, tag, continuation);
            // Each panel is placed in column 0 at the current RowCount, below the existing rows.
            m_TableLayoutPanel.Controls.Add(panel, 0, m_TableLayoutPanel.RowCount);

            panel.ContentDownloadCompleted += new EventHandler<ContentDownloadCompletedEventArgs>(panel_ContentDownloadCompleted);
            panel.ContentDownloadCancelled += new EventHandler<EventArgs>(TaskCancelledCallback);
        }

        public void Import(ContentReleaseInfo contentReleaseInfo, ContentTag tag, Action<System.Threading.Tasks.Task> continuation, ClientSchemaEndpointImport schemaEndpointImport)
        {
            var panel = new TaskPanelImport(contentReleaseInfo, tag, continuation, schemaEndpointImport);
            m_TableLayoutPanel.Controls.Add(panel, 0, m_TableLayoutPanel.RowCount);

            panel.ContentImportCompleted += new EventHandler<ContentImportCompletedEventArgs>(panel_ContentImportCompleted);
            panel.ContentImportCancelled += new EventHandler<EventArgs>(TaskCancelledCallback);
        }

        public CancellationTokenSource[] GetCancellationTokenSources()
        {
            List<CancellationTokenSource> sources = new List<CancellationTokenSource>();
            // Rows are download or import panels; each has its own token source.
            foreach (Control panel in m_TableLayoutPanel.Controls)
            {
                // Any row that is not a download panel is cast to TaskPanelImport, so only these
                // two panel types may be added to the table, or this cast throws.
                sources.Add(panel is TaskPanelDownload ? ((TaskPanelDownload)panel).CancellationTokenSource : ((TaskPanelImport)panel).CancellationTokenSource);
            }
            return sources.ToArray();
        }

        private void panel_ContentDownloadCompleted(object sender, ContentDownloadCompletedEventArgs e)
        {
            TaskPanelDownload panel = (TaskPanelDownload)sender;
            // Panels may raise this event off the UI thread; Invoke runs the removal on the form's
            // thread and blocks the caller until it is done.
            Invoke((MethodInvoker)(() =>
            {
                m_TableLayoutPanel.Controls.Remove(panel);

                // Only the last finished row hides the window; with rows still present the form
                // stays as it is.
                if (m_TableLayoutPanel.Controls.Count == 0)
                {
                    NotifyIcon.Hide();
                    Hide();
                    CheckForClose();
                }
            }));
        }

        private void panel_ContentImportCompleted(object sender, ContentImportCompletedEventArgs e)
        {
            TaskPanelImport panel = (TaskPanelImport)sender;
            Invoke((MethodInvoker)(() =>
            {
                m_TableLayoutPanel.Controls.Remove(panel);

                if (m_TableLayoutPanel.Controls.Count == 0)
                {
                    NotifyIcon.Hide();
                    Hide();
                    CheckForClose();
                }
            }));
        }

        private void TaskCancelledCallback(object sender, EventArgs e)
        {
            Invoke((MethodInvoker)(() =>
            {
                // The sender is the panel itself, of either type, since both panel types subscribe
                // to this handler.
                m_TableLayoutPanel.Controls.Remove((Control)sender);

                if (m_TableLayoutPanel.Controls.Count == 0)
                {
                    NotifyIcon.Hide();
                    Hide();
                    CheckForClose();
                }
            }));
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            // Hiding the form while panels still run shows the tray icon, so the user can still
            // reach the running tasks.
            if (!Visible && m_TableLayoutPanel.Controls.Count != 0)
            {
                NotifyIcon.Show();
            }
        }

        protected void CheckForClose()
        {
            Trace.Write("STSClient", "TaskDialog.CheckForClose");

            // Without a cancelled application token nothing closes here; the empty form just stays
            // hidden and can take new tasks.
            if (m_ApplicationCancellation.Token.IsCancellationRequested)
            {
                if (m_TableLayoutPanel.Controls.Count == 0)
                {
                    Trace.Write("STSClient", "TaskDialog.CheckForClose : No tasks active -> Close Window");
                    m_AllowRealClose = true;
                    Close();
                }
                else
                {
                    Trace.Write("STSClient", "TaskDialog.CheckForClose : tasks active -> Don't close Window");
                }
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            Trace.Write("STSClient", "TaskDialog.OnFormClosing");

            // With no rows left, the close goes ahead unchanged.
            if (m_TableLayoutPanel.Controls.Count != 0)
            {
                Trace.Write("STSClient", "TaskDialog.OnFormClosing -> Tasks active");

                if (m_ApplicationCancellation.Token.IsCancellationRequested)
                {
                    // During termination a close not started by CheckForClose is cancelled and the
                    // window is shown again, so running tasks stay visible.
                    if (!m_AllowRealClose)
                    {
                        Trace.Write("STSClient", "TaskDialog.OnFormClosing -> While Terminating : Tasks active => Closing is cancelled !");
                        e.Cancel = true;
                        Show();
                    }
                    else
                    {
                        Trace.Write("STSClient", "TaskDialog.OnFormClosing -> While Terminating : Close allowed ");
                    }
                }
                else
                {
                    Trace.Write("STSClient", "TaskDialog.OnFormClosing -> Hide Window ");
                    // An ordinary user close while tasks run only hides the window;
                    // OnVisibleChanged then shows the tray icon.
                    e.Cancel = true;
                    Hide();
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
                NotifyIcon.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
