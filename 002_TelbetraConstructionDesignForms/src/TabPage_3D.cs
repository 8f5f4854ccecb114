/*
 * Hosts a 3D K3Tec canvas that fills the tab. On the first OnEnter in the process, every
 * EnuCommandDrawWnd command is connected to the 3D drawing command sender; the static flag keeps
 * later pages and visits from connecting again.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Controls;
using Telbetra.Framework.ApplicationServices;
using System.Windows.Forms;
using Telbetra.Telbetra3d.Interface;

namespace Telbetra.Construction.Design.Forms
{
	public class TabPage_3D : TabPageData
	{
		public TabPage_3D() : base(12)
		{
			this.InitializeComponent();
			this.SuspendLayout();
			base.Dock = DockStyle.Fill;
			base.Location = new Point(3, 3);
			base.Name = "conTelbetra3d";
			base.Size = new Size(1002, 618);
			base.TabIndex = 0;
			this.ResumeLayout(false);
		}

		protected override void Dispose(bool disposing)
		{
			if (!this.IsDisposed)
			{
				try
				{
					if (disposing && this.components != null)
					{
						this.components.Dispose();
					}
				}
				catch
				{
				}
				finally
				{
					base.Dispose(disposing);
				}
			}
		}

		public override  Canvas GetCanvas()
		{
			return  this.Canvas;
		}

		public override void OnEnter()
		{
			if (this.Canvas != null)
			{
			    this.Canvas.OnEnter();
			}
			if (!m_bCommandsConnected)
			{
				foreach (int command in Enum.GetValues(typeof(EnuCommandDrawWnd)))
				{
					// The id is the enum value minus 8790, so a value of 8791 connects as id 1.
					int commandId = command - 8790;
                    Commands.Connect(command, commandId, Commands.EnuK3TecIFCmdDestination.eK3TecIFCmdDstDrawing3DCommandSender);
				}
				m_bCommandsConnected = true;
			}
		}

		private void InitializeComponent()
		{
		    this.components = new Container();
		    this.AutoScaleMode = AutoScaleMode.Font;
		    this.Text = "TabPage_3D";
		    this.Canvas = new CanvasK3Tec(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.CanvasK3Tec, false);
		    this.Canvas.SetUseCursorForK3Tec(false);
		    this.Canvas.SetCADGridSnapSettings(Telbetra.Construction.Design.Controls.Canvas.EnuCadGridSnapSettings.CannotSnap);
		    if (CommonFeature.IsAvailableForVersion(99, 10, 0, false, "Erfassung.3dKonstruktion"))
		    {
		        this.Canvas.Use3dConstructionWindow();
		    }
		    this.Canvas.SuspendLayout();
		    this.SuspendLayout();
			this.Canvas.Dock = DockStyle.Fill;
			this.Canvas.Name = "Canvas";
			this.Canvas.TabIndex = 0;
			this.AutoScaleMode = AutoScaleMode.None;
			this.Controls.Add(Canvas);
			this.Name = "TabPage_3D";
			this.Size = new System.Drawing.Size(784, 472);
			this.Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Static, so it is shared by all instances of this page.
		/// </summary>
		private static bool m_bCommandsConnected;

		private IContainer components;

        public CanvasK3Tec Canvas;
	}
}
