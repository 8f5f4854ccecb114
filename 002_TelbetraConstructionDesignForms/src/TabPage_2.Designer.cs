namespace Telbetra.Construction.Design.Forms
{
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;

	using Telbetra.Construction.Design.Controls;

	public partial class TabPage_2 : TabPageData
	{
		private System.ComponentModel.IContainer components;
		public Canvas Canvas;
        [System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			if ((Publicg.gtSchalter.bK3Tec_Bemassungszeichnungsfenster))
			{
				Canvas = new Canvas(Canvas.EnuDrawingAreaType.Viewer3d, withScroller: true, sketchAreaComponents: false);
				Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				Canvas.SetK3TecKeyEventInterface(new K3TecKeyEvents());
				Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
				Canvas.DashStyleScale = 0.3d;
			}
			else
			{
				Canvas = new Canvas(Canvas.EnuDrawingAreaType.PictureBox, withScroller: true, sketchAreaComponents: true);
			}

			if (Canvas.DrawingArea != null)
				((System.ComponentModel.ISupportInitialize)Canvas.DrawingArea).BeginInit();
			Canvas.SuspendLayout();
			this.SuspendLayout();
			//
			//Canvas
			//
			Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
			//
			//Canvas.DrawingArea
			//
			if (Canvas.DrawingArea != null)
			{
				Canvas.DrawingArea.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
				Canvas.DrawingArea.BackColor = Color.White;
				Canvas.DrawingArea.BorderStyle = BorderStyle.Fixed3D;
				Canvas.DrawingArea.Cursor = Cursors.Default;
				Canvas.DrawingArea.DragIcon = null;
				Canvas.DrawingArea.DrawStyle = DashStyle.Solid;
				Canvas.DrawingArea.DrawWidth = 1;
				Canvas.DrawingArea.Location = new System.Drawing.Point(5, 5);
				Canvas.DrawingArea.MouseIcon = Cursors.Default;
				Canvas.DrawingArea.Name = "DrawingArea";
				Canvas.DrawingArea.PointOfOrigin = new System.Drawing.Point(0, 0);
				Canvas.DrawingArea.Selectable = false;
				Canvas.DrawingArea.Size = new System.Drawing.Size(774, 402);
				Canvas.DrawingArea.TabIndex = 0;
				Canvas.DrawingArea.TabStop = false;
				Canvas.DrawingArea.Tag = "";
				Canvas.DrawingArea.TransformActive = true;
				Canvas.DrawingArea.TransformOriginX = 0.0d;
				Canvas.DrawingArea.TransformOriginY = 0.0d;
				Canvas.DrawingArea.TransformScaleFactorFloat = 1;
			}
			//
			//Canvas.HelpBar
			//
			Canvas.HelpBar.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			Canvas.HelpBar.BackColor = SystemColors.Control;
			Canvas.HelpBar.Cursor = Cursors.Default;
			Canvas.HelpBar.ForeColor = SystemColors.WindowText;
			Canvas.HelpBar.Location = new System.Drawing.Point(5, 411);
			Canvas.HelpBar.Name = "HelpBar";
			Canvas.HelpBar.Rows = 4;
			Canvas.HelpBar.Size = new System.Drawing.Size(774, 56);
			Canvas.HelpBar.TabIndex = 1;
			Canvas.HelpBar.TabStop = false;
			Canvas.HelpBar.Tag = "";
			//
			//Canvas
			//
			Canvas.Location = new System.Drawing.Point(0, 0);
			Canvas.Name = "Canvas";
			Canvas.ShowHelp = true;
			Canvas.Size = new System.Drawing.Size(784, 472);
			Canvas.TabIndex = 1;
			Canvas.TabStop = false;
			//
			//TabPage_2
			//
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(Canvas);
			this.Name = "TabPage_2";
			this.Size = new System.Drawing.Size(784, 472);
			Load += TabPage_2_Load;
			if (Canvas.DrawingArea != null)
				((System.ComponentModel.ISupportInitialize)Canvas.DrawingArea).EndInit();
			Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
