/*
 * Presents a modal dialog where the user picks which feld settings and flügelseite settings to
 * carry over, stored as bit flags in Publicg.gtBenutzer.iOptionenFeld. FLG_AuswahlOptionFeld
 * stores the caller's two restrictions in fields and then shows the form. The Load handler reads
 * those fields, places the form beside DesignPanel.conFluegel and sets each checkbox from the
 * stored bits. The Ok handler writes the bits back from the checkboxes, and the return value tells
 * the caller whether Ok was pressed.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    public class frmFlgOptionFeld : DialogBase
    {
        /// <summary>
        /// Runs the dialog modally and returns true only if Ok closed it. Both ref arguments are
        /// only read and never written back. The fields must be set before ShowDialog because the
        /// Load handler reads them.
        /// </summary>
        public bool FLG_AuswahlOptionFeld(ref bool pbSystemMuss, ref bool pbNichtZulaessig)
        {
            mbSystemMuss = pbSystemMuss;
            mbNichtZulaessig = pbNichtZulaessig;
            mbAuswahlOk = false;
            ShowDialog();
            return mbAuswahlOk;
        }

        /// <summary>
        /// Set only by OnOkClick and reset to false before every ShowDialog, so closing the window
        /// by any other path returns false.
        /// </summary>
        private bool mbAuswahlOk;
        /// <summary>
        /// When true, the system option (feld index 0) is forced on and locked.
        /// </summary>
        private bool mbSystemMuss;
        /// <summary>
        /// When true, the flügelseiten option (feld index 2) and every seite checkbox are disabled.
        /// </summary>
        private bool mbNichtZulaessig;

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_7;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_6;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_5;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_4;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_3;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_2;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_1;
        public System.Windows.Forms.CheckBox _chkFlgOptSeite_0;
        public System.Windows.Forms.GroupBox rahOptSeite;
        public System.Windows.Forms.CheckBox _chkFlgOptFeld_2;
        public System.Windows.Forms.CheckBox _chkFlgOptFeld_1;
        public System.Windows.Forms.CheckBox _chkFlgOptFeld_0;
        public System.Windows.Forms.GroupBox rahOptFeld;
        /// <summary>
        /// Indexed views over the _chkFlgOpt… checkboxes, whose index is the suffix given by
        /// SetIndex in InitializeComponent.
        /// </summary>
        public Telbetra.Construction.Design.Shared.VB6.CheckBoxArray chkFlgOptFeld;
        public Telbetra.Construction.Design.Shared.VB6.CheckBoxArray chkFlgOptSeite;

        /// <summary>
        /// Only a change of feld index 2 has any effect. Checking it enables seite indexes 0 to 6,
        /// except 1 and 5 when bHolz is false. Unchecking it clears and disables those seven, so
        /// OnOkClick cannot pick up stale seite states.
        /// </summary>
        private void chkFlgOptFeld_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = chkFlgOptFeld.GetIndex((CheckBox)eventSender);
            short i = 0;
            if (Index == 2)
            {
                if (chkFlgOptFeld[Index].CheckState == CheckState.Checked)
                {
                    rahOptSeite.Enabled = true;
                    for (i = 0; i <= 6; ++i)
                        chkFlgOptSeite[i].Enabled = true;

                    if (Public60.gtDatenFlgOption.bHolz == false)
                    {
                        chkFlgOptSeite[1].Enabled = false;
                        chkFlgOptSeite[5].Enabled = false;
                    }
                }
                else
                {
                    for (i = 0; i <= 6; ++i)
                    {
                        chkFlgOptSeite[i].CheckState = CheckState.Unchecked;
                        chkFlgOptSeite[i].Enabled = false;
                    }
                    rahOptSeite.Enabled = false;
                }
            }
        }

        private void frmFlgOptionFeld_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
            // Passes this form to the GuiCallbacks.TexteFormular delegate.
            GuiCallbacks.TexteFormular.Invoke(false, this, true);
            this._chkFlgOptFeld_2.CheckStateChanged += chkFlgOptFeld_CheckStateChanged;

            Point pt = new Point();
            pt.X = 0;
            pt.Y = 0;

            // Places the form 30 pixels below the screen position of conFluegel's top-left corner
            // and at conFluegel's Right. This works because StartPosition is Manual.
            pt = DesignPanel.conFluegel.PointToScreen(pt);

            this.Top = pt.Y + 30;
            this.Left = DesignPanel.conFluegel.Right;

            short i = 0;

            chkFlgOptFeld[0].Enabled = true;
            // Bit 512 maps to feld 0 and bit 1024 to feld 1.
            if (mbSystemMuss || (Publicg.gtBenutzer.iOptionenFeld & 512) > 0)
            {
                chkFlgOptFeld[0].CheckState = CheckState.Checked;
                if (mbSystemMuss)
                    chkFlgOptFeld[0].Enabled = false;
            }

            if ((Publicg.gtBenutzer.iOptionenFeld & 1024) > 0)
                chkFlgOptFeld[1].CheckState = CheckState.Checked;

            if (mbNichtZulaessig)
            {
                chkFlgOptFeld[2].Enabled = false;
                for (i = 0; i <= 7; ++i)
                    chkFlgOptSeite[i].Enabled = false;

                rahOptSeite.Enabled = false;
            }
            else if ((Publicg.gtBenutzer.iOptionenFeld & 383) > 0)
            {
                chkFlgOptFeld[2].CheckState = CheckState.Checked;

                if ((Publicg.gtBenutzer.iOptionenFeld & 1) > 0)
                    chkFlgOptSeite[0].CheckState = CheckState.Checked;
                // Without bHolz, seite indexes 1, 5 and 7 are hidden and their bits are ignored.
                if (Public60.gtDatenFlgOption.bHolz == true)
                {
                    if ((Publicg.gtBenutzer.iOptionenFeld & 2) > 0)
                        chkFlgOptSeite[1].CheckState = CheckState.Checked;
                    if ((Publicg.gtBenutzer.iOptionenFeld & 4096) > 0)
                        chkFlgOptSeite[7].CheckState = CheckState.Checked;
                }
                else
                {
                    chkFlgOptSeite[1].Visible = false;
                    chkFlgOptSeite[7].Visible = false;
                }

                if ((Publicg.gtBenutzer.iOptionenFeld & 4) > 0)
                    chkFlgOptSeite[2].CheckState = CheckState.Checked;
                if (Public60.gtDatenFlgOption.bHolz == true)
                {
                    if ((Publicg.gtBenutzer.iOptionenFeld & 16) > 0)
                        chkFlgOptSeite[5].CheckState = CheckState.Checked;
                }
                else
                    chkFlgOptSeite[5].Visible = false;

                if ((Publicg.gtBenutzer.iOptionenFeld & 32) > 0)
                    chkFlgOptSeite[3].CheckState = CheckState.Checked;
                if ((Publicg.gtBenutzer.iOptionenFeld & 64) > 0)
                    chkFlgOptSeite[4].CheckState = CheckState.Checked;
                if ((Publicg.gtBenutzer.iOptionenFeld & 256) > 0)
                    chkFlgOptSeite[6].CheckState = CheckState.Checked;
            }
            else
            {
                // No seite bit is stored, so the seite group starts disabled.
                for (i = 0; i <= 6; ++i)
                    chkFlgOptSeite[i].Enabled = false;
                rahOptSeite.Enabled = false;
            }
        }

        /// <summary>
        /// Rebuilds the whole value from scratch, which drops any bit not mapped to a checkbox. For
        /// example, feld 0 and feld 2 checked with seite 0 and seite 3 gives 512 + 1 + 32 = 545.
        /// The largest possible sum is 6007, which fits in a short.
        /// </summary>
        private void OnOkClick(object sender, EventArgs e)
        {
            short iOptionen = 0;

            if (chkFlgOptFeld[((0))].CheckState == CheckState.Checked)
                iOptionen = 512;
            if (chkFlgOptFeld[((1))].CheckState == CheckState.Checked)
                iOptionen = (short)(iOptionen + 1024);
            // Seite bits are written only while feld 2 is checked.
            if (chkFlgOptFeld[((2))].CheckState == CheckState.Checked)
            {
                if (chkFlgOptSeite[((0))].CheckState == CheckState.Checked)
                    iOptionen = (short)(iOptionen + 1);
                // Seite 1, 5 and 7 count only when bHolz is set, which matches what Load shows.
                if (Public60.gtDatenFlgOption.bHolz == true)
                {
                    if (chkFlgOptSeite[((1))].CheckState == CheckState.Checked)
                        iOptionen = (short)(iOptionen + 2);
                    if (chkFlgOptSeite[((7))].CheckState == CheckState.Checked)
                        iOptionen = (short)(iOptionen + 4096);
                }
                if (chkFlgOptSeite[((2))].CheckState == CheckState.Checked)
                    iOptionen = (short)(iOptionen + 4);
                if (Public60.gtDatenFlgOption.bHolz == true)
                {
                    if (chkFlgOptSeite[((5))].CheckState == CheckState.Checked)
                        iOptionen = (short)(iOptionen + 16);
                }
                if (chkFlgOptSeite[((3))].CheckState == CheckState.Checked)
                    iOptionen = (short)(iOptionen + 32);
                if (chkFlgOptSeite[((4))].CheckState == CheckState.Checked)
                    iOptionen = (short)(iOptionen + 64);
                if (chkFlgOptSeite[((6))].CheckState == CheckState.Checked)
                    iOptionen = (short)(iOptionen + 256);
            }
            Publicg.gtBenutzer.iOptionenFeld = iOptionen;

            mbAuswahlOk = true;
            this.Close();
        }

        /// <summary>
        /// Leaves iOptionen unchanged. Esc also reaches this handler because m_Cancel is the
        /// CancelButton.
        /// </summary>
        private void OnCancelClick(object sender, EventArgs e)
        {
            mbAuswahlOk = false;
            this.Close();
        }

        [DebuggerNonUserCode]
        public frmFlgOptionFeld()
        {
            InitializeComponent();
        }

        [DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Creates the layout and registers each checkbox in its CheckBoxArray through SetIndex, so
        /// the indexers and GetIndex resolve by suffix. It also routes the feld array's
        /// CheckStateChanged to the handler and sets m_Ok and m_Cancel as the form's AcceptButton
        /// and CancelButton.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.rahOptSeite = new System.Windows.Forms.GroupBox();
            this._chkFlgOptSeite_7 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_6 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_5 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_4 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_3 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_2 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_1 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptSeite_0 = new System.Windows.Forms.CheckBox();
            this.rahOptFeld = new System.Windows.Forms.GroupBox();
            this._chkFlgOptFeld_2 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptFeld_1 = new System.Windows.Forms.CheckBox();
            this._chkFlgOptFeld_0 = new System.Windows.Forms.CheckBox();
            this.chkFlgOptFeld = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(this.components);
            this.chkFlgOptSeite = new Telbetra.Construction.Design.Shared.VB6.CheckBoxArray(this.components);
            this.rahOptSeite.SuspendLayout();
            this.rahOptFeld.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptFeld)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptSeite)).BeginInit();
            this.SuspendLayout();
            // 
            // m_Cancel
            // 
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(150, 340);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(117, 23);
            this.m_Cancel.TabIndex = 12;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            // 
            // m_Ok
            // 
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(10, 340);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(117, 23);
            this.m_Ok.TabIndex = 11;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            // 
            // rahOptSeite
            // 
            this.rahOptSeite.BackColor = System.Drawing.SystemColors.Control;
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_7);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_6);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_5);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_4);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_3);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_2);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_1);
            this.rahOptSeite.Controls.Add(this._chkFlgOptSeite_0);
            this.rahOptSeite.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahOptSeite.Location = new System.Drawing.Point(10, 108);
            this.rahOptSeite.Name = "rahOptSeite";
            this.rahOptSeite.Padding = new System.Windows.Forms.Padding(0);
            this.rahOptSeite.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahOptSeite.Size = new System.Drawing.Size(257, 217);
            this.rahOptSeite.TabIndex = 4;
            this.rahOptSeite.TabStop = false;
            this.rahOptSeite.Tag = "C000402";
            this.rahOptSeite.Text = "Übernehmen aus Flügelseite";
            // 
            // _chkFlgOptSeite_7
            // 
            this._chkFlgOptSeite_7.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_7.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_7, ((short)(7)));
            this._chkFlgOptSeite_7.Location = new System.Drawing.Point(10, 183);
            this._chkFlgOptSeite_7.Name = "_chkFlgOptSeite_7";
            this._chkFlgOptSeite_7.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_7.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_7.TabIndex = 14;
            this._chkFlgOptSeite_7.Tag = "C500405";
            this._chkFlgOptSeite_7.Text = "Profilstärke";
            this._chkFlgOptSeite_7.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_6
            // 
            this._chkFlgOptSeite_6.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_6.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_6, ((short)(6)));
            this._chkFlgOptSeite_6.Location = new System.Drawing.Point(10, 160);
            this._chkFlgOptSeite_6.Name = "_chkFlgOptSeite_6";
            this._chkFlgOptSeite_6.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_6.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_6.TabIndex = 13;
            this._chkFlgOptSeite_6.Tag = "C000419";
            this._chkFlgOptSeite_6.Text = "Einstand Flügel";
            this._chkFlgOptSeite_6.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_5
            // 
            this._chkFlgOptSeite_5.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_5.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_5, ((short)(5)));
            this._chkFlgOptSeite_5.Location = new System.Drawing.Point(10, 137);
            this._chkFlgOptSeite_5.Name = "_chkFlgOptSeite_5";
            this._chkFlgOptSeite_5.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_5.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_5.TabIndex = 10;
            this._chkFlgOptSeite_5.Tag = "C000412";
            this._chkFlgOptSeite_5.Text = "Segmente";
            this._chkFlgOptSeite_5.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_4
            // 
            this._chkFlgOptSeite_4.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_4.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_4, ((short)(4)));
            this._chkFlgOptSeite_4.Location = new System.Drawing.Point(10, 114);
            this._chkFlgOptSeite_4.Name = "_chkFlgOptSeite_4";
            this._chkFlgOptSeite_4.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_4.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_4.TabIndex = 9;
            this._chkFlgOptSeite_4.Tag = "C000411";
            this._chkFlgOptSeite_4.Text = "Einleger";
            this._chkFlgOptSeite_4.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_3
            // 
            this._chkFlgOptSeite_3.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_3.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_3, ((short)(3)));
            this._chkFlgOptSeite_3.Location = new System.Drawing.Point(10, 90);
            this._chkFlgOptSeite_3.Name = "_chkFlgOptSeite_3";
            this._chkFlgOptSeite_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_3.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_3.TabIndex = 8;
            this._chkFlgOptSeite_3.Tag = "C000410";
            this._chkFlgOptSeite_3.Text = "Eckverbindung";
            this._chkFlgOptSeite_3.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_2
            // 
            this._chkFlgOptSeite_2.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_2.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_2, ((short)(2)));
            this._chkFlgOptSeite_2.Location = new System.Drawing.Point(10, 67);
            this._chkFlgOptSeite_2.Name = "_chkFlgOptSeite_2";
            this._chkFlgOptSeite_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_2.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_2.TabIndex = 7;
            this._chkFlgOptSeite_2.Tag = "C000409";
            this._chkFlgOptSeite_2.Text = "Bemerkung";
            this._chkFlgOptSeite_2.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_1
            // 
            this._chkFlgOptSeite_1.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_1, ((short)(1)));
            this._chkFlgOptSeite_1.Location = new System.Drawing.Point(10, 44);
            this._chkFlgOptSeite_1.Name = "_chkFlgOptSeite_1";
            this._chkFlgOptSeite_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_1.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_1.TabIndex = 6;
            this._chkFlgOptSeite_1.Tag = "C000408";
            this._chkFlgOptSeite_1.Text = "Profilbreite";
            this._chkFlgOptSeite_1.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptSeite_0
            // 
            this._chkFlgOptSeite_0.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptSeite_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptSeite_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptSeite.SetIndex(this._chkFlgOptSeite_0, ((short)(0)));
            this._chkFlgOptSeite_0.Location = new System.Drawing.Point(10, 20);
            this._chkFlgOptSeite_0.Name = "_chkFlgOptSeite_0";
            this._chkFlgOptSeite_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptSeite_0.Size = new System.Drawing.Size(227, 23);
            this._chkFlgOptSeite_0.TabIndex = 5;
            this._chkFlgOptSeite_0.Tag = "C000407";
            this._chkFlgOptSeite_0.Text = "Profilnummer";
            this._chkFlgOptSeite_0.UseVisualStyleBackColor = false;
            // 
            // rahOptFeld
            // 
            this.rahOptFeld.BackColor = System.Drawing.SystemColors.Control;
            this.rahOptFeld.Controls.Add(this._chkFlgOptFeld_2);
            this.rahOptFeld.Controls.Add(this._chkFlgOptFeld_1);
            this.rahOptFeld.Controls.Add(this._chkFlgOptFeld_0);
            this.rahOptFeld.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahOptFeld.Location = new System.Drawing.Point(10, 8);
            this.rahOptFeld.Name = "rahOptFeld";
            this.rahOptFeld.Padding = new System.Windows.Forms.Padding(0);
            this.rahOptFeld.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahOptFeld.Size = new System.Drawing.Size(257, 89);
            this.rahOptFeld.TabIndex = 0;
            this.rahOptFeld.TabStop = false;
            this.rahOptFeld.Tag = "C000401";
            this.rahOptFeld.Text = "Übernehmen aus Feld";
            // 
            // _chkFlgOptFeld_2
            // 
            this._chkFlgOptFeld_2.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFeld_2.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFeld_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFeld.SetIndex(this._chkFlgOptFeld_2, ((short)(2)));
            this._chkFlgOptFeld_2.Location = new System.Drawing.Point(10, 67);
            this._chkFlgOptFeld_2.Name = "_chkFlgOptFeld_2";
            this._chkFlgOptFeld_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFeld_2.Size = new System.Drawing.Size(227, 17);
            this._chkFlgOptFeld_2.TabIndex = 3;
            this._chkFlgOptFeld_2.Tag = "C000405";
            this._chkFlgOptFeld_2.Text = "Flügelseiten";
            this._chkFlgOptFeld_2.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptFeld_1
            // 
            this._chkFlgOptFeld_1.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFeld_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFeld_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFeld.SetIndex(this._chkFlgOptFeld_1, ((short)(1)));
            this._chkFlgOptFeld_1.Location = new System.Drawing.Point(10, 44);
            this._chkFlgOptFeld_1.Name = "_chkFlgOptFeld_1";
            this._chkFlgOptFeld_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFeld_1.Size = new System.Drawing.Size(227, 17);
            this._chkFlgOptFeld_1.TabIndex = 2;
            this._chkFlgOptFeld_1.Tag = "C000404";
            this._chkFlgOptFeld_1.Text = "Zusatzprofile";
            this._chkFlgOptFeld_1.UseVisualStyleBackColor = false;
            // 
            // _chkFlgOptFeld_0
            // 
            this._chkFlgOptFeld_0.BackColor = System.Drawing.SystemColors.Control;
            this._chkFlgOptFeld_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._chkFlgOptFeld_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkFlgOptFeld.SetIndex(this._chkFlgOptFeld_0, ((short)(0)));
            this._chkFlgOptFeld_0.Location = new System.Drawing.Point(10, 20);
            this._chkFlgOptFeld_0.Name = "_chkFlgOptFeld_0";
            this._chkFlgOptFeld_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._chkFlgOptFeld_0.Size = new System.Drawing.Size(227, 17);
            this._chkFlgOptFeld_0.TabIndex = 1;
            this._chkFlgOptFeld_0.Tag = "C000403";
            this._chkFlgOptFeld_0.Text = "Flügelsystem";
            this._chkFlgOptFeld_0.UseVisualStyleBackColor = false;
            // 
            // chkFlgOptFeld
            // 
            this.chkFlgOptFeld.CheckStateChanged += new System.EventHandler(this.chkFlgOptFeld_CheckStateChanged);
            // 
            // frmFlgOptionFeld
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(275, 377);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.rahOptSeite);
            this.Controls.Add(this.rahOptFeld);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFlgOptionFeld";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Tag = "C000413";
            this.Text = "Auswahl Feld-Übernahme";
            this.Load += new System.EventHandler(this.frmFlgOptionFeld_Load);
            this.rahOptSeite.ResumeLayout(false);
            this.rahOptFeld.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptFeld)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkFlgOptSeite)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
