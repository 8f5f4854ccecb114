using Telbetra.Construction.Design.Controls;
using System.Windows.Forms;
using System.Drawing;
using ListView = Telbetra.Construction.Design.Controls.ListView;
using PictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Construction.Design.Forms
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class PanelUebersicht : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.IContainer components;
		public ListView livUebLayer;
		public ListView livUebersicht;
		public PictureBox picUebersicht;
		
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			picUebersicht = new PictureBox();
			livUebLayer = new ListView();
			livUebersicht = new ListView();
			var _ColumnHeader7 = new ColumnHeader();
			var _ColumnHeader6 = new ColumnHeader();
			var _ColumnHeader9 = new ColumnHeader();
			var _ColumnHeader13 = new ColumnHeader();
			var _ColumnHeader12 = new ColumnHeader();
			((System.ComponentModel.ISupportInitialize)picUebersicht).BeginInit();
			SuspendLayout();
			//
			//_ColumnHeader7
			//
			_ColumnHeader7.Text = "";
			_ColumnHeader7.Width = 40;
			//
			//_ColumnHeader6
			//
			_ColumnHeader6.Tag = "V000117";
			_ColumnHeader6.Text = "Anzeigeauswahl";
			_ColumnHeader6.Width = 132;
			//
			//_ColumnHeader9
			//
			_ColumnHeader9.Text = "";
			_ColumnHeader9.Width = 48;
			//
			//_ColumnHeader13
			//
			_ColumnHeader13.Tag = "V000102";
			_ColumnHeader13.Text = "Kurzbez";
			_ColumnHeader13.Width = 82;
			//
			//_ColumnHeader12
			//
			_ColumnHeader12.Tag = "V000107";
			_ColumnHeader12.Text = "Bezeichnung";
			_ColumnHeader12.Width = 86;
			//
			//picUebersicht
			//
			picUebersicht.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			picUebersicht.BorderStyle = BorderStyle.Fixed3D;
			picUebersicht.Cursor = Cursors.Default;
			picUebersicht.DragIcon = null;
			picUebersicht.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			picUebersicht.DrawWidth = 1;
			picUebersicht.Location = new Point(3, 3);
			picUebersicht.MouseIcon = Cursors.Default;
			picUebersicht.Name = "picUebersicht";
			picUebersicht.PointOfOrigin = new Point(0, 0);
			picUebersicht.Selectable = false;
			picUebersicht.Size = new Size(267, 128);
			picUebersicht.TabIndex = 1;
			picUebersicht.TabStop = false;
			picUebersicht.Tag = "";
			picUebersicht.TransformActive = false;
			picUebersicht.TransformOriginX = 0.0d;
			picUebersicht.TransformOriginY = 0.0d;
			picUebersicht.TransformScaleFactorFloat = 1.0f;
			picUebersicht.Visible = false;
			//
			//livUebLayer
			//
			livUebLayer.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			livUebLayer.CheckBoxes = true;
			livUebLayer.Columns.AddRange(new ColumnHeader[] {
				_ColumnHeader7,
				_ColumnHeader6
			});
			livUebLayer.FullRowSelect = true;
			livUebLayer.GridLines = true;
			livUebLayer.HideSelection = false;
			livUebLayer.Location = new Point(3, 3);
			livUebLayer.Name = "livUebLayer";
			livUebLayer.Size = new Size(267, 128);
			livUebLayer.TabIndex = 2;
			livUebLayer.UseCompatibleStateImageBehavior = false;
			livUebLayer.View = View.Details;
			//
			//livUebersicht
			//
			livUebersicht.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			livUebersicht.Columns.AddRange(new ColumnHeader[] {
				_ColumnHeader9,
				_ColumnHeader13,
				_ColumnHeader12
			});
			livUebersicht.FullRowSelect = true;
			livUebersicht.GridLines = true;
			livUebersicht.HideSelection = false;
			livUebersicht.Location = new Point(3, 137);
			livUebersicht.Name = "livUebersicht";
			livUebersicht.ShowGroups = false;
			livUebersicht.Size = new Size(267, 318);
			livUebersicht.TabIndex = 1;
			livUebersicht.UseCompatibleStateImageBehavior = false;
			livUebersicht.View = View.Details;
			//
			//PanelUebersicht
			//
			AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			AutoScaleMode = AutoScaleMode.Font;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			BackColor = SystemColors.Control;
			Controls.Add(picUebersicht);
			Controls.Add(livUebLayer);
			Controls.Add(livUebersicht);
			Name = "PanelUebersicht";
			Size = new Size(273, 458);
			((System.ComponentModel.ISupportInitialize)picUebersicht).EndInit();
			ResumeLayout(false);
		}
		
	}
	
}
