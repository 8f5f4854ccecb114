/*
 * A fixed dialog with a centred message label and a ring progress control that stays over a parent
 * window. The constructor sets the message and parent, then centres the dialog on the parent. When
 * the dialog becomes visible it makes the parent its owner and pulls focus. On close it clears the
 * owner and returns focus to the parent. The parent is required, and the message can never be
 * null.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Telbetra.Framework.Interop.Win32;
using System.Reflection;
using Telbetra.Framework.UI;

namespace Telbetra.Contents.Systems
{
	[Obfuscation(ApplyToMembers = true, Exclude = true, StripAfterObfuscation = true)]
	public class ServiceWaitDialog : Form
	{
		/// <summary>
		/// This SetWindowLong index changes the window's owner.
		/// </summary>
		private static int GWL_HWNDPARENT = -8;

		#region Data

		private IWin32Window m_ParentWindow;

		private System.ComponentModel.IContainer components;

		private global::System.Windows.Forms.Label m_LabelMessage;

		private RingProgressControl m_RingProgress;

		#endregion

		public ServiceWaitDialog(string message, IWin32Window parentWindow)
		{
			InitializeComponent();
			Message = message;
			ParentWindow = parentWindow;

			// Falls back to the primary screen's working area when the parent's rectangle can't be
			// read. For example, a parent at left 100 and width 800 with a dialog width of 420
			// gives x = 400 + 100 − 210 = 290.
			Rectangle parentBounds = Rectangle.Empty;
			if (!User32.GetWindowRect(parentWindow.Handle, ref parentBounds))
			{
				parentBounds = Screen.PrimaryScreen.WorkingArea;
			}
			int wParent = parentBounds.Width;
			int hParent = parentBounds.Height;
			int xParent = wParent / 2 + parentBounds.Left - Width / 2;
			int yParent = hParent / 2 + parentBounds.Top - Height / 2;
			Location = new Point(xParent, yParent);
		}

		public string Message
		{
			get
			{
				return m_LabelMessage.Text;
			}
			set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				m_LabelMessage.Text = value;
			}
		}

		public IWin32Window ParentWindow
		{
			get
			{
				return m_ParentWindow;
			}
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				m_ParentWindow = value;
			}
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			if (Visible)
			{
				User32.SetWindowLong(Handle, GWL_HWNDPARENT, ParentWindow.Handle.ToInt32());

				User32.SetForegroundWindow(Handle);
				// The forced call may throw; it is ignored so that activation still runs.
				try
				{
					Helper.SetForegroundWindowForced(Handle);
				}
				catch
				{
				}
				User32.SetActiveWindow(Handle);
			}
		}

		protected override void OnClosed(EventArgs e)
		{
			// The owner link is cleared before base.OnClosed, and focus is handed back to the
			// parent.
			User32.SetWindowLong(Handle, GWL_HWNDPARENT, IntPtr.Zero.ToInt32());

            User32.SetForegroundWindow(ParentWindow.Handle);
            User32.SetActiveWindow(ParentWindow.Handle);
			base.OnClosed(e);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
            this.m_LabelMessage = new System.Windows.Forms.Label();
			this.m_RingProgress = new global::Telbetra.Framework.UI.RingProgressControl();
            this.SuspendLayout();
            // 
            // m_LabelMessage
            // 
            this.m_LabelMessage.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_LabelMessage.Location = new System.Drawing.Point(31, 9);
            this.m_LabelMessage.Name = "m_LabelMessage";
            this.m_LabelMessage.Size = new System.Drawing.Size(362, 49);
            this.m_LabelMessage.TabIndex = 0;
            this.m_LabelMessage.Text = "label1";
            this.m_LabelMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// m_RingProgress
			// 
			this.m_RingProgress.Location = new System.Drawing.Point(189, 62);
			this.m_RingProgress.Name = "m_RingProgress";
			this.m_RingProgress.SegmentColor = Color.FromArgb((int)(((byte)(0)))
																, (int)(((byte)(255)))
																, (int)(((byte)(0)))); 
			this.m_RingProgress.Size = new System.Drawing.Size(46, 46);
			this.m_RingProgress.TabIndex = 1;
            // 
            // ServiceWaitDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(418, 119);
            this.ControlBox = false;
			this.Controls.Add(this.m_RingProgress);
            this.Controls.Add(this.m_LabelMessage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ServiceWaitDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.ResumeLayout(false);
		}
	}
}
