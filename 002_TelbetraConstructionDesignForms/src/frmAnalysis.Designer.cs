using System.ComponentModel;
using System.Drawing;
using KF = Telbetra.Framework;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
	partial class frmAnalysis
	{
		private IContainer components;
		private ProgressBar progressBar;

		#region Code for the Windows Forms Designer
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.progressBar = new ProgressBar();
			this.SuspendLayout();
			// 
			// progressBar
			// 
			this.progressBar.Location = new Point(12, 6);
			this.progressBar.MarqueeAnimationSpeed = 70;
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new Size(362, 23);
			this.progressBar.Style = ProgressBarStyle.Marquee;
			this.progressBar.TabIndex = 0;
			//
			// frmAnalysis
			// 
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(386, 34);
			this.Controls.Add(this.progressBar);
			this.FormBorderStyle = FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmAnalysis";
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.ResumeLayout(false);
		}

		#endregion
	}
}
