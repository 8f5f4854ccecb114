/*
 * Shows two linked check boxes that read and write global user switches. The first says whether
 * types may be used as single types, and the second whether the wing system is taken from the
 * single type. Load copies the stored flags into the boxes. Each CheckedChanged handler writes its
 * box straight back to the globals, so every click takes effect at once and OK only closes the
 * form. The second box is enabled only while the first is checked.
 */
using Telbetra.Framework;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Telbetra.Construction.Design.Forms.Proxy;


namespace Telbetra.Construction.Design.Forms
{
    public class frmEinzelTyp : DialogBase
    {

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        public frmEinzelTyp()
        {
            InitializeComponent();
        }

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.CheckBox m_Fluegeltyp;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.CheckBox m_Einzeltyp;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.m_Fluegeltyp = new System.Windows.Forms.CheckBox();
            this.m_Ok = new System.Windows.Forms.Button();
            this.m_Einzeltyp = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            //
            //m_Fluegeltyp
            //
            this.m_Fluegeltyp.BackColor = System.Drawing.SystemColors.Control;
            this.m_Fluegeltyp.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Fluegeltyp.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Fluegeltyp.Location = new System.Drawing.Point(18, 61);
            this.m_Fluegeltyp.Name = "m_Fluegeltyp";
            this.m_Fluegeltyp.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Fluegeltyp.Size = new System.Drawing.Size(279, 31);
            this.m_Fluegeltyp.TabIndex = 2;
            this.m_Fluegeltyp.Tag = "C002803";
            this.m_Fluegeltyp.Text = "Flügelsystem aus Einzeltyp nehmen";
            this.m_Fluegeltyp.UseVisualStyleBackColor = false;
            this.m_Fluegeltyp.CheckedChanged += new System.EventHandler(this.OnFluegeltypCheckedChanged);
            //
            //m_Ok
            //
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(18, 107);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(89, 27);
            this.m_Ok.TabIndex = 1;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            //
            //m_Einzeltyp
            //
            this.m_Einzeltyp.BackColor = System.Drawing.SystemColors.Control;
            this.m_Einzeltyp.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Einzeltyp.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Einzeltyp.Location = new System.Drawing.Point(18, 14);
            this.m_Einzeltyp.Name = "m_Einzeltyp";
            this.m_Einzeltyp.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Einzeltyp.Size = new System.Drawing.Size(279, 31);
            this.m_Einzeltyp.TabIndex = 0;
            this.m_Einzeltyp.Tag = "C002802";
            this.m_Einzeltyp.Text = "Typ als Einzeltyp verwendbar";
            this.m_Einzeltyp.UseVisualStyleBackColor = false;
            this.m_Einzeltyp.CheckedChanged += new System.EventHandler(this.OnEinzeltypCheckedChanged);
            //
            //frmEinzelTyp
            //
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(312, 147);
            this.Controls.Add(this.m_Fluegeltyp);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.m_Einzeltyp);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEinzelTyp";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "C002801";
            this.Text = "Nutzung in Einzeltyperfassung";
            this.Load += new System.EventHandler(this.frmEinzelTyp_Load);
            this.ResumeLayout(false);
        }




        private void OnOkClick(object eventSender, System.EventArgs eventArgs)
        {
            Close();
        }

        /// <summary>
        /// Setting the first box to Checked raises OnEinzeltypCheckedChanged, which enables the
        /// second box and sets it from gbFlgSysAusTyp. If bETypFaehigBenutzer is false, the first
        /// box stays at its default Unchecked, no event fires, and the else branch below disables
        /// the second box instead.
        /// </summary>
        private void frmEinzelTyp_Load(object eventSender, System.EventArgs eventArgs)
        {
            // Benutzereinstellung ob Einzeltyp erfassung gewünscht wird.
            if (Publicg.gtSchalter.bETypFaehigBenutzer)
            {
                m_Einzeltyp.CheckState = CheckState.Checked;
            }
            else
            {
                m_Einzeltyp.CheckState = CheckState.Unchecked;
            }


            // Benutzereinstellung ob Flügel aus Einzeltyperfassung übernommen werden soll.
            if (Publicg.gtSchalter.bETypFaehigBenutzer)
            {
                if (Publicg.gbFlgSysAusTyp)
                {
                    m_Fluegeltyp.CheckState = CheckState.Checked;
                }
                else
                {
                    m_Fluegeltyp.CheckState = CheckState.Unchecked;
                }
            }
            else
            {
                m_Fluegeltyp.Enabled = false;
            }

            GuiCallbacks.TexteFormular((false), (this), (true));
        }

        /// <summary>
        /// Checking the first box restores the second box from gbFlgSysAusTyp. Unchecking it clears
        /// and disables the second box.
        /// </summary>
        private void OnEinzeltypCheckedChanged(object sender, System.EventArgs e)
        {
            if ((m_Einzeltyp.CheckState == CheckState.Checked))
            {
                Publicg.gtSchalter.bETypFaehigBenutzer = true;
                m_Fluegeltyp.Enabled = true;

                if (Publicg.gbFlgSysAusTyp)
                {
                    m_Fluegeltyp.CheckState = CheckState.Checked;
                }
                else
                {
                    m_Fluegeltyp.CheckState = CheckState.Unchecked;
                }
            }
            else
            {
                Publicg.gtSchalter.bETypFaehigBenutzer = false;
                // Unchecking here raises OnFluegeltypCheckedChanged, which sets gbFlgSysAusTyp to
                // false. So if the first box is unchecked and then checked again, the second box
                // comes back unchecked.
                m_Fluegeltyp.CheckState = CheckState.Unchecked;
                m_Fluegeltyp.Enabled = false;
            }
        }

        /// <summary>
        /// Mirrors the box into gbFlgSysAusTyp. This also runs when Load or
        /// OnEinzeltypCheckedChanged set the state in code, not only on user clicks.
        /// </summary>
        private void OnFluegeltypCheckedChanged(object sender, System.EventArgs e)
        {
            if ((m_Fluegeltyp.CheckState == CheckState.Checked))
            {
                Publicg.gbFlgSysAusTyp = true;
            }
            else
            {
                Publicg.gbFlgSysAusTyp = false;
            }
        }
    }
}
