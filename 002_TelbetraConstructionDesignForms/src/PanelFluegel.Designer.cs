namespace Telbetra.Construction.Design.Forms
{
	partial class PanelFluegel
	{
		/// <summary>
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		
		
		/// <summary>
		/// Die Bereinigung für alle verwendeten Ressourcen ausführen.
		/// </summary>
		/// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Vom Komponenten-Designer generierter Code

		/// <summary> 
		/// Erforderliche Methode für die Designerunterstützung. 
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
            this.pnlFluegel = new System.Windows.Forms.Panel();
            this.lkFluegel = new Telbetra.Construction.Design.Controls.ListenKopf();
            this.rahFluegelEinfg = new System.Windows.Forms.GroupBox();
            this.optFluegelEinfg1 = new System.Windows.Forms.RadioButton();
            this.optFluegelEinfg0 = new System.Windows.Forms.RadioButton();
            this.ediFluegel1 = new System.Windows.Forms.TextBox();
            this.ediFluegel2 = new System.Windows.Forms.TextBox();
            this.ediFluegel3 = new System.Windows.Forms.TextBox();
            this.ediFluegel0 = new System.Windows.Forms.TextBox();
            this.ediFluegel4 = new System.Windows.Forms.TextBox();
            this.ediFluegel5 = new System.Windows.Forms.TextBox();
            this.lblFluegel6 = new System.Windows.Forms.Label();
            this.lblFluegel5 = new System.Windows.Forms.Label();
            this.lblFluegel4 = new System.Windows.Forms.Label();
            this.lblFluegel3 = new System.Windows.Forms.Label();
            this.lblFluegel2 = new System.Windows.Forms.Label();
            this.lblFluegel1 = new System.Windows.Forms.Label();
            this.lblFluegel0 = new System.Windows.Forms.Label();
            this.picFluegelBldinnen = new Telbetra.Construction.Design.Controls.PictureBox();
            this.imgFluegelVerbund = new Telbetra.Construction.Design.Controls.PictureBox();
            this.chkFluegel0 = new System.Windows.Forms.CheckBox();
            this.cmdFluegelEinfg = new System.Windows.Forms.Button();
            this.rahFluegelKante = new System.Windows.Forms.GroupBox();
            this.lblFluegelKante5 = new System.Windows.Forms.Label();
            this.lblFluegelKante2 = new System.Windows.Forms.Label();
            this.lblFluegelKante4 = new System.Windows.Forms.Label();
            this.lblFluegelKante1 = new System.Windows.Forms.Label();
            this.lblFluegelKante3 = new System.Windows.Forms.Label();
            this.lblFluegelKante0 = new System.Windows.Forms.Label();
            this.cmdFluegelKanteOk1 = new System.Windows.Forms.Button();
            this.cmdFluegelKanteOk0 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel5 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel4 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel3 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel2 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel1 = new System.Windows.Forms.Button();
            this.cmdF1Fluegel0 = new System.Windows.Forms.Button();
            this.livFluegel = new Telbetra.Construction.Design.Controls.ListView();
            this.chkFluegel1 = new System.Windows.Forms.CheckBox();
            this.pnlFluegel.SuspendLayout();
            this.rahFluegelEinfg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picFluegelBldinnen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgFluegelVerbund)).BeginInit();
            this.rahFluegelKante.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlFluegel
            // 
            this.pnlFluegel.Controls.Add(this.chkFluegel1);
            this.pnlFluegel.Controls.Add(this.lkFluegel);
            this.pnlFluegel.Controls.Add(this.rahFluegelEinfg);
            this.pnlFluegel.Controls.Add(this.ediFluegel1);
            this.pnlFluegel.Controls.Add(this.ediFluegel2);
            this.pnlFluegel.Controls.Add(this.ediFluegel3);
            this.pnlFluegel.Controls.Add(this.ediFluegel0);
            this.pnlFluegel.Controls.Add(this.ediFluegel4);
            this.pnlFluegel.Controls.Add(this.ediFluegel5);
            this.pnlFluegel.Controls.Add(this.lblFluegel6);
            this.pnlFluegel.Controls.Add(this.lblFluegel5);
            this.pnlFluegel.Controls.Add(this.lblFluegel4);
            this.pnlFluegel.Controls.Add(this.lblFluegel3);
            this.pnlFluegel.Controls.Add(this.lblFluegel2);
            this.pnlFluegel.Controls.Add(this.lblFluegel1);
            this.pnlFluegel.Controls.Add(this.lblFluegel0);
            this.pnlFluegel.Controls.Add(this.picFluegelBldinnen);
            this.pnlFluegel.Controls.Add(this.imgFluegelVerbund);
            this.pnlFluegel.Controls.Add(this.chkFluegel0);
            this.pnlFluegel.Controls.Add(this.cmdFluegelEinfg);
            this.pnlFluegel.Controls.Add(this.rahFluegelKante);
            this.pnlFluegel.Controls.Add(this.cmdFluegelKanteOk1);
            this.pnlFluegel.Controls.Add(this.cmdFluegelKanteOk0);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel5);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel4);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel3);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel2);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel1);
            this.pnlFluegel.Controls.Add(this.cmdF1Fluegel0);
            this.pnlFluegel.Controls.Add(this.livFluegel);
            this.pnlFluegel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlFluegel.Location = new System.Drawing.Point(0, 0);
            this.pnlFluegel.Name = "pnlFluegel";
            this.pnlFluegel.Size = new System.Drawing.Size(263, 458);
            this.pnlFluegel.TabIndex = 2;
            // 
            // lkFluegel
            // 
            this.lkFluegel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lkFluegel.AufbauToolbar = "5/1/5";
            this.lkFluegel.Imageliste = null;
            this.lkFluegel.Location = new System.Drawing.Point(3, 209);
            this.lkFluegel.Name = "lkFluegel";
            this.lkFluegel.Size = new System.Drawing.Size(255, 24);
            this.lkFluegel.TabIndex = 36;
            this.lkFluegel.TabStop = false;
            this.lkFluegel.Tag = "T000602/T000603/T000604/T000605/T000218";
            this.lkFluegel.Titel = "";
            // 
            // rahFluegelEinfg
            // 
            this.rahFluegelEinfg.Controls.Add(this.optFluegelEinfg1);
            this.rahFluegelEinfg.Controls.Add(this.optFluegelEinfg0);
            this.rahFluegelEinfg.Location = new System.Drawing.Point(3, 99);
            this.rahFluegelEinfg.Name = "rahFluegelEinfg";
            this.rahFluegelEinfg.Size = new System.Drawing.Size(164, 30);
            this.rahFluegelEinfg.TabIndex = 38;
            this.rahFluegelEinfg.TabStop = false;
            // 
            // optFluegelEinfg1
            // 
            this.optFluegelEinfg1.AutoSize = true;
            this.optFluegelEinfg1.Location = new System.Drawing.Point(91, 7);
            this.optFluegelEinfg1.Name = "optFluegelEinfg1";
            this.optFluegelEinfg1.Size = new System.Drawing.Size(59, 17);
            this.optFluegelEinfg1.TabIndex = 18;
            this.optFluegelEinfg1.TabStop = true;
            this.optFluegelEinfg1.Tag = "C000304";
            this.optFluegelEinfg1.Text = "Ändern";
            this.optFluegelEinfg1.UseVisualStyleBackColor = true;
            // 
            // optFluegelEinfg0
            // 
            this.optFluegelEinfg0.AutoSize = true;
            this.optFluegelEinfg0.Location = new System.Drawing.Point(5, 7);
            this.optFluegelEinfg0.Name = "optFluegelEinfg0";
            this.optFluegelEinfg0.Size = new System.Drawing.Size(79, 17);
            this.optFluegelEinfg0.TabIndex = 17;
            this.optFluegelEinfg0.TabStop = true;
            this.optFluegelEinfg0.Tag = "C000303";
            this.optFluegelEinfg0.Text = "Hinzufügen";
            this.optFluegelEinfg0.UseVisualStyleBackColor = true;
            // 
            // ediFluegel1
            // 
            this.ediFluegel1.Location = new System.Drawing.Point(117, 39);
            this.ediFluegel1.Name = "ediFluegel1";
            this.ediFluegel1.Size = new System.Drawing.Size(46, 20);
            this.ediFluegel1.TabIndex = 32;
            // 
            // ediFluegel2
            // 
            this.ediFluegel2.Location = new System.Drawing.Point(117, 63);
            this.ediFluegel2.Name = "ediFluegel2";
            this.ediFluegel2.Size = new System.Drawing.Size(33, 20);
            this.ediFluegel2.TabIndex = 34;
            // 
            // ediFluegel3
            // 
            this.ediFluegel3.Location = new System.Drawing.Point(38, 63);
            this.ediFluegel3.Name = "ediFluegel3";
            this.ediFluegel3.Size = new System.Drawing.Size(38, 20);
            this.ediFluegel3.TabIndex = 35;
            // 
            // ediFluegel0
            // 
            this.ediFluegel0.Location = new System.Drawing.Point(117, 15);
            this.ediFluegel0.Name = "ediFluegel0";
            this.ediFluegel0.Size = new System.Drawing.Size(19, 20);
            this.ediFluegel0.TabIndex = 31;
            // 
            // ediFluegel4
            // 
            this.ediFluegel4.Location = new System.Drawing.Point(53, 37);
            this.ediFluegel4.Name = "ediFluegel4";
            this.ediFluegel4.Size = new System.Drawing.Size(19, 20);
            this.ediFluegel4.TabIndex = 36;
            // 
            // ediFluegel5
            // 
            this.ediFluegel5.Location = new System.Drawing.Point(18, 37);
            this.ediFluegel5.Name = "ediFluegel5";
            this.ediFluegel5.Size = new System.Drawing.Size(19, 20);
            this.ediFluegel5.TabIndex = 37;
            // 
            // lblFluegel6
            // 
            this.lblFluegel6.AutoSize = true;
            this.lblFluegel6.Location = new System.Drawing.Point(72, 15);
            this.lblFluegel6.Name = "lblFluegel6";
            this.lblFluegel6.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel6.TabIndex = 28;
            this.lblFluegel6.Text = "Label7";
            // 
            // lblFluegel5
            // 
            this.lblFluegel5.AutoSize = true;
            this.lblFluegel5.Location = new System.Drawing.Point(63, 15);
            this.lblFluegel5.Name = "lblFluegel5";
            this.lblFluegel5.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel5.TabIndex = 27;
            this.lblFluegel5.Text = "Label7";
            // 
            // lblFluegel4
            // 
            this.lblFluegel4.AutoSize = true;
            this.lblFluegel4.Location = new System.Drawing.Point(50, 14);
            this.lblFluegel4.Name = "lblFluegel4";
            this.lblFluegel4.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel4.TabIndex = 26;
            this.lblFluegel4.Text = "Label5";
            // 
            // lblFluegel3
            // 
            this.lblFluegel3.AutoSize = true;
            this.lblFluegel3.Location = new System.Drawing.Point(37, 14);
            this.lblFluegel3.Name = "lblFluegel3";
            this.lblFluegel3.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel3.TabIndex = 25;
            this.lblFluegel3.Text = "Label4";
            // 
            // lblFluegel2
            // 
            this.lblFluegel2.AutoSize = true;
            this.lblFluegel2.Location = new System.Drawing.Point(27, 14);
            this.lblFluegel2.Name = "lblFluegel2";
            this.lblFluegel2.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel2.TabIndex = 24;
            this.lblFluegel2.Text = "Label3";
            // 
            // lblFluegel1
            // 
            this.lblFluegel1.AutoSize = true;
            this.lblFluegel1.Location = new System.Drawing.Point(18, 14);
            this.lblFluegel1.Name = "lblFluegel1";
            this.lblFluegel1.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel1.TabIndex = 23;
            this.lblFluegel1.Text = "Label2";
            // 
            // lblFluegel0
            // 
            this.lblFluegel0.AutoSize = true;
            this.lblFluegel0.Location = new System.Drawing.Point(7, 14);
            this.lblFluegel0.Name = "lblFluegel0";
            this.lblFluegel0.Size = new System.Drawing.Size(39, 13);
            this.lblFluegel0.TabIndex = 22;
            this.lblFluegel0.Text = "Label1";
            // 
            // picFluegelBldinnen
            // 
            this.picFluegelBldinnen.BackColor = System.Drawing.Color.White;
            this.picFluegelBldinnen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picFluegelBldinnen.Cursor = System.Windows.Forms.Cursors.Default;
            this.picFluegelBldinnen.DragIcon = null;
            this.picFluegelBldinnen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picFluegelBldinnen.DrawWidth = 1;
            this.picFluegelBldinnen.Location = new System.Drawing.Point(230, 32);
            this.picFluegelBldinnen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picFluegelBldinnen.Name = "picFluegelBldinnen";
            this.picFluegelBldinnen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picFluegelBldinnen.Selectable = false;
            this.picFluegelBldinnen.Size = new System.Drawing.Size(37, 38);
            this.picFluegelBldinnen.TabIndex = 21;
            this.picFluegelBldinnen.TabStop = false;
            this.picFluegelBldinnen.Tag = "";
            this.picFluegelBldinnen.TransformActive = false;
            this.picFluegelBldinnen.TransformOffset = 0D;
            this.picFluegelBldinnen.TransformOriginX = 0D;
            this.picFluegelBldinnen.TransformOriginY = 0D;
            this.picFluegelBldinnen.TransformScaleFactorFloat = 1F;
            // 
            // imgFluegelVerbund
            // 
            this.imgFluegelVerbund.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.imgFluegelVerbund.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgFluegelVerbund.DragIcon = null;
            this.imgFluegelVerbund.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgFluegelVerbund.DrawWidth = 1;
            this.imgFluegelVerbund.Location = new System.Drawing.Point(238, 3);
            this.imgFluegelVerbund.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgFluegelVerbund.Name = "imgFluegelVerbund";
            this.imgFluegelVerbund.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgFluegelVerbund.Selectable = false;
            this.imgFluegelVerbund.Size = new System.Drawing.Size(24, 20);
            this.imgFluegelVerbund.TabIndex = 20;
            this.imgFluegelVerbund.TabStop = false;
            this.imgFluegelVerbund.Tag = "";
            this.imgFluegelVerbund.TransformActive = false;
            this.imgFluegelVerbund.TransformOffset = 0D;
            this.imgFluegelVerbund.TransformOriginX = 0D;
            this.imgFluegelVerbund.TransformOriginY = 0D;
            this.imgFluegelVerbund.TransformScaleFactorFloat = 1F;
            // 
            // chkFluegel0
            // 
            this.chkFluegel0.AutoSize = true;
            this.chkFluegel0.Location = new System.Drawing.Point(156, 84);
            this.chkFluegel0.Name = "chkFluegel0";
            this.chkFluegel0.Size = new System.Drawing.Size(130, 17);
            this.chkFluegel0.TabIndex = 33;
            this.chkFluegel0.Tag = "C000217";
            this.chkFluegel0.Text = "&1 Ganzzahlig aufteilen";
            this.chkFluegel0.UseVisualStyleBackColor = true;
            // 
            // cmdFluegelEinfg
            // 
            this.cmdFluegelEinfg.Location = new System.Drawing.Point(183, 104);
            this.cmdFluegelEinfg.Name = "cmdFluegelEinfg";
            this.cmdFluegelEinfg.Size = new System.Drawing.Size(106, 25);
            this.cmdFluegelEinfg.TabIndex = 16;
            this.cmdFluegelEinfg.TabStop = false;
            this.cmdFluegelEinfg.Tag = "C000303";
            this.cmdFluegelEinfg.Text = "Hinzufügen";
            this.cmdFluegelEinfg.UseVisualStyleBackColor = true;
            // 
            // rahFluegelKante
            // 
            this.rahFluegelKante.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante5);
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante2);
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante4);
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante1);
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante3);
            this.rahFluegelKante.Controls.Add(this.lblFluegelKante0);
            this.rahFluegelKante.Location = new System.Drawing.Point(3, 130);
            this.rahFluegelKante.Name = "rahFluegelKante";
            this.rahFluegelKante.Size = new System.Drawing.Size(253, 41);
            this.rahFluegelKante.TabIndex = 15;
            this.rahFluegelKante.TabStop = false;
            this.rahFluegelKante.Tag = "C000216";
            this.rahFluegelKante.Text = "Aktuelle Übersicht Kantenübernahme";
            // 
            // lblFluegelKante5
            // 
            this.lblFluegelKante5.AutoSize = true;
            this.lblFluegelKante5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFluegelKante5.Location = new System.Drawing.Point(242, 20);
            this.lblFluegelKante5.Name = "lblFluegelKante5";
            this.lblFluegelKante5.Size = new System.Drawing.Size(39, 13);
            this.lblFluegelKante5.TabIndex = 5;
            this.lblFluegelKante5.Text = "100.5";
            // 
            // lblFluegelKante2
            // 
            this.lblFluegelKante2.AutoSize = true;
            this.lblFluegelKante2.Location = new System.Drawing.Point(186, 20);
            this.lblFluegelKante2.Name = "lblFluegelKante2";
            this.lblFluegelKante2.Size = new System.Drawing.Size(55, 13);
            this.lblFluegelKante2.TabIndex = 4;
            this.lblFluegelKante2.Tag = "C000215";
            this.lblFluegelKante2.Text = "Restbreite";
            // 
            // lblFluegelKante4
            // 
            this.lblFluegelKante4.AutoSize = true;
            this.lblFluegelKante4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFluegelKante4.Location = new System.Drawing.Point(144, 20);
            this.lblFluegelKante4.Name = "lblFluegelKante4";
            this.lblFluegelKante4.Size = new System.Drawing.Size(39, 13);
            this.lblFluegelKante4.TabIndex = 3;
            this.lblFluegelKante4.Text = "222.8";
            // 
            // lblFluegelKante1
            // 
            this.lblFluegelKante1.AutoSize = true;
            this.lblFluegelKante1.Location = new System.Drawing.Point(96, 20);
            this.lblFluegelKante1.Name = "lblFluegelKante1";
            this.lblFluegelKante1.Size = new System.Drawing.Size(44, 13);
            this.lblFluegelKante1.TabIndex = 2;
            this.lblFluegelKante1.Tag = "C000214";
            this.lblFluegelKante1.Text = "Istbreite";
            // 
            // lblFluegelKante3
            // 
            this.lblFluegelKante3.AutoSize = true;
            this.lblFluegelKante3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFluegelKante3.Location = new System.Drawing.Point(55, 20);
            this.lblFluegelKante3.Name = "lblFluegelKante3";
            this.lblFluegelKante3.Size = new System.Drawing.Size(39, 13);
            this.lblFluegelKante3.TabIndex = 1;
            this.lblFluegelKante3.Text = "300.5";
            // 
            // lblFluegelKante0
            // 
            this.lblFluegelKante0.AutoSize = true;
            this.lblFluegelKante0.Location = new System.Drawing.Point(4, 20);
            this.lblFluegelKante0.Name = "lblFluegelKante0";
            this.lblFluegelKante0.Size = new System.Drawing.Size(50, 13);
            this.lblFluegelKante0.TabIndex = 0;
            this.lblFluegelKante0.Tag = "C000213";
            this.lblFluegelKante0.Text = "Sollbreite";
            // 
            // cmdFluegelKanteOk1
            // 
            this.cmdFluegelKanteOk1.Location = new System.Drawing.Point(150, 177);
            this.cmdFluegelKanteOk1.Name = "cmdFluegelKanteOk1";
            this.cmdFluegelKanteOk1.Size = new System.Drawing.Size(111, 24);
            this.cmdFluegelKanteOk1.TabIndex = 14;
            this.cmdFluegelKanteOk1.Tag = "C000302";
            this.cmdFluegelKanteOk1.Text = "&Abbrechen";
            this.cmdFluegelKanteOk1.UseVisualStyleBackColor = true;
            // 
            // cmdFluegelKanteOk0
            // 
            this.cmdFluegelKanteOk0.Location = new System.Drawing.Point(19, 177);
            this.cmdFluegelKanteOk0.Name = "cmdFluegelKanteOk0";
            this.cmdFluegelKanteOk0.Size = new System.Drawing.Size(111, 24);
            this.cmdFluegelKanteOk0.TabIndex = 13;
            this.cmdFluegelKanteOk0.Tag = "C000301";
            this.cmdFluegelKanteOk0.Text = "&Ok";
            this.cmdFluegelKanteOk0.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel5
            // 
            this.cmdF1Fluegel5.Location = new System.Drawing.Point(200, 51);
            this.cmdF1Fluegel5.Name = "cmdF1Fluegel5";
            this.cmdF1Fluegel5.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel5.TabIndex = 6;
            this.cmdF1Fluegel5.TabStop = false;
            this.cmdF1Fluegel5.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel4
            // 
            this.cmdF1Fluegel4.Location = new System.Drawing.Point(169, 51);
            this.cmdF1Fluegel4.Name = "cmdF1Fluegel4";
            this.cmdF1Fluegel4.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel4.TabIndex = 5;
            this.cmdF1Fluegel4.TabStop = false;
            this.cmdF1Fluegel4.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel3
            // 
            this.cmdF1Fluegel3.Location = new System.Drawing.Point(200, 28);
            this.cmdF1Fluegel3.Name = "cmdF1Fluegel3";
            this.cmdF1Fluegel3.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel3.TabIndex = 4;
            this.cmdF1Fluegel3.TabStop = false;
            this.cmdF1Fluegel3.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel2
            // 
            this.cmdF1Fluegel2.Location = new System.Drawing.Point(169, 28);
            this.cmdF1Fluegel2.Name = "cmdF1Fluegel2";
            this.cmdF1Fluegel2.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel2.TabIndex = 3;
            this.cmdF1Fluegel2.TabStop = false;
            this.cmdF1Fluegel2.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel1
            // 
            this.cmdF1Fluegel1.Location = new System.Drawing.Point(200, 5);
            this.cmdF1Fluegel1.Name = "cmdF1Fluegel1";
            this.cmdF1Fluegel1.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel1.TabIndex = 2;
            this.cmdF1Fluegel1.TabStop = false;
            this.cmdF1Fluegel1.UseVisualStyleBackColor = true;
            // 
            // cmdF1Fluegel0
            // 
            this.cmdF1Fluegel0.Location = new System.Drawing.Point(169, 5);
            this.cmdF1Fluegel0.Name = "cmdF1Fluegel0";
            this.cmdF1Fluegel0.Size = new System.Drawing.Size(22, 22);
            this.cmdF1Fluegel0.TabIndex = 1;
            this.cmdF1Fluegel0.TabStop = false;
            this.cmdF1Fluegel0.UseVisualStyleBackColor = true;
            // 
            // livFluegel
            // 
            this.livFluegel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.livFluegel.FullRowSelect = true;
            this.livFluegel.GridLines = true;
            this.livFluegel.HideSelection = false;
            this.livFluegel.Location = new System.Drawing.Point(3, 240);
            this.livFluegel.Name = "livFluegel";
            this.livFluegel.Size = new System.Drawing.Size(256, 215);
            this.livFluegel.TabIndex = 0;
            this.livFluegel.UseCompatibleStateImageBehavior = false;
            this.livFluegel.View = System.Windows.Forms.View.Details;
            // 
            // chkFluegel1
            // 
            this.chkFluegel1.AutoSize = true;
            this.chkFluegel1.Location = new System.Drawing.Point(85, 91);
            this.chkFluegel1.Name = "chkFluegel1";
            this.chkFluegel1.Size = new System.Drawing.Size(51, 17);
            this.chkFluegel1.TabIndex = 39;
            this.chkFluegel1.Text = "Kapp";
            this.chkFluegel1.UseVisualStyleBackColor = true;
            // 
            // PanelFluegel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlFluegel);
            this.Name = "PanelFluegel";
            this.Size = new System.Drawing.Size(263, 458);
            this.Tag = "C000212";
            this.pnlFluegel.ResumeLayout(false);
            this.pnlFluegel.PerformLayout();
            this.rahFluegelEinfg.ResumeLayout(false);
            this.rahFluegelEinfg.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picFluegelBldinnen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imgFluegelVerbund)).EndInit();
            this.rahFluegelKante.ResumeLayout(false);
            this.rahFluegelKante.PerformLayout();
            this.ResumeLayout(false);

		}
		internal System.Windows.Forms.Panel pnlFluegel;
		public Telbetra.Construction.Design.Controls.ListenKopf lkFluegel;
		public System.Windows.Forms.GroupBox rahFluegelEinfg;
		internal System.Windows.Forms.RadioButton optFluegelEinfg1;
		internal System.Windows.Forms.RadioButton optFluegelEinfg0;
		internal System.Windows.Forms.TextBox ediFluegel1;
		internal System.Windows.Forms.TextBox ediFluegel2;
		internal System.Windows.Forms.TextBox ediFluegel3;
		internal System.Windows.Forms.TextBox ediFluegel0;
		internal System.Windows.Forms.TextBox ediFluegel4;
		internal System.Windows.Forms.TextBox ediFluegel5;
		internal System.Windows.Forms.Label lblFluegel6;
		internal System.Windows.Forms.Label lblFluegel5;
		internal System.Windows.Forms.Label lblFluegel4;
		internal System.Windows.Forms.Label lblFluegel3;
		internal System.Windows.Forms.Label lblFluegel2;
		internal System.Windows.Forms.Label lblFluegel1;
		internal System.Windows.Forms.Label lblFluegel0;
		public Telbetra.Construction.Design.Controls.PictureBox picFluegelBldinnen;
		public Telbetra.Construction.Design.Controls.PictureBox imgFluegelVerbund;
		internal System.Windows.Forms.CheckBox chkFluegel1;
		internal System.Windows.Forms.CheckBox chkFluegel0;
		public System.Windows.Forms.Button cmdFluegelEinfg;
		public System.Windows.Forms.GroupBox rahFluegelKante;
		internal System.Windows.Forms.Label lblFluegelKante5;
		internal System.Windows.Forms.Label lblFluegelKante2;
		internal System.Windows.Forms.Label lblFluegelKante4;
		internal System.Windows.Forms.Label lblFluegelKante1;
		internal System.Windows.Forms.Label lblFluegelKante3;
		internal System.Windows.Forms.Label lblFluegelKante0;
		internal System.Windows.Forms.Button cmdFluegelKanteOk1;
		internal System.Windows.Forms.Button cmdFluegelKanteOk0;
		internal System.Windows.Forms.Button cmdF1Fluegel5;
		internal System.Windows.Forms.Button cmdF1Fluegel4;
		internal System.Windows.Forms.Button cmdF1Fluegel3;
		internal System.Windows.Forms.Button cmdF1Fluegel2;
		internal System.Windows.Forms.Button cmdF1Fluegel1;
		internal System.Windows.Forms.Button cmdF1Fluegel0;
		public Telbetra.Construction.Design.Controls.ListView livFluegel;
		#endregion
	}
}
