/*
 * Modal dialog that collects a short and a long name before saving, and shows a preview of the
 * entry being saved. A caller passes a field number and an index to SpeichernEspFormOk, which
 * blocks in ShowDialog and then hands back the entered texts and whether Ok was accepted. Ok only
 * closes the dialog once the ESP_FormNameOk callback accepts the name; otherwise the dialog stays
 * open. Every paint of the preview briefly overwrites global display parameters and switches in
 * Publicg, draws through BILD_darstellen, and then restores them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design;
using Telbetra.Construction.Types;
using Telbetra.Framework.Debugging;
using Telbetra.Framework.Debugging.Trace;
using Telbetra.Framework.Error;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Framework.Win32.User32;

namespace Telbetra.Construction.Design.Forms
{
    public class frmEspFormSave : DialogBase
    {
        /// <summary>
        /// Holds a copy of the global display parameters taken at the start of each paint, so they
        /// can be put back once the preview is drawn.
        /// </summary>
        private DarstellungsParameter mtDarstPar = new DarstellungsParameter();
        private bool mbOk = false;
        /// <summary>
        /// Keeps the user's filled-profile setting while the paint handler forces it off.
        /// </summary>
        private bool mbGefuellteProfile = false;
        private short miSprFeld = 0;
        private short miIdxBen = 0;
        private string msName = "";
        private string msBez = "";

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblEspFormName;
        private System.Windows.Forms.Label lblEspFormBez;
        private System.Windows.Forms.TextBox ediEspFormName;
        private System.Windows.Forms.TextBox ediEspFormBez;
        private Telbetra.Construction.Design.Controls.PictureBox picEspForm;
        private System.Windows.Forms.Button cmdEspFormOk;
        private System.Windows.Forms.Button cmdEspFormEsc;

        #region Dispose
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                    picEspForm.Dispose();
                }
            }
            base.Dispose(Disposing);
        }
        #endregion

        #region Construction
        public frmEspFormSave()
        {
            InitializeComponent();
            return;
        }
        #endregion

        #region Designer
        private void InitializeComponent()
        {
            this.lblEspFormName = new System.Windows.Forms.Label();
            this.lblEspFormBez = new System.Windows.Forms.Label();
            this.ediEspFormName = new System.Windows.Forms.TextBox();
            this.ediEspFormBez = new System.Windows.Forms.TextBox();
            this.picEspForm = new Telbetra.Construction.Design.Controls.PictureBox();
            this.cmdEspFormOk = new System.Windows.Forms.Button();
            this.cmdEspFormEsc = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.picEspForm)).BeginInit();
            this.SuspendLayout();
            //
            // lblEspFormName
            //
            this.lblEspFormName.AutoSize = true;
            this.lblEspFormName.Location = new System.Drawing.Point(5, 27);
            this.lblEspFormName.Name = "lblEspFormName";
            this.lblEspFormName.Size = new System.Drawing.Size(89, 13);
            this.lblEspFormName.TabIndex = 0;
            this.lblEspFormName.Tag = "C000202";
            this.lblEspFormName.Text = "Kurzbezeichnung";
            //
            // lblEspFormBez
            //
            this.lblEspFormBez.AutoSize = true;
            this.lblEspFormBez.Location = new System.Drawing.Point(5, 59);
            this.lblEspFormBez.Name = "lblEspFormBez";
            this.lblEspFormBez.Size = new System.Drawing.Size(92, 13);
            this.lblEspFormBez.TabIndex = 1;
            this.lblEspFormBez.Tag = "C000203";
            this.lblEspFormBez.Text = "Langbezeichnung";
            //
            // ediEspFormName
            //
            this.ediEspFormName.Location = new System.Drawing.Point(147, 24);
            this.ediEspFormName.MaxLength = 9;
            this.ediEspFormName.Name = "ediEspFormName";
            this.ediEspFormName.Size = new System.Drawing.Size(230, 20);
            this.ediEspFormName.TabIndex = 2;
            this.ediEspFormName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediEspFormName_KeyDown);
            //
            // ediEspFormBez
            //
            this.ediEspFormBez.Location = new System.Drawing.Point(147, 56);
            this.ediEspFormBez.MaxLength = 30;
            this.ediEspFormBez.Name = "ediEspFormBez";
            this.ediEspFormBez.Size = new System.Drawing.Size(229, 20);
            this.ediEspFormBez.TabIndex = 3;
            this.ediEspFormBez.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediEspFormBez_KeyDown);
            //
            // picEspForm
            //
            this.picEspForm.Cursor = System.Windows.Forms.Cursors.Default;
            this.picEspForm.DragIcon = null;
            this.picEspForm.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picEspForm.DrawWidth = 1;
            this.picEspForm.Location = new System.Drawing.Point(12, 93);
            this.picEspForm.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picEspForm.Name = "picEspForm";
            this.picEspForm.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picEspForm.Selectable = false;
            this.picEspForm.Size = new System.Drawing.Size(363, 251);
            this.picEspForm.TabIndex = 4;
            this.picEspForm.Tag = "";
            this.picEspForm.TransformActive = false;
            this.picEspForm.TransformOffset = 0D;
            this.picEspForm.TransformOriginX = 0D;
            this.picEspForm.TransformOriginY = 0D;
            this.picEspForm.TransformScaleFactorFloat = 1F;
            this.picEspForm.Paint += new System.Windows.Forms.PaintEventHandler(this.picEspForm_Paint);
            //
            // cmdEspFormOk
            //
            this.cmdEspFormOk.Location = new System.Drawing.Point(10, 363);
            this.cmdEspFormOk.Name = "cmdEspFormOk";
            this.cmdEspFormOk.Size = new System.Drawing.Size(162, 27);
            this.cmdEspFormOk.TabIndex = 5;
            this.cmdEspFormOk.Tag = "C000301";
            this.cmdEspFormOk.Text = "Ok";
            this.cmdEspFormOk.UseVisualStyleBackColor = true;
            this.cmdEspFormOk.Click += new System.EventHandler(this.cmdEspFormOk_Click);
            //
            // cmdEspFormEsc
            //
            this.cmdEspFormEsc.Location = new System.Drawing.Point(194, 363);
            this.cmdEspFormEsc.Name = "cmdEspFormEsc";
            this.cmdEspFormEsc.Size = new System.Drawing.Size(180, 26);
            this.cmdEspFormEsc.TabIndex = 6;
            this.cmdEspFormEsc.Tag = "C000302";
            this.cmdEspFormEsc.Text = "Abbrechen";
            this.cmdEspFormEsc.UseVisualStyleBackColor = true;
            this.cmdEspFormEsc.Click += new System.EventHandler(this.cmdEspFormEsc_Click);
            //
            // frmEspFormSave
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(389, 407);
            this.Controls.Add(this.cmdEspFormEsc);
            this.Controls.Add(this.cmdEspFormOk);
            this.Controls.Add(this.picEspForm);
            this.Controls.Add(this.ediEspFormBez);
            this.Controls.Add(this.ediEspFormName);
            this.Controls.Add(this.lblEspFormBez);
            this.Controls.Add(this.lblEspFormName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "frmEspFormSave";
            this.Tag = "C500301";
            this.Text = "Sprossenentwurf speichern";
            this.Load += new System.EventHandler(this.frmEspFormSave_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picEspForm)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion


    /// <summary>
    /// Only the values of piSprFeld and piIdxBen are read. psName and psBez are always overwritten:
    /// with empty strings if Ok was never pressed, or with the last texts read on Ok, even after a
    /// rejected name and a later cancel. The result is true only when the name check passed.
    /// </summary>
    public bool SpeichernEspFormOk(ref short piSprFeld, ref short piIdxBen, ref string psName, ref string psBez)
        {
            bool result;
            miSprFeld = piSprFeld;
            miIdxBen = piIdxBen;
            ShowDialog();
            psName = msName;
            psBez = msBez;
            result = mbOk;
            return result;

        }

        private void frmEspFormSave_Load(object sender, EventArgs e)
        {
            System.Drawing.Point posInPixel = new System.Drawing.Point();

            //Fenster initialisieren
            GuiCallbacks.TexteFormular.Invoke(false, this, true);

            //Fenster an die gewünschte Stelle setzen
            posInPixel.X = 0;
            posInPixel.Y = 0;
            // Maps the panel's top-left corner to screen coordinates, so the dialog opens 30
            // pixels below its top.
            posInPixel = DesignPanel.conSprossen.PointToScreen(posInPixel);
            this.Top = posInPixel.Y + 30; //hier Pixelangaben vorteilhaft
            this.Left = DesignPanel.conSprossen.Right;

        }
        private void cmdEspFormEsc_Click(object sender, EventArgs e)
        {
            mbOk = false;
            this.Close();
        }

        private void cmdEspFormOk_Click(object sender, EventArgs e)
        {
            // mbOk is set before the check and reset below if the name is rejected. msName is
            // passed by ref, so the callback may change the name that is returned.
            mbOk = true;
            msName = ediEspFormName.Text;
            msBez = ediEspFormBez.Text;
            //CheckName
            if (GuiCallbacks.ESP_FormNameOk.Invoke(ref msName))
            {
                this.Close();
                return;
            }
            mbOk = false;
            ediEspFormName.Focus();
        }

        private void picEspForm_Paint(object sender, PaintEventArgs e)
        {
            // Each global change below is undone in reverse at the end (the switches,
            // pushMassbild/popMassbild, the cloned parameters). Removing one side of a pair would
            // leave the main drawing altered.
            mtDarstPar = Publicg.gtDarstPar.Clone();
            Publicg.gtDarstPar.iZoom = 3;
            // Zoom is fixed at 3, so the field number goes into slot 3 of iNr.
            Publicg.gtDarstPar.iNr[Publicg.gtDarstPar.iZoom] = miSprFeld;
            DesignPanel.Instance.pushMassbild(picEspForm);
            Publicg.gtDarstPar.iXnull = 40;
            Publicg.gtDarstPar.iYnull = 40;
            Publicg.gtDarstPar.iTextBreite = 10;
            Publicg.gtDarstPar.iTextHoehe = 10;
            Publicg.gtSchalter.bBildBohneAufd = true;
            mbGefuellteProfile = Publicg.gtBenutzer.bGefuellteProfile;
            Publicg.gtBenutzer.bGefuellteProfile = false;
            Publicg.gtSchalter.bClsMitHinterGrund2 = true;
            // Index 0 draws with key "Y\\"; any other index builds "YY" plus the number, e.g. 5
            // gives "YY5".
            if (miIdxBen == 0)
            {
                string lsKey;
                lsKey = "Y\\";
                GuiCallbacks.BILD_darstellen.Invoke(ref lsKey);
            }
            else
            {
                string lsKey2;
                lsKey2 = "YY" + miIdxBen.ToString();
                GuiCallbacks.BILD_darstellen.Invoke(ref lsKey2);
            }
            Publicg.gtSchalter.bClsMitHinterGrund2 = false;
            Publicg.gtBenutzer.bGefuellteProfile = mbGefuellteProfile;
            Publicg.gtSchalter.bBildBohneAufd = false;
            DesignPanel.Instance.popMassbild();
            Publicg.gtDarstPar = mtDarstPar.Clone();
            return;
        }

        private void ediEspFormBez_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                mbOk = false;
                this.Close();
            }
        }

        /// <summary>
        /// Escape in either text box closes the dialog as a cancel, the same as the Abbrechen
        /// button.
        /// </summary>
        private void ediEspFormName_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                mbOk = false;
                this.Close();
            }
        }
    }
}
