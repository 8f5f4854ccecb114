using System;
using System.Windows.Forms;
using System.ComponentModel;
using Telbetra.Construction;
using Telbetra.Construction.Design.Sketches;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared;
using Telbetra.Framework.Interop.Mfc;
using Telbetra.Framework;
using Telbetra.UI.Interop;
using Telbetra.Telbetra3d.Interface;
using Telbetra.Framework.ApplicationServices;
using PictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Construction.Design.Forms
{
	public class PanelBemassung : UserControl, IPanel
	{
		#region protected members

		private INativeUserInterface m_NativeUserInterface;

		#endregion

		#region public properties

		public INativeUserInterface NativeUserInterface
		{
			get { return m_NativeUserInterface; }
			private set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				m_NativeUserInterface = value;
			}
		}

		#endregion

		#region public methods & operators

		public PanelBemassung()
		{
			InitializeComponent();

			BackColor = AfxGlobalData.ColorBarFace;
		}

		public void Create(INativeUserInterface nativeUserInterface)
		{
			NativeUserInterface = nativeUserInterface;
		}

		public override string Text
		{
			get
			{
				return base.Text;
			}

			set
			{
				base.Text = value;

				if (NativeUserInterface != null)
				{
					NativeUserInterface.PanelContainer.Text = value;
				}
			}
		}

		#endregion

		#region protected methods

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);

			if (!e.Handled)
			{
				DesignPanel.Instance.HandleKeyDownReturnAndEscape(ref e);
			}
		}

		#endregion

		#region private members

		private System.ComponentModel.IContainer components;

		public System.Windows.Forms.Panel pnlBemassung;
		public PictureBox picBemLinks;
		internal PictureBox imgBemAkt2;
		internal PictureBox imgBemAkt1;
		internal PictureBox imgBemAkt3;
		internal PictureBox imgBemAkt0;
		internal System.Windows.Forms.Label lblBemHinweis2;
		internal System.Windows.Forms.Label lblBemHinweis5;
		internal System.Windows.Forms.Label lblBemHinweis4;
		internal System.Windows.Forms.Label lblBemHinweis3;
		internal System.Windows.Forms.Label lblBemHinweis1;
		internal System.Windows.Forms.Label lblBemHinweis0;
		internal System.Windows.Forms.CheckBox chkBemAnzeige5;
		internal System.Windows.Forms.CheckBox chkBemAnzeige4;
		internal System.Windows.Forms.CheckBox chkBemAnzeige3;
		internal System.Windows.Forms.CheckBox chkBemAnzeige2;
		internal System.Windows.Forms.CheckBox chkBemAnzeige1;
		internal System.Windows.Forms.CheckBox chkBemAnzeige0;
		internal System.Windows.Forms.Label lblBemText1;
		internal System.Windows.Forms.Label lblBemText0;
		internal System.Windows.Forms.Button cmdBemOk1;
		internal System.Windows.Forms.Button cmdBemOk0;
		internal System.Windows.Forms.Button cmdBemAuswahl5;
		internal System.Windows.Forms.Button cmdBemAuswahl4;
		internal System.Windows.Forms.Button cmdBemAuswahl3;
		internal System.Windows.Forms.Button cmdBemAuswahl2;
		internal System.Windows.Forms.Button cmdBemAuswahl1;
		internal System.Windows.Forms.Button cmdBemAuswahl0;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		private void InitializeComponent()
		{
			this.pnlBemassung = new System.Windows.Forms.Panel();
			this.picBemLinks = new PictureBox();
			this.imgBemAkt2 = new PictureBox();
			this.imgBemAkt1 = new PictureBox();
			this.imgBemAkt3 = new PictureBox();
			this.imgBemAkt0 = new PictureBox();
			this.lblBemHinweis2 = new System.Windows.Forms.Label();
			this.lblBemHinweis5 = new System.Windows.Forms.Label();
			this.lblBemHinweis4 = new System.Windows.Forms.Label();
			this.lblBemHinweis3 = new System.Windows.Forms.Label();
			this.lblBemHinweis1 = new System.Windows.Forms.Label();
			this.lblBemHinweis0 = new System.Windows.Forms.Label();
			this.chkBemAnzeige5 = new System.Windows.Forms.CheckBox();
			this.chkBemAnzeige4 = new System.Windows.Forms.CheckBox();
			this.chkBemAnzeige3 = new System.Windows.Forms.CheckBox();
			this.chkBemAnzeige2 = new System.Windows.Forms.CheckBox();
			this.chkBemAnzeige1 = new System.Windows.Forms.CheckBox();
			this.chkBemAnzeige0 = new System.Windows.Forms.CheckBox();
			this.lblBemText1 = new System.Windows.Forms.Label();
			this.lblBemText0 = new System.Windows.Forms.Label();
			this.cmdBemOk1 = new System.Windows.Forms.Button();
			this.cmdBemOk0 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl5 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl4 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl3 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl2 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl1 = new System.Windows.Forms.Button();
			this.cmdBemAuswahl0 = new System.Windows.Forms.Button();
			this.pnlBemassung.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.picBemLinks)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt3)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt0)).BeginInit();
			this.SuspendLayout();
			// 
			// pnlBemassung
			// 
			this.pnlBemassung.Controls.Add(this.picBemLinks);
			this.pnlBemassung.Controls.Add(this.imgBemAkt2);
			this.pnlBemassung.Controls.Add(this.imgBemAkt1);
			this.pnlBemassung.Controls.Add(this.imgBemAkt3);
			this.pnlBemassung.Controls.Add(this.imgBemAkt0);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis2);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis5);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis4);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis3);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis1);
			this.pnlBemassung.Controls.Add(this.lblBemHinweis0);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige5);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige4);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige3);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige2);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige1);
			this.pnlBemassung.Controls.Add(this.chkBemAnzeige0);
			this.pnlBemassung.Controls.Add(this.lblBemText1);
			this.pnlBemassung.Controls.Add(this.lblBemText0);
			this.pnlBemassung.Controls.Add(this.cmdBemOk1);
			this.pnlBemassung.Controls.Add(this.cmdBemOk0);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl5);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl4);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl3);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl2);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl1);
			this.pnlBemassung.Controls.Add(this.cmdBemAuswahl0);
			this.pnlBemassung.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlBemassung.Location = new System.Drawing.Point(0, 0);
			this.pnlBemassung.Name = "pnlBemassung";
			this.pnlBemassung.Size = new System.Drawing.Size(268, 361);
			this.pnlBemassung.TabIndex = 3;
			// 
			// picBemLinks
			// 
			this.picBemLinks.Cursor = System.Windows.Forms.Cursors.Default;
			this.picBemLinks.DragIcon = null;
			this.picBemLinks.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.picBemLinks.DrawWidth = 1;
			this.picBemLinks.Location = new System.Drawing.Point(12, 301);
			this.picBemLinks.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.picBemLinks.Name = "picBemLinks";
			this.picBemLinks.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.picBemLinks.Selectable = false;
			this.picBemLinks.Size = new System.Drawing.Size(183, 34);
			this.picBemLinks.TabIndex = 26;
			this.picBemLinks.TabStop = false;
			this.picBemLinks.Tag = "";
			this.picBemLinks.TransformActive = false;
			this.picBemLinks.TransformOriginX = 0.0;
			this.picBemLinks.TransformOriginY = 0.0;
			this.picBemLinks.TransformScaleFactorFloat = 1F;
			// 
			// imgBemAkt2
			// 
			this.imgBemAkt2.Cursor = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt2.DragIcon = null;
			this.imgBemAkt2.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.imgBemAkt2.DrawWidth = 1;
			this.imgBemAkt2.Location = new System.Drawing.Point(248, 180);
			this.imgBemAkt2.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt2.Name = "imgBemAkt2";
			this.imgBemAkt2.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.imgBemAkt2.Selectable = false;
			this.imgBemAkt2.Size = new System.Drawing.Size(32, 32);
			this.imgBemAkt2.TabIndex = 25;
			this.imgBemAkt2.TabStop = false;
			this.imgBemAkt2.Tag = "";
			this.imgBemAkt2.TransformActive = false;
			this.imgBemAkt2.TransformOriginX = 0.0;
			this.imgBemAkt2.TransformOriginY = 0.0;
			this.imgBemAkt2.TransformScaleFactorFloat = 1F;
			// 
			// imgBemAkt1
			// 
			this.imgBemAkt1.Cursor = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt1.DragIcon = null;
			this.imgBemAkt1.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.imgBemAkt1.DrawWidth = 1;
			this.imgBemAkt1.Location = new System.Drawing.Point(248, 146);
			this.imgBemAkt1.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt1.Name = "imgBemAkt1";
			this.imgBemAkt1.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.imgBemAkt1.Selectable = false;
			this.imgBemAkt1.Size = new System.Drawing.Size(32, 32);
			this.imgBemAkt1.TabIndex = 24;
			this.imgBemAkt1.TabStop = false;
			this.imgBemAkt1.Tag = "";
			this.imgBemAkt1.TransformActive = false;
			this.imgBemAkt1.TransformOriginX = 0.0;
			this.imgBemAkt1.TransformOriginY = 0.0;
			this.imgBemAkt1.TransformScaleFactorFloat = 1F;
			// 
			// imgBemAkt3
			// 
			this.imgBemAkt3.Cursor = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt3.DragIcon = null;
			this.imgBemAkt3.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.imgBemAkt3.DrawWidth = 1;
			this.imgBemAkt3.Location = new System.Drawing.Point(248, 112);
			this.imgBemAkt3.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt3.Name = "imgBemAkt3";
			this.imgBemAkt3.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.imgBemAkt3.Selectable = false;
			this.imgBemAkt3.Size = new System.Drawing.Size(32, 32);
			this.imgBemAkt3.TabIndex = 23;
			this.imgBemAkt3.TabStop = false;
			this.imgBemAkt3.Tag = "";
			this.imgBemAkt3.TransformActive = false;
			this.imgBemAkt3.TransformOriginX = 0.0;
			this.imgBemAkt3.TransformOriginY = 0.0;
			this.imgBemAkt3.TransformScaleFactorFloat = 1F;
			// 
			// imgBemAkt0
			// 
			this.imgBemAkt0.Cursor = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt0.DragIcon = null;
			this.imgBemAkt0.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			this.imgBemAkt0.DrawWidth = 1;
			this.imgBemAkt0.Location = new System.Drawing.Point(248, 44);
			this.imgBemAkt0.MouseIcon = System.Windows.Forms.Cursors.Default;
			this.imgBemAkt0.Name = "imgBemAkt0";
			this.imgBemAkt0.PointOfOrigin = new System.Drawing.Point(0, 0);
			this.imgBemAkt0.Selectable = false;
			this.imgBemAkt0.Size = new System.Drawing.Size(32, 32);
			this.imgBemAkt0.TabIndex = 22;
			this.imgBemAkt0.TabStop = false;
			this.imgBemAkt0.Tag = "";
			this.imgBemAkt0.TransformActive = false;
			this.imgBemAkt0.TransformOriginX = 0.0;
			this.imgBemAkt0.TransformOriginY = 0.0;
			this.imgBemAkt0.TransformScaleFactorFloat = 1F;
			// 
			// lblBemHinweis2
			// 
			this.lblBemHinweis2.AutoSize = true;
			this.lblBemHinweis2.Location = new System.Drawing.Point(140, 402);
			this.lblBemHinweis2.Name = "lblBemHinweis2";
			this.lblBemHinweis2.Size = new System.Drawing.Size(71, 13);
			this.lblBemHinweis2.TabIndex = 21;
			this.lblBemHinweis2.Tag = "C000805";
			this.lblBemHinweis2.Text = "\'*\' = Achsmaß";
			// 
			// lblBemHinweis5
			// 
			this.lblBemHinweis5.AutoSize = true;
			this.lblBemHinweis5.Location = new System.Drawing.Point(140, 373);
			this.lblBemHinweis5.Name = "lblBemHinweis5";
			this.lblBemHinweis5.Size = new System.Drawing.Size(82, 13);
			this.lblBemHinweis5.TabIndex = 20;
			this.lblBemHinweis5.Tag = "C000808";
			this.lblBemHinweis5.Text = "\'-\'    = verlängert";
			// 
			// lblBemHinweis4
			// 
			this.lblBemHinweis4.AutoSize = true;
			this.lblBemHinweis4.Location = new System.Drawing.Point(140, 345);
			this.lblBemHinweis4.Name = "lblBemHinweis4";
			this.lblBemHinweis4.Size = new System.Drawing.Size(129, 13);
			this.lblBemHinweis4.TabIndex = 19;
			this.lblBemHinweis4.Tag = "C000807";
			this.lblBemHinweis4.Text = "\'=\'   = parallel ausgerichtet";
			// 
			// lblBemHinweis3
			// 
			this.lblBemHinweis3.AutoSize = true;
			this.lblBemHinweis3.Location = new System.Drawing.Point(16, 402);
			this.lblBemHinweis3.Name = "lblBemHinweis3";
			this.lblBemHinweis3.Size = new System.Drawing.Size(105, 13);
			this.lblBemHinweis3.TabIndex = 18;
			this.lblBemHinweis3.Tag = "C000806";
			this.lblBemHinweis3.Text = "\'=>\' = Teilungsebene";
			// 
			// lblBemHinweis1
			// 
			this.lblBemHinweis1.AutoSize = true;
			this.lblBemHinweis1.Location = new System.Drawing.Point(16, 373);
			this.lblBemHinweis1.Name = "lblBemHinweis1";
			this.lblBemHinweis1.Size = new System.Drawing.Size(92, 13);
			this.lblBemHinweis1.TabIndex = 17;
			this.lblBemHinweis1.Tag = "C000120";
			this.lblBemHinweis1.Text = "Berechnete Maße";
			// 
			// lblBemHinweis0
			// 
			this.lblBemHinweis0.AutoSize = true;
			this.lblBemHinweis0.Location = new System.Drawing.Point(16, 345);
			this.lblBemHinweis0.Name = "lblBemHinweis0";
			this.lblBemHinweis0.Size = new System.Drawing.Size(72, 13);
			this.lblBemHinweis0.TabIndex = 16;
			this.lblBemHinweis0.Tag = "C000207";
			this.lblBemHinweis0.Text = "Eingabemaße";
			// 
			// chkBemAnzeige5
			// 
			this.chkBemAnzeige5.AutoSize = true;
			this.chkBemAnzeige5.Location = new System.Drawing.Point(191, 223);
			this.chkBemAnzeige5.Name = "chkBemAnzeige5";
			this.chkBemAnzeige5.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige5.TabIndex = 15;
			this.chkBemAnzeige5.TabStop = false;
			this.chkBemAnzeige5.Text = "   ";
			this.chkBemAnzeige5.UseVisualStyleBackColor = true;
			// 
			// chkBemAnzeige4
			// 
			this.chkBemAnzeige4.AutoSize = true;
			this.chkBemAnzeige4.Location = new System.Drawing.Point(191, 187);
			this.chkBemAnzeige4.Name = "chkBemAnzeige4";
			this.chkBemAnzeige4.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige4.TabIndex = 14;
			this.chkBemAnzeige4.Text = "   ";
			this.chkBemAnzeige4.UseVisualStyleBackColor = true;
			this.chkBemAnzeige4.Visible = false;
			// 
			// chkBemAnzeige3
			// 
			this.chkBemAnzeige3.AutoSize = true;
			this.chkBemAnzeige3.Location = new System.Drawing.Point(191, 155);
			this.chkBemAnzeige3.Name = "chkBemAnzeige3";
			this.chkBemAnzeige3.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige3.TabIndex = 13;
			this.chkBemAnzeige3.Text = "   ";
			this.chkBemAnzeige3.UseVisualStyleBackColor = true;
			this.chkBemAnzeige3.Visible = false;
			// 
			// chkBemAnzeige2
			// 
			this.chkBemAnzeige2.AutoSize = true;
			this.chkBemAnzeige2.Location = new System.Drawing.Point(191, 121);
			this.chkBemAnzeige2.Name = "chkBemAnzeige2";
			this.chkBemAnzeige2.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige2.TabIndex = 12;
			this.chkBemAnzeige2.TabStop = false;
			this.chkBemAnzeige2.Text = "   ";
			this.chkBemAnzeige2.UseVisualStyleBackColor = true;
			// 
			// chkBemAnzeige1
			// 
			this.chkBemAnzeige1.AutoSize = true;
			this.chkBemAnzeige1.Location = new System.Drawing.Point(191, 87);
			this.chkBemAnzeige1.Name = "chkBemAnzeige1";
			this.chkBemAnzeige1.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige1.TabIndex = 11;
			this.chkBemAnzeige1.TabStop = false;
			this.chkBemAnzeige1.Text = "   ";
			this.chkBemAnzeige1.UseVisualStyleBackColor = true;
			// 
			// chkBemAnzeige0
			// 
			this.chkBemAnzeige0.AutoSize = true;
			this.chkBemAnzeige0.Location = new System.Drawing.Point(191, 53);
			this.chkBemAnzeige0.Name = "chkBemAnzeige0";
			this.chkBemAnzeige0.Size = new System.Drawing.Size(35, 17);
			this.chkBemAnzeige0.TabIndex = 10;
			this.chkBemAnzeige0.TabStop = false;
			this.chkBemAnzeige0.Text = "   ";
			this.chkBemAnzeige0.UseVisualStyleBackColor = true;
			// 
			// lblBemText1
			// 
			this.lblBemText1.AutoSize = true;
			this.lblBemText1.Location = new System.Drawing.Point(240, 14);
			this.lblBemText1.Name = "lblBemText1";
			this.lblBemText1.Size = new System.Drawing.Size(49, 13);
			this.lblBemText1.TabIndex = 9;
			this.lblBemText1.Tag = "C000205";
			this.lblBemText1.Text = "Methode";
			// 
			// lblBemText0
			// 
			this.lblBemText0.AutoSize = true;
			this.lblBemText0.Location = new System.Drawing.Point(178, 14);
			this.lblBemText0.Name = "lblBemText0";
			this.lblBemText0.Size = new System.Drawing.Size(45, 13);
			this.lblBemText0.TabIndex = 8;
			this.lblBemText0.Tag = "C000206";
			this.lblBemText0.Text = "Anzeige";
			// 
			// cmdBemOk1
			// 
			this.cmdBemOk1.Location = new System.Drawing.Point(186, 260);
			this.cmdBemOk1.Name = "cmdBemOk1";
			this.cmdBemOk1.Size = new System.Drawing.Size(98, 27);
			this.cmdBemOk1.TabIndex = 7;
			this.cmdBemOk1.Tag = "C000302";
			this.cmdBemOk1.Text = "&Abbrechen";
			this.cmdBemOk1.UseVisualStyleBackColor = true;
			// 
			// cmdBemOk0
			// 
			this.cmdBemOk0.Location = new System.Drawing.Point(3, 260);
			this.cmdBemOk0.Name = "cmdBemOk0";
			this.cmdBemOk0.Size = new System.Drawing.Size(98, 27);
			this.cmdBemOk0.TabIndex = 6;
			this.cmdBemOk0.Tag = "C000301";
			this.cmdBemOk0.Text = "&Ok";
			this.cmdBemOk0.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl5
			// 
			this.cmdBemAuswahl5.Location = new System.Drawing.Point(3, 219);
			this.cmdBemAuswahl5.Name = "cmdBemAuswahl5";
			this.cmdBemAuswahl5.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl5.TabIndex = 5;
			this.cmdBemAuswahl5.Tag = "X000106G02";
			this.cmdBemAuswahl5.Text = "2-Punkt-Pfosten/Riegel";
			this.cmdBemAuswahl5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl5.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl4
			// 
			this.cmdBemAuswahl4.Location = new System.Drawing.Point(3, 185);
			this.cmdBemAuswahl4.Name = "cmdBemAuswahl4";
			this.cmdBemAuswahl4.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl4.TabIndex = 4;
			this.cmdBemAuswahl4.Tag = "X000105G02";
			this.cmdBemAuswahl4.Text = "Waagerechte Riegel";
			this.cmdBemAuswahl4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl4.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl3
			// 
			this.cmdBemAuswahl3.Location = new System.Drawing.Point(3, 151);
			this.cmdBemAuswahl3.Name = "cmdBemAuswahl3";
			this.cmdBemAuswahl3.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl3.TabIndex = 3;
			this.cmdBemAuswahl3.Tag = "X000104G02";
			this.cmdBemAuswahl3.Text = "Senkrechte Pfosten";
			this.cmdBemAuswahl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl3.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl2
			// 
			this.cmdBemAuswahl2.Location = new System.Drawing.Point(3, 117);
			this.cmdBemAuswahl2.Name = "cmdBemAuswahl2";
			this.cmdBemAuswahl2.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl2.TabIndex = 2;
			this.cmdBemAuswahl2.Tag = "X000103G02";
			this.cmdBemAuswahl2.Text = "Einstandsmaße";
			this.cmdBemAuswahl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl2.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl1
			// 
			this.cmdBemAuswahl1.Location = new System.Drawing.Point(3, 83);
			this.cmdBemAuswahl1.Name = "cmdBemAuswahl1";
			this.cmdBemAuswahl1.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl1.TabIndex = 1;
			this.cmdBemAuswahl1.Tag = "X000102G02";
			this.cmdBemAuswahl1.Text = "Bögen";
			this.cmdBemAuswahl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl1.UseVisualStyleBackColor = true;
			// 
			// cmdBemAuswahl0
			// 
			this.cmdBemAuswahl0.Location = new System.Drawing.Point(3, 49);
			this.cmdBemAuswahl0.Name = "cmdBemAuswahl0";
			this.cmdBemAuswahl0.Size = new System.Drawing.Size(170, 23);
			this.cmdBemAuswahl0.TabIndex = 0;
			this.cmdBemAuswahl0.Tag = "X000101G02";
			this.cmdBemAuswahl0.Text = "Umriss/Winkel/Kante";
			this.cmdBemAuswahl0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdBemAuswahl0.UseVisualStyleBackColor = true;
			// 
			// PanelBemassung
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlBemassung);
			this.Name = "PanelBemassung";
			this.Size = new System.Drawing.Size(268, 361);
			this.Tag = "C000209";
			this.pnlBemassung.ResumeLayout(false);
			this.pnlBemassung.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.picBemLinks)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt3)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.imgBemAkt0)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion
	}
}
