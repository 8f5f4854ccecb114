using Telbetra.Framework.Interop.Mfc;
using System;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;
using PictureBox = Telbetra.Construction.Design.Controls.PictureBox;
using ListView = Telbetra.Construction.Design.Controls.ListView;


namespace Telbetra.Construction.Design.Forms
{
    public class PanelAnbaute : UserControl, UI.Interop.IPanel
    {
        private UI.Interop.INativeUserInterface m_NativeUserInterface;

        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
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
            this.pnlAnbaute = new System.Windows.Forms.Panel();
            this.lkRolladen = new ListenKopf();
            this.ediRolladen10 = new System.Windows.Forms.TextBox();
            this.ediRolladen9 = new System.Windows.Forms.TextBox();
            this.ediRolladen8 = new System.Windows.Forms.TextBox();
            this.ediRolladen7 = new System.Windows.Forms.TextBox();
            this.ediRolladen6 = new System.Windows.Forms.TextBox();
            this.ediRolladen5 = new System.Windows.Forms.TextBox();
            this.ediRolladen4 = new System.Windows.Forms.TextBox();
            this.ediRolladen3 = new System.Windows.Forms.TextBox();
            this.ediRolladen2 = new System.Windows.Forms.TextBox();
            this.ediRolladen1 = new System.Windows.Forms.TextBox();
            this.ediRolladen0 = new System.Windows.Forms.TextBox();
            this.picRolladen = new PictureBox();
            this.lblRolladen14 = new System.Windows.Forms.Label();
            this.lblRolladen13 = new System.Windows.Forms.Label();
            this.lblRolladen12 = new System.Windows.Forms.Label();
            this.lblRolladen11 = new System.Windows.Forms.Label();
            this.lblRolladen10 = new System.Windows.Forms.Label();
            this.lblRolladen9 = new System.Windows.Forms.Label();
            this.lblRolladen8 = new System.Windows.Forms.Label();
            this.lblRolladen7 = new System.Windows.Forms.Label();
            this.lblRolladen6 = new System.Windows.Forms.Label();
            this.lblRolladen5 = new System.Windows.Forms.Label();
            this.lblRolladen4 = new System.Windows.Forms.Label();
            this.lblRolladen3 = new System.Windows.Forms.Label();
            this.lblRolladen2 = new System.Windows.Forms.Label();
            this.lblRolladen1 = new System.Windows.Forms.Label();
            this.lblRolladen0 = new System.Windows.Forms.Label();
            this.chkRolladen0 = new System.Windows.Forms.CheckBox();
            this.rahRolladenBezug = new System.Windows.Forms.GroupBox();
            this.optRolladenBezug1 = new System.Windows.Forms.RadioButton();
            this.optRolladenBezug0 = new System.Windows.Forms.RadioButton();
            this.imgRolladen = new PictureBox();
            this.livRolladen = new ListView();
            this.livRolladen0 = new System.Windows.Forms.ColumnHeader();
            this.cmdF1Rolladen7 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen6 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen5 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen4 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen3 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen2 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen1 = new System.Windows.Forms.Button();
            this.cmdF1Rolladen0 = new System.Windows.Forms.Button();
            this.pnlAnbaute.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picRolladen)).BeginInit();
            this.rahRolladenBezug.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgRolladen)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlAnbaute
            // 
            this.pnlAnbaute.Controls.Add(this.lkRolladen);
            this.pnlAnbaute.Controls.Add(this.ediRolladen10);
            this.pnlAnbaute.Controls.Add(this.ediRolladen9);
            this.pnlAnbaute.Controls.Add(this.ediRolladen8);
            this.pnlAnbaute.Controls.Add(this.ediRolladen7);
            this.pnlAnbaute.Controls.Add(this.ediRolladen6);
            this.pnlAnbaute.Controls.Add(this.ediRolladen5);
            this.pnlAnbaute.Controls.Add(this.ediRolladen4);
            this.pnlAnbaute.Controls.Add(this.ediRolladen3);
            this.pnlAnbaute.Controls.Add(this.ediRolladen2);
            this.pnlAnbaute.Controls.Add(this.ediRolladen1);
            this.pnlAnbaute.Controls.Add(this.ediRolladen0);
            this.pnlAnbaute.Controls.Add(this.picRolladen);
            this.pnlAnbaute.Controls.Add(this.lblRolladen14);
            this.pnlAnbaute.Controls.Add(this.lblRolladen13);
            this.pnlAnbaute.Controls.Add(this.lblRolladen12);
            this.pnlAnbaute.Controls.Add(this.lblRolladen11);
            this.pnlAnbaute.Controls.Add(this.lblRolladen10);
            this.pnlAnbaute.Controls.Add(this.lblRolladen9);
            this.pnlAnbaute.Controls.Add(this.lblRolladen8);
            this.pnlAnbaute.Controls.Add(this.lblRolladen7);
            this.pnlAnbaute.Controls.Add(this.lblRolladen6);
            this.pnlAnbaute.Controls.Add(this.lblRolladen5);
            this.pnlAnbaute.Controls.Add(this.lblRolladen4);
            this.pnlAnbaute.Controls.Add(this.lblRolladen3);
            this.pnlAnbaute.Controls.Add(this.lblRolladen2);
            this.pnlAnbaute.Controls.Add(this.lblRolladen1);
            this.pnlAnbaute.Controls.Add(this.lblRolladen0);
            this.pnlAnbaute.Controls.Add(this.chkRolladen0);
            this.pnlAnbaute.Controls.Add(this.rahRolladenBezug);
            this.pnlAnbaute.Controls.Add(this.imgRolladen);
            this.pnlAnbaute.Controls.Add(this.livRolladen);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen7);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen6);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen5);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen4);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen3);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen2);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen1);
            this.pnlAnbaute.Controls.Add(this.cmdF1Rolladen0);
            this.pnlAnbaute.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlAnbaute.Location = new System.Drawing.Point(0, 0);
            this.pnlAnbaute.Name = "pnlAnbaute";
            this.pnlAnbaute.Size = new System.Drawing.Size(368, 522);
            this.pnlAnbaute.TabIndex = 2;
            // 
            // lkRolladen
            // 
            this.lkRolladen.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lkRolladen.AufbauToolbar = "5/1/5";
            this.lkRolladen.Imageliste = null;
            this.lkRolladen.Location = new System.Drawing.Point(2, 313);
            this.lkRolladen.Name = "lkRolladen";
            this.lkRolladen.Size = new System.Drawing.Size(362, 24);
            this.lkRolladen.TabIndex = 45;
            this.lkRolladen.TabStop = false;
            this.lkRolladen.Tag = "T000602/T000603/T000604/T000605/T000218";
            this.lkRolladen.Titel = "";
            // 
            // ediRolladen10
            // 
            this.ediRolladen10.Location = new System.Drawing.Point(131, 182);
            this.ediRolladen10.Name = "ediRolladen10";
            this.ediRolladen10.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen10.TabIndex = 44;
            // 
            // ediRolladen9
            // 
            this.ediRolladen9.Location = new System.Drawing.Point(101, 182);
            this.ediRolladen9.Name = "ediRolladen9";
            this.ediRolladen9.Size = new System.Drawing.Size(24, 20);
            this.ediRolladen9.TabIndex = 43;
            // 
            // ediRolladen8
            // 
            this.ediRolladen8.Location = new System.Drawing.Point(67, 182);
            this.ediRolladen8.Name = "ediRolladen8";
            this.ediRolladen8.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen8.TabIndex = 42;
            // 
            // ediRolladen7
            // 
            this.ediRolladen7.Location = new System.Drawing.Point(35, 182);
            this.ediRolladen7.Name = "ediRolladen7";
            this.ediRolladen7.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen7.TabIndex = 41;
            // 
            // ediRolladen6
            // 
            this.ediRolladen6.Location = new System.Drawing.Point(5, 182);
            this.ediRolladen6.Name = "ediRolladen6";
            this.ediRolladen6.Size = new System.Drawing.Size(24, 20);
            this.ediRolladen6.TabIndex = 40;
            // 
            // ediRolladen5
            // 
            this.ediRolladen5.Location = new System.Drawing.Point(163, 156);
            this.ediRolladen5.Name = "ediRolladen5";
            this.ediRolladen5.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen5.TabIndex = 39;
            // 
            // ediRolladen4
            // 
            this.ediRolladen4.Location = new System.Drawing.Point(131, 156);
            this.ediRolladen4.Name = "ediRolladen4";
            this.ediRolladen4.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen4.TabIndex = 38;
            // 
            // ediRolladen3
            // 
            this.ediRolladen3.Location = new System.Drawing.Point(101, 156);
            this.ediRolladen3.Name = "ediRolladen3";
            this.ediRolladen3.Size = new System.Drawing.Size(24, 20);
            this.ediRolladen3.TabIndex = 37;
            // 
            // ediRolladen2
            // 
            this.ediRolladen2.Location = new System.Drawing.Point(67, 156);
            this.ediRolladen2.Name = "ediRolladen2";
            this.ediRolladen2.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen2.TabIndex = 36;
            // 
            // ediRolladen1
            // 
            this.ediRolladen1.Location = new System.Drawing.Point(35, 156);
            this.ediRolladen1.Name = "ediRolladen1";
            this.ediRolladen1.Size = new System.Drawing.Size(26, 20);
            this.ediRolladen1.TabIndex = 35;
            // 
            // ediRolladen0
            // 
            this.ediRolladen0.Location = new System.Drawing.Point(5, 156);
            this.ediRolladen0.Name = "ediRolladen0";
            this.ediRolladen0.Size = new System.Drawing.Size(24, 20);
            this.ediRolladen0.TabIndex = 34;
            // 
            // picRolladen
            // 
            this.picRolladen.Cursor = System.Windows.Forms.Cursors.Default;
            this.picRolladen.DragIcon = null;
            this.picRolladen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picRolladen.DrawWidth = 1;
            this.picRolladen.Location = new System.Drawing.Point(240, 20);
            this.picRolladen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picRolladen.Name = "picRolladen";
            this.picRolladen.Selectable = false;
            this.picRolladen.Size = new System.Drawing.Size(50, 54);
            this.picRolladen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picRolladen.TabIndex = 33;
            this.picRolladen.TabStop = false;
            this.picRolladen.Tag = "";
            this.picRolladen.TransformActive = false;
            this.picRolladen.TransformOriginX = ((double)(0.0));
            this.picRolladen.TransformOriginY = ((double)(0.0));
            this.picRolladen.TransformScaleFactorFloat = 1F;
            // 
            // lblRolladen14
            // 
            this.lblRolladen14.AutoSize = true;
            this.lblRolladen14.Location = new System.Drawing.Point(104, 62);
            this.lblRolladen14.Name = "lblRolladen14";
            this.lblRolladen14.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen14.TabIndex = 32;
            this.lblRolladen14.Text = "Label15";
            // 
            // lblRolladen13
            // 
            this.lblRolladen13.AutoSize = true;
            this.lblRolladen13.Location = new System.Drawing.Point(104, 49);
            this.lblRolladen13.Name = "lblRolladen13";
            this.lblRolladen13.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen13.TabIndex = 31;
            this.lblRolladen13.Text = "Label16";
            // 
            // lblRolladen12
            // 
            this.lblRolladen12.AutoSize = true;
            this.lblRolladen12.Location = new System.Drawing.Point(104, 36);
            this.lblRolladen12.Name = "lblRolladen12";
            this.lblRolladen12.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen12.TabIndex = 30;
            this.lblRolladen12.Text = "Label17";
            // 
            // lblRolladen11
            // 
            this.lblRolladen11.AutoSize = true;
            this.lblRolladen11.Location = new System.Drawing.Point(104, 23);
            this.lblRolladen11.Name = "lblRolladen11";
            this.lblRolladen11.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen11.TabIndex = 29;
            this.lblRolladen11.Text = "Label18";
            // 
            // lblRolladen10
            // 
            this.lblRolladen10.AutoSize = true;
            this.lblRolladen10.Location = new System.Drawing.Point(104, 10);
            this.lblRolladen10.Name = "lblRolladen10";
            this.lblRolladen10.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen10.TabIndex = 28;
            this.lblRolladen10.Text = "Label19";
            // 
            // lblRolladen9
            // 
            this.lblRolladen9.AutoSize = true;
            this.lblRolladen9.Location = new System.Drawing.Point(53, 62);
            this.lblRolladen9.Name = "lblRolladen9";
            this.lblRolladen9.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen9.TabIndex = 27;
            this.lblRolladen9.Text = "Label10";
            // 
            // lblRolladen8
            // 
            this.lblRolladen8.AutoSize = true;
            this.lblRolladen8.Location = new System.Drawing.Point(53, 49);
            this.lblRolladen8.Name = "lblRolladen8";
            this.lblRolladen8.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen8.TabIndex = 26;
            this.lblRolladen8.Text = "Label11";
            // 
            // lblRolladen7
            // 
            this.lblRolladen7.AutoSize = true;
            this.lblRolladen7.Location = new System.Drawing.Point(53, 36);
            this.lblRolladen7.Name = "lblRolladen7";
            this.lblRolladen7.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen7.TabIndex = 25;
            this.lblRolladen7.Text = "Label12";
            // 
            // lblRolladen6
            // 
            this.lblRolladen6.AutoSize = true;
            this.lblRolladen6.Location = new System.Drawing.Point(53, 23);
            this.lblRolladen6.Name = "lblRolladen6";
            this.lblRolladen6.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen6.TabIndex = 24;
            this.lblRolladen6.Text = "Label13";
            // 
            // lblRolladen5
            // 
            this.lblRolladen5.AutoSize = true;
            this.lblRolladen5.Location = new System.Drawing.Point(53, 10);
            this.lblRolladen5.Name = "lblRolladen5";
            this.lblRolladen5.Size = new System.Drawing.Size(45, 13);
            this.lblRolladen5.TabIndex = 23;
            this.lblRolladen5.Text = "Label14";
            // 
            // lblRolladen4
            // 
            this.lblRolladen4.AutoSize = true;
            this.lblRolladen4.Location = new System.Drawing.Point(8, 62);
            this.lblRolladen4.Name = "lblRolladen4";
            this.lblRolladen4.Size = new System.Drawing.Size(39, 13);
            this.lblRolladen4.TabIndex = 22;
            this.lblRolladen4.Text = "Label9";
            // 
            // lblRolladen3
            // 
            this.lblRolladen3.AutoSize = true;
            this.lblRolladen3.Location = new System.Drawing.Point(8, 49);
            this.lblRolladen3.Name = "lblRolladen3";
            this.lblRolladen3.Size = new System.Drawing.Size(39, 13);
            this.lblRolladen3.TabIndex = 21;
            this.lblRolladen3.Text = "Label8";
            // 
            // lblRolladen2
            // 
            this.lblRolladen2.AutoSize = true;
            this.lblRolladen2.Location = new System.Drawing.Point(8, 36);
            this.lblRolladen2.Name = "lblRolladen2";
            this.lblRolladen2.Size = new System.Drawing.Size(39, 13);
            this.lblRolladen2.TabIndex = 20;
            this.lblRolladen2.Text = "Label7";
            // 
            // lblRolladen1
            // 
            this.lblRolladen1.AutoSize = true;
            this.lblRolladen1.Location = new System.Drawing.Point(8, 23);
            this.lblRolladen1.Name = "lblRolladen1";
            this.lblRolladen1.Size = new System.Drawing.Size(65, 13);
            this.lblRolladen1.TabIndex = 19;
            this.lblRolladen1.Text = "lblRolladen1";
            // 
            // lblRolladen0
            // 
            this.lblRolladen0.AutoSize = true;
            this.lblRolladen0.Location = new System.Drawing.Point(8, 10);
            this.lblRolladen0.Name = "lblRolladen0";
            this.lblRolladen0.Size = new System.Drawing.Size(39, 13);
            this.lblRolladen0.TabIndex = 18;
            this.lblRolladen0.Text = "Label5";
            // 
            // chkRolladen0
            // 
            this.chkRolladen0.AutoSize = true;
            this.chkRolladen0.Location = new System.Drawing.Point(3, 286);
            this.chkRolladen0.Name = "chkRolladen0";
            this.chkRolladen0.Size = new System.Drawing.Size(151, 17);
            this.chkRolladen0.TabIndex = 45;
            this.chkRolladen0.Text = "doppelte Führungsschiene";
            this.chkRolladen0.UseVisualStyleBackColor = true;
            // 
            // rahRolladenBezug
            // 
            this.rahRolladenBezug.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rahRolladenBezug.Controls.Add(this.optRolladenBezug1);
            this.rahRolladenBezug.Controls.Add(this.optRolladenBezug0);
            this.rahRolladenBezug.Location = new System.Drawing.Point(2, 94);
            this.rahRolladenBezug.Name = "rahRolladenBezug";
            this.rahRolladenBezug.Size = new System.Drawing.Size(362, 70);
            this.rahRolladenBezug.TabIndex = 11;
            this.rahRolladenBezug.TabStop = false;
            this.rahRolladenBezug.Tag = "C001502";
            this.rahRolladenBezug.Text = "Maßbezug Kasten";
            // 
            // optRolladenBezug1
            // 
            this.optRolladenBezug1.AutoSize = true;
            this.optRolladenBezug1.Location = new System.Drawing.Point(9, 41);
            this.optRolladenBezug1.Name = "optRolladenBezug1";
            this.optRolladenBezug1.Size = new System.Drawing.Size(129, 17);
            this.optRolladenBezug1.TabIndex = 1;
            this.optRolladenBezug1.TabStop = true;
            this.optRolladenBezug1.Tag = "C001504";
            this.optRolladenBezug1.Text = "innerhalb Vermassung";
            this.optRolladenBezug1.UseVisualStyleBackColor = true;
            // 
            // optRolladenBezug0
            // 
            this.optRolladenBezug0.AutoSize = true;
            this.optRolladenBezug0.Location = new System.Drawing.Point(9, 18);
            this.optRolladenBezug0.Name = "optRolladenBezug0";
            this.optRolladenBezug0.Size = new System.Drawing.Size(133, 17);
            this.optRolladenBezug0.TabIndex = 0;
            this.optRolladenBezug0.TabStop = true;
            this.optRolladenBezug0.Tag = "C001503";
            this.optRolladenBezug0.Text = "außerhalb Vermassung";
            this.optRolladenBezug0.UseVisualStyleBackColor = true;
            // 
            // imgRolladen
            // 
            this.imgRolladen.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.imgRolladen.Cursor = System.Windows.Forms.Cursors.Default;
            this.imgRolladen.DragIcon = null;
            this.imgRolladen.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.imgRolladen.DrawWidth = 1;
            this.imgRolladen.Location = new System.Drawing.Point(181, 12);
            this.imgRolladen.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.imgRolladen.Name = "imgRolladen";
            this.imgRolladen.Selectable = false;
            this.imgRolladen.Size = new System.Drawing.Size(108, 37);
            this.imgRolladen.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.imgRolladen.TabIndex = 10;
            this.imgRolladen.TabStop = false;
            this.imgRolladen.Tag = "";
            this.imgRolladen.TransformActive = false;
            this.imgRolladen.TransformOriginX = ((double)(0.0));
            this.imgRolladen.TransformOriginY = ((double)(0.0));
            this.imgRolladen.TransformScaleFactorFloat = 1F;
            this.imgRolladen.SizeMode = PictureBoxSizeMode.CenterImage;
            this.imgRolladen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            // 
            // livRolladen
            // 
            this.livRolladen.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.livRolladen.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.livRolladen0});
            this.livRolladen.FullRowSelect = true;
            this.livRolladen.GridLines = true;
            this.livRolladen.HideSelection = false;
            this.livRolladen.Location = new System.Drawing.Point(2, 339);
            this.livRolladen.Name = "livRolladen";
            this.livRolladen.Size = new System.Drawing.Size(362, 182);
            this.livRolladen.TabIndex = 46;
            this.livRolladen.UseCompatibleStateImageBehavior = false;
            this.livRolladen.View = System.Windows.Forms.View.Details;
            // 
            // livRolladen0
            // 
            this.livRolladen0.Text = "";
            // 
            // cmdF1Rolladen7
            // 
            this.cmdF1Rolladen7.Location = new System.Drawing.Point(227, 255);
            this.cmdF1Rolladen7.Name = "cmdF1Rolladen7";
            this.cmdF1Rolladen7.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen7.TabIndex = 7;
            this.cmdF1Rolladen7.TabStop = false;
            this.cmdF1Rolladen7.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen6
            // 
            this.cmdF1Rolladen6.Location = new System.Drawing.Point(195, 255);
            this.cmdF1Rolladen6.Name = "cmdF1Rolladen6";
            this.cmdF1Rolladen6.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen6.TabIndex = 6;
            this.cmdF1Rolladen6.TabStop = false;
            this.cmdF1Rolladen6.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen5
            // 
            this.cmdF1Rolladen5.Location = new System.Drawing.Point(163, 255);
            this.cmdF1Rolladen5.Name = "cmdF1Rolladen5";
            this.cmdF1Rolladen5.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen5.TabIndex = 5;
            this.cmdF1Rolladen5.TabStop = false;
            this.cmdF1Rolladen5.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen4
            // 
            this.cmdF1Rolladen4.Location = new System.Drawing.Point(131, 255);
            this.cmdF1Rolladen4.Name = "cmdF1Rolladen4";
            this.cmdF1Rolladen4.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen4.TabIndex = 4;
            this.cmdF1Rolladen4.TabStop = false;
            this.cmdF1Rolladen4.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen3
            // 
            this.cmdF1Rolladen3.Location = new System.Drawing.Point(99, 255);
            this.cmdF1Rolladen3.Name = "cmdF1Rolladen3";
            this.cmdF1Rolladen3.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen3.TabIndex = 3;
            this.cmdF1Rolladen3.TabStop = false;
            this.cmdF1Rolladen3.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen2
            // 
            this.cmdF1Rolladen2.Location = new System.Drawing.Point(67, 255);
            this.cmdF1Rolladen2.Name = "cmdF1Rolladen2";
            this.cmdF1Rolladen2.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen2.TabIndex = 2;
            this.cmdF1Rolladen2.TabStop = false;
            this.cmdF1Rolladen2.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen1
            // 
            this.cmdF1Rolladen1.Location = new System.Drawing.Point(35, 255);
            this.cmdF1Rolladen1.Name = "cmdF1Rolladen1";
            this.cmdF1Rolladen1.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen1.TabIndex = 1;
            this.cmdF1Rolladen1.TabStop = false;
            this.cmdF1Rolladen1.UseVisualStyleBackColor = true;
            // 
            // cmdF1Rolladen0
            // 
            this.cmdF1Rolladen0.Location = new System.Drawing.Point(3, 255);
            this.cmdF1Rolladen0.Name = "cmdF1Rolladen0";
            this.cmdF1Rolladen0.Size = new System.Drawing.Size(26, 23);
            this.cmdF1Rolladen0.TabIndex = 0;
            this.cmdF1Rolladen0.TabStop = false;
            this.cmdF1Rolladen0.UseVisualStyleBackColor = true;
            // 
            // PanelAnbaute
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlAnbaute);
            this.Name = "PanelAnbaute";
            this.Size = new System.Drawing.Size(368, 522);
            this.Tag = "C001501";
            this.pnlAnbaute.ResumeLayout(false);
            this.pnlAnbaute.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picRolladen)).EndInit();
            this.rahRolladenBezug.ResumeLayout(false);
            this.rahRolladenBezug.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imgRolladen)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Panel pnlAnbaute;
        public ListenKopf lkRolladen;
        internal System.Windows.Forms.TextBox ediRolladen10;
        internal System.Windows.Forms.TextBox ediRolladen9;
        internal System.Windows.Forms.TextBox ediRolladen8;
        internal System.Windows.Forms.TextBox ediRolladen7;
        internal System.Windows.Forms.TextBox ediRolladen6;
        internal System.Windows.Forms.TextBox ediRolladen5;
        internal System.Windows.Forms.TextBox ediRolladen4;
        internal System.Windows.Forms.TextBox ediRolladen3;
        internal System.Windows.Forms.TextBox ediRolladen2;
        internal System.Windows.Forms.TextBox ediRolladen1;
        internal System.Windows.Forms.TextBox ediRolladen0;
        public PictureBox picRolladen;
        internal System.Windows.Forms.Label lblRolladen14;
        internal System.Windows.Forms.Label lblRolladen13;
        internal System.Windows.Forms.Label lblRolladen12;
        internal System.Windows.Forms.Label lblRolladen11;
        internal System.Windows.Forms.Label lblRolladen10;
        internal System.Windows.Forms.Label lblRolladen9;
        internal System.Windows.Forms.Label lblRolladen8;
        internal System.Windows.Forms.Label lblRolladen7;
        internal System.Windows.Forms.Label lblRolladen6;
        internal System.Windows.Forms.Label lblRolladen5;
        internal System.Windows.Forms.Label lblRolladen4;
        internal System.Windows.Forms.Label lblRolladen3;
        internal System.Windows.Forms.Label lblRolladen2;
        internal System.Windows.Forms.Label lblRolladen1;
        internal System.Windows.Forms.Label lblRolladen0;
        internal System.Windows.Forms.CheckBox chkRolladen0;
        public System.Windows.Forms.GroupBox rahRolladenBezug;
        internal System.Windows.Forms.RadioButton optRolladenBezug1;
        internal System.Windows.Forms.RadioButton optRolladenBezug0;
        public PictureBox imgRolladen;
        public ListView livRolladen;
        internal ColumnHeader livRolladen0;
        internal Button cmdF1Rolladen7;
        internal Button cmdF1Rolladen6;
        internal Button cmdF1Rolladen5;
        internal Button cmdF1Rolladen4;
        internal Button cmdF1Rolladen3;
        internal Button cmdF1Rolladen2;
        internal Button cmdF1Rolladen1;
        internal Button cmdF1Rolladen0;
        #region IPanel

        public PanelAnbaute()
        {
            InitializeComponent();
            this.BackColor = AfxGlobalData.ColorBarFace;
        }

        public UI.Interop.INativeUserInterface NativeUserInterface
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

        public void Create(UI.Interop.INativeUserInterface nativeUserInterface)
        {
            NativeUserInterface = nativeUserInterface;
        }

        public override string Text
        {
            get { return base.Text; }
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
    }
}
