/*
 * Puts up a tray icon and announces it with a balloon tip. Its menu item, mouse click and balloon
 * click all open the task window modelessly through TaskManager. Hide only makes the icon
 * invisible; disposing the object releases it.
 */
using System.Text;
using Telbetra.Framework;
using System.Windows.Forms;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Contents.Properties;
namespace Telbetra.Contents.Tasks
{
    public class TaskNotifyIcon : Disposable
    {
        #region Private Fields

        private NotifyIcon m_NotifyIcon = new NotifyIcon();
                    
        #endregion

        #region Properties

        private NotifyIcon NotifyIcon
        {
            get
            {
                return m_NotifyIcon;
            }
        }

        #endregion
        #region Methods

        /// <summary>
        /// Text, icon and menu are set before Visible is turned on. The 1000 is the balloon timeout
        /// in milliseconds passed to ShowBalloonTip.
        /// </summary>
        public void Show()
        {
            NotifyIcon.Text = ResourceManager.Default.GetString("KC_TASK_DIALOG_TEXT");
            NotifyIcon.Icon = Resources.SystemTray;

            ContextMenuStrip contextMenuStrip = new ContextMenuStrip();

            ToolStripMenuItem toolStripMenuItemShow = new ToolStripMenuItem();
            toolStripMenuItemShow.Text = ResourceManager.Default.GetString("KC_TASK_DIALOG_SHOW");
            toolStripMenuItemShow.Click += (sender, e) => TaskManager.Instance.Show();
            contextMenuStrip.Items.Add(toolStripMenuItemShow);

            NotifyIcon.ContextMenuStrip = contextMenuStrip;

            // MouseClick fires for any button, so a right click opens the window as well as the
            // context menu.
            NotifyIcon.MouseClick += (sender, e) =>
            {
                TaskManager.Instance.Show();
            };

            NotifyIcon.BalloonTipClicked += (sender, e) =>
            {
                TaskManager.Instance.Show();
            };
            
            NotifyIcon.Visible = true;

            NotifyIcon.ShowBalloonTip(1000, NotifyIcon.Text, ResourceManager.Default.GetString("KC_TASK_DIALOG_CLICK_FOR_SHOW"), ToolTipIcon.Info);
        }

        public void Hide()
        {
            NotifyIcon.Visible = false;
        }

        #endregion
        #region Disposable

        /// <summary>
        /// Only managed disposal releases the NotifyIcon; the finalizer path leaves it alone.
        /// </summary>
        protected override void OnDispose(bool disposing)
        {
            if (disposing)
            {
                NotifyIcon.Dispose();
            }
        }
        #endregion
    }
}
