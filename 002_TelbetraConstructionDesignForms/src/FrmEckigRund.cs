/*
 * Runs a modal dialog that edits the "EckigRund" settings: a mode of 0 or 1 and a Stich value, for
 * the target chosen by the code "B", "F" or "E". The caller enters through EingabeEckigRundOk,
 * which snapshots the target's current values, shows the dialog and returns mbOk. While the dialog
 * is open, the radio-button handler writes the mode straight into the shared records (gtAeIr,
 * Public50.BSflgER or Public50.BSeinlER) and redraws the sketch through SkizzeEckigRund. OnOkClick
 * validates the Stich text and either stores it, removes it, or restores the snapshot and reports
 * an error while the dialog stays open. OnCancelClick puts every snapshot back.
 */
#region

using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared.VB6;
using Telbetra.Construction.Text;
using Telbetra.Construction.Types;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Telbetra.Construction.Publicg;
using static Microsoft.VisualBasic.Conversion;
using Double = System.Double;
using Font = System.Drawing.Font;

#endregion

namespace Telbetra.Construction.Design.Forms
{
    public class frmEckigRund : DialogBase
    {
        #region Form member data

        /// <summary>
        /// Index of the edited entry in BSflgER or BSeinlER for "F"/"E"; it is also passed by ref
        /// to erfz27 routines, and index 0 is handled as a template entry in OnOkClick.
        /// </summary>
        private short miNrEr;
        /// <summary>
        /// String form of miNrEr, appended to msWo to build keys such as "F3"; it stays empty for
        /// "B", so the key is just "B".
        /// </summary>
        private string msNr = string.Empty;
        /// <summary>
        /// Target code "B", "F" or "E"; every switch in this form branches on it, and any other
        /// value makes those switches do nothing.
        /// </summary>
        private string msWo = string.Empty;
        /// <summary>
        /// Stich text as it was on open; it is restored on Cancel or on a validation error and
        /// compared on Ok to decide whether anything changed.
        /// </summary>
        private string msMerkStich = string.Empty;
        /// <summary>
        /// Copy of the "F"/"E" entry taken on open; it is cloned back on Cancel or on error, which
        /// also undoes the mode written by the radio handler.
        /// </summary>
        private EckigRundEinleger mtEinlER = new EckigRundEinleger();
        /// <summary>
        /// Result of EingabeEckigRundOk; only OnOkClick sets it to true.
        /// </summary>
        private bool mbOk;
        /// <summary>
        /// Mode currently selected in the dialog (0 or 1); it drives the sketch and is compared
        /// with myModusEckigRund on Ok.
        /// </summary>
        private byte myAktModusEckigRund;
        /// <summary>
        /// Snapshot of gtAeIr.yWoEckigRund, taken only for "B".
        /// </summary>
        private byte myWoEckigRund;
        /// <summary>
        /// Mode on open; it also indexes the radio array in the Load handler, so it must be 0 or 1.
        /// </summary>
        private byte myModusEckigRund;

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.CheckBox chkEckigRund;
        public System.Windows.Forms.RadioButton _optEckigRundModus_1;
        public System.Windows.Forms.RadioButton _optEckigRundModus_0;
        public System.Windows.Forms.GroupBox rahEckigRundModus;
        public System.Windows.Forms.Button m_Cancel;
        public System.Windows.Forms.Button m_Ok;
        public System.Windows.Forms.TextBox ediEckigRundStich;
        public Telbetra.Construction.Design.Controls.PictureBox picEckigRund;
        public System.Windows.Forms.Label lblEckigRundStich;
        /// <summary>
        /// Maps the two radio buttons to indexes 0 and 1 through SetIndex in InitializeComponent;
        /// GetIndex turns the button that raised an event back into the mode value.
        /// </summary>
        public Telbetra.Construction.Design.Shared.VB6.RadioButtonArray optEckigRundModus;

        #endregion

        #region Constructors

        [DebuggerNonUserCode]
        public frmEckigRund()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds the controls. m_Ok carries no DialogResult, so only OnOkClick decides whether the
        /// form closes; m_Cancel is the form's CancelButton and also returns DialogResult.Cancel.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.chkEckigRund = new System.Windows.Forms.CheckBox();
            this.rahEckigRundModus = new System.Windows.Forms.GroupBox();
            this._optEckigRundModus_1 = new System.Windows.Forms.RadioButton();
            this._optEckigRundModus_0 = new System.Windows.Forms.RadioButton();
            this.m_Cancel = new System.Windows.Forms.Button();
            this.m_Ok = new System.Windows.Forms.Button();
            this.ediEckigRundStich = new System.Windows.Forms.TextBox();
            this.picEckigRund = new Telbetra.Construction.Design.Controls.PictureBox();
            this.lblEckigRundStich = new System.Windows.Forms.Label();
            this.optEckigRundModus = new Telbetra.Construction.Design.Shared.VB6.RadioButtonArray(this.components);
            this.rahEckigRundModus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picEckigRund)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optEckigRundModus)).BeginInit();
            this.SuspendLayout();
            // 
            // chkEckigRund
            // 
            this.chkEckigRund.BackColor = System.Drawing.SystemColors.Control;
            this.chkEckigRund.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkEckigRund.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkEckigRund.Location = new System.Drawing.Point(6, 120);
            this.chkEckigRund.Name = "chkEckigRund";
            this.chkEckigRund.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkEckigRund.Size = new System.Drawing.Size(293, 19);
            this.chkEckigRund.TabIndex = 8;
            this.chkEckigRund.Tag = "C002906";
            this.chkEckigRund.Text = "Stichhöhe ist Mauermaß";
            this.chkEckigRund.UseVisualStyleBackColor = false;
            // 
            // rahEckigRundModus
            // 
            this.rahEckigRundModus.BackColor = System.Drawing.SystemColors.Control;
            this.rahEckigRundModus.Controls.Add(this._optEckigRundModus_1);
            this.rahEckigRundModus.Controls.Add(this._optEckigRundModus_0);
            this.rahEckigRundModus.ForeColor = System.Drawing.SystemColors.ControlText;
            this.rahEckigRundModus.Location = new System.Drawing.Point(6, 6);
            this.rahEckigRundModus.Name = "rahEckigRundModus";
            this.rahEckigRundModus.Padding = new System.Windows.Forms.Padding(0);
            this.rahEckigRundModus.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.rahEckigRundModus.Size = new System.Drawing.Size(293, 79);
            this.rahEckigRundModus.TabIndex = 5;
            this.rahEckigRundModus.TabStop = false;
            this.rahEckigRundModus.Tag = "C002902";
            this.rahEckigRundModus.Text = "Auswahl Vermaßung";
            // 
            // _optEckigRundModus_1
            // 
            this._optEckigRundModus_1.BackColor = System.Drawing.SystemColors.Control;
            this._optEckigRundModus_1.Cursor = System.Windows.Forms.Cursors.Default;
            this._optEckigRundModus_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optEckigRundModus.SetIndex(this._optEckigRundModus_1, ((short)(1)));
            this._optEckigRundModus_1.Location = new System.Drawing.Point(12, 46);
            this._optEckigRundModus_1.Name = "_optEckigRundModus_1";
            this._optEckigRundModus_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optEckigRundModus_1.Size = new System.Drawing.Size(245, 23);
            this._optEckigRundModus_1.TabIndex = 7;
            this._optEckigRundModus_1.TabStop = true;
            this._optEckigRundModus_1.Tag = "C002904";
            this._optEckigRundModus_1.Text = "Maß außerhalb Profilbreite";
            this._optEckigRundModus_1.UseVisualStyleBackColor = false;
            // 
            // _optEckigRundModus_0
            // 
            this._optEckigRundModus_0.BackColor = System.Drawing.SystemColors.Control;
            this._optEckigRundModus_0.Cursor = System.Windows.Forms.Cursors.Default;
            this._optEckigRundModus_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.optEckigRundModus.SetIndex(this._optEckigRundModus_0, ((short)(0)));
            this._optEckigRundModus_0.Location = new System.Drawing.Point(12, 20);
            this._optEckigRundModus_0.Name = "_optEckigRundModus_0";
            this._optEckigRundModus_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._optEckigRundModus_0.Size = new System.Drawing.Size(245, 23);
            this._optEckigRundModus_0.TabIndex = 6;
            this._optEckigRundModus_0.TabStop = true;
            this._optEckigRundModus_0.Tag = "C002903";
            this._optEckigRundModus_0.Text = "Maß innerhalb Profilbreite";
            this._optEckigRundModus_0.UseVisualStyleBackColor = false;
            // 
            // m_Cancel
            // 
            this.m_Cancel.BackColor = System.Drawing.SystemColors.Control;
            this.m_Cancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_Cancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Cancel.Location = new System.Drawing.Point(170, 314);
            this.m_Cancel.Name = "m_Cancel";
            this.m_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Cancel.Size = new System.Drawing.Size(131, 27);
            this.m_Cancel.TabIndex = 4;
            this.m_Cancel.Tag = "C000302";
            this.m_Cancel.Text = "Abbrechen";
            this.m_Cancel.UseVisualStyleBackColor = false;
            this.m_Cancel.Click += new System.EventHandler(this.OnCancelClick);
            // 
            // m_Ok
            // 
            this.m_Ok.BackColor = System.Drawing.SystemColors.Control;
            this.m_Ok.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_Ok.ForeColor = System.Drawing.SystemColors.ControlText;
            this.m_Ok.Location = new System.Drawing.Point(4, 314);
            this.m_Ok.Name = "m_Ok";
            this.m_Ok.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.m_Ok.Size = new System.Drawing.Size(131, 27);
            this.m_Ok.TabIndex = 3;
            this.m_Ok.Tag = "C000301";
            this.m_Ok.Text = "Ok";
            this.m_Ok.UseVisualStyleBackColor = false;
            this.m_Ok.Click += new System.EventHandler(this.OnOkClick);
            // 
            // ediEckigRundStich
            // 
            this.ediEckigRundStich.AcceptsReturn = true;
            this.ediEckigRundStich.BackColor = System.Drawing.SystemColors.Window;
            this.ediEckigRundStich.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.ediEckigRundStich.ForeColor = System.Drawing.SystemColors.WindowText;
            this.ediEckigRundStich.Location = new System.Drawing.Point(248, 94);
            this.ediEckigRundStich.MaxLength = ((int)(StringTools.MaxLenEditForLengthInput(6)));
            this.ediEckigRundStich.Name = "ediEckigRundStich";
            this.ediEckigRundStich.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ediEckigRundStich.Size = new System.Drawing.Size(51, 20);
            this.ediEckigRundStich.TabIndex = 2;
            this.ediEckigRundStich.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediEckigRundStich_KeyPress);
            // 
            // picEckigRund
            // 
            this.picEckigRund.BackColor = System.Drawing.SystemColors.Control;
            this.picEckigRund.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.picEckigRund.Cursor = System.Windows.Forms.Cursors.Default;
            this.picEckigRund.DragIcon = null;
            this.picEckigRund.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            this.picEckigRund.DrawWidth = 1;
            this.picEckigRund.ForeColor = System.Drawing.SystemColors.ControlText;
            this.picEckigRund.Location = new System.Drawing.Point(4, 147);
            this.picEckigRund.MouseIcon = System.Windows.Forms.Cursors.Default;
            this.picEckigRund.Name = "picEckigRund";
            this.picEckigRund.PointOfOrigin = new System.Drawing.Point(0, 0);
            this.picEckigRund.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.picEckigRund.Size = new System.Drawing.Size(295, 160);
            this.picEckigRund.TabIndex = 0;
            this.picEckigRund.TabStop = false;
            this.picEckigRund.Paint += new System.Windows.Forms.PaintEventHandler(this.picEckigRund_Paint);
            // 
            // lblEckigRundStich
            // 
            this.lblEckigRundStich.BackColor = System.Drawing.SystemColors.Control;
            this.lblEckigRundStich.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblEckigRundStich.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblEckigRundStich.Location = new System.Drawing.Point(6, 94);
            this.lblEckigRundStich.Name = "lblEckigRundStich";
            this.lblEckigRundStich.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblEckigRundStich.Size = new System.Drawing.Size(235, 19);
            this.lblEckigRundStich.TabIndex = 1;
            this.lblEckigRundStich.Tag = "C002905";
            this.lblEckigRundStich.Text = "Stichhöhe (1/2 = Halbkreis)";
            // 
            // optEckigRundModus
            // 
            this.optEckigRundModus.CheckedChanged += new System.EventHandler(this.optEckigRundModus_CheckedChanged);
            // 
            // frmEckigRund
            // 
            this.AcceptButton = this.m_Ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.m_Cancel;
            this.ClientSize = new System.Drawing.Size(305, 350);
            this.Controls.Add(this.chkEckigRund);
            this.Controls.Add(this.rahEckigRundModus);
            this.Controls.Add(this.m_Cancel);
            this.Controls.Add(this.m_Ok);
            this.Controls.Add(this.ediEckigRundStich);
            this.Controls.Add(this.picEckigRund);
            this.Controls.Add(this.lblEckigRundStich);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEckigRund";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ShowInTaskbar = false;
            this.Tag = "C002901";
            this.Text = "Festlegungen für innen rund";
            this.Load += new System.EventHandler(this.frmEckigRund_Load);
            this.rahEckigRundModus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picEckigRund)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optEckigRundModus)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #region Control event handler

        /// <summary>
        /// Disposes the component container, which owns the radio-button array, and the sketch box
        /// before the base form is cleaned up.
        /// </summary>
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
            {
                components.Dispose();

                picEckigRund.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Entry point for callers: it snapshots the target's values, shows the dialog modally and
        /// returns true only when Ok closed it with a change. piNrEr is ignored for "B".
        /// </summary>
        public bool EingabeEckigRundOk(string psWo, int piNrEr = 0)
        {
            msWo = psWo;

            switch (psWo)
            {
                case "B":
                    // "B" has no index, so the sketch key becomes just "B"; mtEinlER keeps its
                    // previous contents and is never used for this target.
                    msNr = string.Empty;
                    msMerkStich = gtAeIr.sStichEckigRund;
                    myModusEckigRund = gtAeIr.yModusEckigRund;
                    myWoEckigRund = gtAeIr.yWoEckigRund;

                    break;
                case "F":
                    // Convert.ToInt16 throws OverflowException if piNrEr is outside the short
                    // range.
                    miNrEr = Convert.ToInt16(piNrEr);
                    // The clone must be taken before ShowDialog, because the radio handler changes
                    // the live entry directly.
                    mtEinlER = Public50.BSflgER[piNrEr].Clone();
                    myModusEckigRund = Public50.BSflgER[piNrEr].yModusEckigRund;
                    msMerkStich = Public50.BSflgER[piNrEr].sStich;
                    msNr = Convert.ToString(miNrEr);

                    break;
                case "E":
                    miNrEr = Convert.ToInt16(piNrEr);
                    mtEinlER = Public50.BSeinlER[piNrEr].Clone();
                    myModusEckigRund = Public50.BSeinlER[piNrEr].yModusEckigRund;
                    msMerkStich = Public50.BSeinlER[piNrEr].sStich;
                    msNr = Convert.ToString(miNrEr);

                    break;
            }

            // Starting with the current mode equal to the stored mode means an unchanged mode does
            // not count as a change on Ok.
            myAktModusEckigRund = myModusEckigRund;

            // Blocks until OnOkClick or OnCancelClick calls Close; mbOk is read only after that.
            ShowDialog();

            return mbOk;
        }

        /// <summary>
        /// Filters each key typed into the Stich field. A comma is turned into a dot, backspace
        /// always passes, and any other character must appear in Public60.gsEingabeMenge[13].
        /// </summary>
        private void ediEckigRundStich_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
        {
            //Jede Eingabetaste wird überprüft

            if (eventArgs.KeyChar == ',')
            {
                eventArgs.KeyChar = '.';
                // Returning here means the dot produced from a comma is not checked against the
                // allowed set.
                return;
            }

            // Character 8 is backspace, which must stay usable even if it is not in the allowed
            // set.
            if (eventArgs.KeyChar != Strings.ChrW(8))
            {
                //Alle nicht erlaubten Zeichen löschen
                if (Strings.InStr(Public60.gsEingabeMenge[13], eventArgs.KeyChar.ToString(),
                    Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                {
                    // Setting the character to 0 and marking the event handled drops the key.
                    eventArgs.KeyChar = (char)0;
                    eventArgs.Handled = true;
                }
            }

        }

        /// <summary>
        /// Sets the captions, places the dialog beside the design panel, sets up the checkbox and
        /// the allowed modes, then selects the stored mode and fills in the Stich text.
        /// </summary>
        private void frmEckigRund_Load(object eventSender, EventArgs eventArgs)
        {
            var tmpAktS = string.Empty;
            GuiCallbacks.TexteFormular(false, this, true);

            optEckigRundModus[0].CheckedChanged += optEckigRundModus_CheckedChanged;
            optEckigRundModus[1].CheckedChanged += optEckigRundModus_CheckedChanged;

            // The checkbox is enabled only for "B" with mode 1, and only when CSaftmerk.bldr is
            // not 1; the radio handler keeps the same rule.
            chkEckigRund.Enabled = false;

            if ((msWo ?? "") == "B")
            {
                var tmpLocation = new Point(0, 0);
                tmpLocation = DesignPanel.conRahmen.PointToScreen(tmpLocation);

                // The dialog's top edge sits 60 pixels above the screen position of the panel's
                // origin, and Left is taken from the panel's Right property.
                Top = tmpLocation.Y - 60;
                Left = DesignPanel.conRahmen.Right;

                if (Public50.CSaftmerk.bldr != 1 & gtAeIr.yModusEckigRund == 1)
                {
                    chkEckigRund.Enabled = true;
                    // A yWoEckigRund value above 10 marks the box as checked; OnOkClick writes 11
                    // for checked and 1 for unchecked.
                    chkEckigRund.CheckState = gtAeIr.yWoEckigRund > 10
                        ? CheckState.Checked
                        : CheckState.Unchecked;
                }
            }
            else
            {
                var tmpLocation = new Point(0, 0);
                tmpLocation = DesignPanel.conFluegel.PointToScreen(tmpLocation);

                Top = tmpLocation.Y - 60;
                Left = DesignPanel.conFluegel.Right;
            }

            // Option 0 is enabled again first, because PruefeInnerhalbBeiEinleger may disable it
            // for "E".
            optEckigRundModus[0].Enabled = true;
            if ((msWo ?? "") == "E")
            {
                PruefeInnerhalbBeiEinleger();
            }

            // If this changes the button's state, CheckedChanged fires, which writes the mode into
            // the target and draws the sketch.
            optEckigRundModus[myModusEckigRund].Checked = true;
            // The stored text is turned into the form shown in the input field.
            ediEckigRundStich.Text = StringTools.ValMMStringToInputString(msMerkStich, true);

            tmpAktS = msWo + msNr;
            SkizzeEckigRund(ref tmpAktS);

        }

        /// <summary>
        /// Reacts only to the button that becomes checked, since unchecking the other one raises
        /// the same event.
        /// </summary>
        private void optEckigRundModus_CheckedChanged(object eventSender, EventArgs eventArgs)
        {

            var tmpBut = (RadioButton)eventSender;
            if (tmpBut.Checked)
            {
                short tmpIndex = optEckigRundModus.GetIndex(tmpBut);
                switch ((msWo ?? ""))
                {
                    case "B":
                        {
                            // For "B", index 0 also removes the checkbox flag from yWoEckigRund
                            // and disables the box; index 1 enables the box unless CSaftmerk.bldr
                            // is 1.
                            gtAeIr.yModusEckigRund = Convert.ToByte(tmpIndex);
                            if (tmpIndex == 0)
                            {
                                // The flag is stored as +10: for example, 11 becomes 1. A value of
                                // exactly 10 is left as it is.
                                if ((gtAeIr.yWoEckigRund > 10))
                                {
                                    gtAeIr.yWoEckigRund = Convert.ToByte(gtAeIr.yWoEckigRund - 10);
                                }
                                chkEckigRund.CheckState = CheckState.Unchecked;
                                chkEckigRund.Enabled = false;
                            }
                            else
                            {
                                if (Public50.CSaftmerk.bldr != 1)
                                {
                                    chkEckigRund.Enabled = true;
                                }
                            }

                            break;
                        }
                    case "F":
                        {
                            // These writes go to the live entry; Cancel or an error in OnOkClick
                            // replaces the entry with the mtEinlER snapshot.
                            Public50.BSflgER[miNrEr].yModusEckigRund = Convert.ToByte(tmpIndex);
                            break;
                        }
                    case "E":
                        {
                            Public50.BSeinlER[miNrEr].yModusEckigRund = Convert.ToByte(tmpIndex);
                            break;
                        }
                }
                myAktModusEckigRund = Convert.ToByte(tmpIndex);

                var tmpAktS = (msWo ?? "") + (msNr ?? "");
                SkizzeEckigRund(ref tmpAktS);
            }
        }

        /// <summary>
        /// Redraws the whole sketch on every paint, using the picture box's own drawing methods.
        /// </summary>
        private void picEckigRund_Paint(object eventSender, PaintEventArgs eventArgs)
        {
            string tmpAktS = (msWo ?? "") + (msNr ?? "");
            SkizzeEckigRund(ref tmpAktS);
        }

        #endregion

        #region Form Subs

        /// <summary>
        /// Draws a sketch of the opening. The width and height labels come from
        /// erfz27.EckigRundEingabeOk, which fills sngBreit and sngHoch; the error number it returns
        /// here is ignored. Mode 0 draws a frame down to y = 150. Mode 1 draws a frame down to y =
        /// 50, with dotted side lines from there down to 150. Two six-segment polylines rise from
        /// the bottom corners to the top centre, and a red line marks the height at the centre.
        /// </summary>
        private void SkizzeEckigRund(ref string psWo)
        {
            short i = 0, tmplen = 0;
            float x1 = 0;
            float y1 = 0;
            float x2 = 0;
            float y2 = 0;
            float tmpMitteX = 0;
            float tmpUntenY = 0;

            var tmpCol = Color.Black;

            var tmpBogenX = new float[7];
            var tmpBogenY = new float[7];

            var tmpText = string.Empty;

            var sngBreit = default(float);
            var sngHoch = default(float);

            short iFehlNr = 0;
            // psWo is the key, such as "B" or "E2".
            erfz27.EckigRundEingabeOk(psWo, false, ref iFehlNr, true, ref sngBreit, ref sngHoch);

            picEckigRund.Clear();

            x1 = 10;
            x2 = picEckigRund.ClientRectangle.Width - 10;
            tmpMitteX = (x1 + x2) / 2.0f;
            tmpUntenY = 150;

            y1 = 10;

            // The vertical values are fixed pixel positions, not values scaled from the real
            // dimensions.
            if (myAktModusEckigRund == 0)
            {

                y2 = 150;

                picEckigRund.Rectangle(x1, y1, picEckigRund.ClientRectangle.Width - 10, y2, Color.Black);

            }
            else
            {

                y2 = 50;

                picEckigRund.Rectangle(x1, y1,
                    picEckigRund.ClientRectangle.Width - 10, y2, Color.Black);

                picEckigRund.DrawStyle = DashStyle.Dot;

                picEckigRund.Line(x1, y2 + 1, x1, 150, Color.Black);
                picEckigRund.Line(picEckigRund.ClientRectangle.Width - 10, y2 + 1,
                    picEckigRund.ClientRectangle.Width - 10, (float)150, Color.Black);

                picEckigRund.DrawStyle = DashStyle.Solid;

            }

            //Bogen
            tmpBogenX[0] = x1;
            // Points are filled out of index order because each point halves the gap between
            // points already set: 4 from 0 and 6, then 3, 5, 2 and 1. With a client width of 290,
            // x1 = 10, the centre is 145, and the X values for indexes 0 to 6 are 10, 15.44,
            // 24.88, 43.75, 77.5, 111.25 and 145; the Y values run 150, 122, 105, 85, 65, 54, 50.
            tmpBogenY[0] = 150;
            tmpBogenX[6] = tmpMitteX;
            tmpBogenY[6] = 50;

            tmpBogenX[4] = tmpBogenX[0] + (tmpBogenX[6] - tmpBogenX[0]) / 2;
            tmpBogenY[4] = 65;

            tmpBogenX[3] = tmpBogenX[0] + (tmpBogenX[4] - tmpBogenX[0]) / 2;
            tmpBogenY[3] = 85;

            tmpBogenX[5] = tmpBogenX[4] + (tmpBogenX[6] - tmpBogenX[4]) / 2;
            tmpBogenY[5] = 54;

            tmpBogenX[2] = tmpBogenX[0] + (tmpBogenX[3] - tmpBogenX[0]) / 2 - 2;
            tmpBogenY[2] = 105;

            tmpBogenX[1] = tmpBogenX[0] + (tmpBogenX[2] - tmpBogenX[0]) / 2 - 2;
            tmpBogenY[1] = 122;

            // Six segments join the seven points in index order.
            for (i = 0; i <= 5; i++)
            {

                picEckigRund.Line(tmpBogenX[i], tmpBogenY[i], tmpBogenX[i + 1], tmpBogenY[i + 1], Color.Black);

            }

            //Gegen-Bogen
            tmpBogenX[0] = tmpMitteX;
            // The mirror arc fills its points in the order 2, 1, 3, 4, 5, adding 2 where the left
            // arc subtracts 2. With a width of 290 this gives X values 145, 178.75, 212.5, 246.25,
            // 265.13, 274.56 and 280, each a mirror of the left arc about 145.
            tmpBogenY[0] = 50;
            tmpBogenX[6] = x2;
            tmpBogenY[6] = 150;

            tmpBogenX[2] = tmpBogenX[0] + (tmpBogenX[6] - tmpBogenX[0]) / 2;
            tmpBogenY[2] = 65;

            tmpBogenX[1] = tmpBogenX[0] + (tmpBogenX[2] - tmpBogenX[0]) / 2;
            tmpBogenY[1] = 54;

            tmpBogenX[3] = tmpBogenX[2] + (tmpBogenX[6] - tmpBogenX[2]) / 2;
            tmpBogenY[3] = 85;

            tmpBogenX[4] = tmpBogenX[3] + (tmpBogenX[6] - tmpBogenX[3]) / 2 + 2;
            tmpBogenY[4] = 105;

            tmpBogenX[5] = tmpBogenX[4] + (tmpBogenX[6] - tmpBogenX[4]) / 2 + 2;
            tmpBogenY[5] = 122;

            for (i = 0; i <= 5; i++)
            {

                picEckigRund.Line(tmpBogenX[i], tmpBogenY[i], tmpBogenX[i + 1], tmpBogenY[i + 1], Color.Black);

            }

            // The red centre line runs from the base (150) to the top of the arc (50).
            picEckigRund.Line(tmpMitteX, tmpUntenY, tmpMitteX, 50, Color.Red);

            // The label boxes are filled in the background colour, so the lines under the text are
            // blanked out before printing.
            tmpCol = picEckigRund.BackColor;
            tmpText = StringTools.ValLengthString(sngBreit, 0, true);
            // tmplen is a short, so tmplen / 2 is integer division: a text 25 pixels wide is
            // offset by 12.
            tmplen = Convert.ToInt16(picEckigRund.TextWidth(tmpText));

            picEckigRund.Rectangle((tmpMitteX - (tmplen / 2)) - 2, y1 - 6,
                tmpMitteX + (tmplen / 2) + 3, y1 + 2, tmpCol, true);

            picEckigRund.Print(tmpText, (tmpMitteX - (tmplen / 2)), y1 - 6);

            // The height label is shown for mode 0, and for "E" in any mode.
            if ((myAktModusEckigRund == 0) | ((msWo ?? "") == "E"))
            {
                tmpText = StringTools.ValLengthString(sngHoch, 0, true);
                tmplen = Convert.ToInt16(picEckigRund.TextWidth(tmpText));
                if (myAktModusEckigRund == 1 && (msWo ?? "") == "E")
                {
                    // For "E" in mode 1, y2 is reset to 150 so the label is centred on the full
                    // height: (10 + 150) / 2 - 5 = 75 instead of (10 + 50) / 2 - 5 = 25.
                    y2 = 150;
                }
                picEckigRund.Rectangle(x1 - tmplen / 2, ((y1 + y2) / 2) - 5, x1 + (tmplen / 2) + 4,
                    ((y1 + y2) / 2) + 7, tmpCol, true);

                picEckigRund.Print(tmpText, 5, ((y1 + y2) / 2) - 5);
            }
        }

        /// <summary>
        /// For "E", disables mode 0 when the inserts that erfz27.DatenEinlegerER lists for miNrEr
        /// differ from one another. Entries are used from index 1, and tmpMax2 is their count. With
        /// fewer than two entries nothing is checked.
        /// </summary>
        private void PruefeInnerhalbBeiEinleger()
        {
            short j = 0, tmpMax2 = 0;
            float tmpKoppl1 = 0;
            float tmpKoppl2 = 0;
            var tmpStEinlg = new DatenEckigRundEinleger[2];

            Utility.Initialize(tmpStEinlg);
            erfz27.DatenEinlegerER(ref miNrEr, ref tmpMax2, ref tmpStEinlg);

            if (tmpMax2 > 1)
            {
                // For each entry, breite minus the eKoppl of its SSHfeinla record is the value
                // compared against the first entry.
                tmpKoppl1 = Public50.BS1einl[tmpStEinlg[1].iIdx].breite - Public50.SSHfeinla[
                   Public50.BS1einl[tmpStEinlg[1].iIdx].iStdA].eKoppl;

                // Koppelmaß vom ersten Einleger

                j = 2;
                // The first difference found, whether in profile depth or in this value, disables
                // option 0 and ends the check.
                while (j <= tmpMax2)
                {
                    if (Public50.BS1felds[tmpStEinlg[1].iProfil].einlg.ay -
                        Public50.BS1felds[tmpStEinlg[1].iProfil].einlbr !=
                        Public50.BS1felds[tmpStEinlg[j].iProfil].einlg.ay -
                        Public50.BS1felds[tmpStEinlg[j].iProfil].einlbr)
                        // Profiltiefe ohne Glas
                    {
                        optEckigRundModus[0].Enabled = false;
                        return;
                    }
                    tmpKoppl2 = (Public50.BS1einl[tmpStEinlg[j].iIdx].breite - Public50.SSHfeinla[
                        Public50.BS1einl[tmpStEinlg[j].iIdx].iStdA].eKoppl);
                    if (tmpKoppl1 != tmpKoppl2)
                    {
                        optEckigRundModus[0].Enabled = false;
                        // Breiten verschieden
                        return;
                    }
                    j = Convert.ToInt16(j + 1);
                }
            }
        }

        #endregion

        #region Form event handler

        /// <summary>
        /// Writes the chosen mode, validates and stores the Stich text, and then either removes the
        /// Stich (iultig &lt; 0), confirms it (0), or reports an error (&gt; 0) and keeps the
        /// dialog open.
        /// </summary>
        private void OnOkClick(object sender, EventArgs e)
        {
            short i = 0;
            short iultig = 0;
            short iultigenr = 0;
            bool bEingesetzt = false;
            float sngBreit = 0;
            float sngHoch = 0;
            string tmpEdit = null;

            mbOk = false;

            // Any state other than option 0 being checked stores mode 1.
            if (optEckigRundModus[0].Checked)
            {
                switch ((msWo ?? ""))
                {
                    case "B":
                        gtAeIr.yModusEckigRund = 0;
                        break;
                    case "F":
                        Public50.BSflgER[miNrEr].yModusEckigRund = 0;
                        break;
                    case "E":
                        Public50.BSeinlER[miNrEr].yModusEckigRund = 0;
                        break;
                }
            }
            else
            {
                switch ((msWo ?? ""))
                {
                    case "B":
                        gtAeIr.yModusEckigRund = 1;
                        break;
                    case "F":
                        Public50.BSflgER[miNrEr].yModusEckigRund = 1;
                        break;
                    case "E":
                        Public50.BSeinlER[miNrEr].yModusEckigRund = 1;
                        break;
                }
            }

            tmpEdit = Strings.LTrim(Strings.RTrim(ediEckigRundStich.Text));

            short tmpTähler = 0, tmpNenner = 0;
            // A fraction is accepted only as exactly "1/2": any other fraction sets error 475, and
            // "1/2" for "E" sets 476. A non-fraction that reads as length 0, including empty text,
            // sets -1, which removes the Stich.
            if (StringTools.IstTeiler(tmpEdit, ref tmpTähler, ref tmpNenner))
            {
                if (tmpEdit != "1/2")
                {
                    //halbkreis und teiler
                    iultig = 475;
                }
                else
                {
                    if ((msWo ?? "") == "E")
                    {
                        //halbkreis bei Zweit Einleger Fehlermeldung
                        iultig = 476;
                    }
                }
            }
            else
            {
                if (StringTools.ValLengthInput(tmpEdit) == (float)0.0)
                {
                    //keine Eingabe
                    iultig = -1;
                }
            }

            if (iultig == 0)
            {
                var tmpNr = (short)-1;

                switch ((msWo ?? ""))
                {
                    case "B":
                        // "B" stores the text converted to mm form, and "F" stores both the number
                        // and the raw text; both then run ALLG_EckigRundFaehig, which reports
                        // problems as bits in iultigenr. "E" skips that check.
                        gtAeIr.sStichEckigRund = StringTools.ValInputStringToMMString(tmpEdit, true, 1);
                        erfz27.ALLG_EckigRundFaehig("B", true, ref iultigenr, ref tmpNr);
                        break;
                    case "F":
                        Public50.BSflgER[miNrEr].eStich = ((float)StringTools.ValLengthInput(tmpEdit));
                        Public50.BSflgER[miNrEr].sStich = tmpEdit;
                        erfz27.ALLG_EckigRundFaehig("F", true, ref iultigenr, ref miNrEr);
                        break;
                    case "E":
                        Public50.BSeinlER[miNrEr].eStich = ((float)StringTools.ValLengthInput(tmpEdit));
                        Public50.BSeinlER[miNrEr].sStich = tmpEdit;
                        break;
                }
                // The lowest set bit among bits 0 to 6 picks the error 480 + bit. For example,
                // iultigenr = 12 has bits 2 and 3 set, so the error is 482.
                if (iultigenr > 0)
                {
                    for (i = 0; i <= 6; i++)
                    {
                        if ((iultigenr & Convert.ToInt64(Math.Pow(2, i))) > 0)
                        {
                            iultig = (short)(480 + i);
                            break;
                        }
                    }
                }

                if (iultig == 0)
                {
                    sngBreit = 0;
                    sngHoch = 0;
                    // The final check runs only when nothing failed so far, and it writes its own
                    // error number into iultig.
                    erfz27.EckigRundEingabeOk((msWo ?? "") + (msNr ?? ""), false, ref iultig, false, ref sngBreit, ref sngHoch);
                }
            }

            // Removal clears the Stich and, if an arc entry is linked, sets that BSbogen entry's
            // kz to 'F' and unlinks it. For "F"/"E" with an index above 0, the text of template
            // entry 0 is cleared too.
            if (iultig < 0)
            {
                switch ((msWo ?? ""))
                {
                    case "B":
                        gtAeIr.yWoEckigRund = 0;
                        gtAeIr.sStichEckigRund = "";
                        if (gtAeIr.iBogPtrEckigRund > 0)
                        {
                            Public50.BSbogen[gtAeIr.iBogPtrEckigRund].kz = 'F';
                            gtAeIr.iBogPtrEckigRund = 0;

                        }
                        break;
                    case "F":
                        Public50.BSflgER[miNrEr].eStich = 0;
                        Public50.BSflgER[miNrEr].sStich = "";
                        if (miNrEr > 0)
                        {
                            Public50.BSflgER[0].sStich = "";
                        }
                        if (Public50.BSflgER[miNrEr].iBogPtr > 0)
                        {
                            Public50.BSbogen[Public50.BSflgER[miNrEr].iBogPtr].kz = 'F';
                            Public50.BSflgER[miNrEr].iBogPtr = 0;

                        }
                        break;
                    case "E":
                        Public50.BSeinlER[miNrEr].eStich = 0;
                        Public50.BSeinlER[miNrEr].sStich = "";
                        if (miNrEr > 0)
                        {
                            Public50.BSeinlER[0].sStich = "";
                        }
                        if (Public50.BSeinlER[miNrEr].iBogPtr > 0)
                        {
                            Public50.BSbogen[Public50.BSeinlER[miNrEr].iBogPtr].kz = 'F';
                            Public50.BSeinlER[miNrEr].iBogPtr = 0;

                        }
                        break;
                }
            }
            else if (iultig == 0)
            {
                switch ((msWo ?? ""))
                {
                    case "B":
                        if (chkEckigRund.CheckState == CheckState.Checked)
                        {
                            // 11 encodes mode 1 with the checkbox set, matching the > 10 test used
                            // on load.
                            gtAeIr.yWoEckigRund = 11;
                        }
                        else
                        {
                            gtAeIr.yWoEckigRund = 1;
                        }
                        break;
                    case "F":
                        // Entry 0 works as a template: it is copied into the first slot from index
                        // 1 whose eStich is 0, or into a new slot added at the end, and its text
                        // is then cleared.
                        if (miNrEr == 0)
                        {
                            bEingesetzt = false;
                            // UBound gives the last index, so every slot from 1 up to the end is
                            // searched.
                            for (i = 1; i <= Convert.ToInt16(Microsoft.VisualBasic.Information.UBound(Public50.BSflgER, 1)); i++)
                            {
                                if (Public50.BSflgER[i].eStich == 0)
                                {
                                    bEingesetzt = true;
                                    Public50.BSflgER[i] = Public50.BSflgER[0].Clone();
                                    break;
                                }
                            }

                            if (!bEingesetzt)
                            {
                                //neuer Einleger
                                Public50.BSz.iFlgER = (short)(Public50.BSz.iFlgER + 1);
                                // The counter in BSz is increased first; the array is then resized
                                // to counter + 1 so that the new last index equals the counter.
                                Array.Resize(ref Public50.BSflgER, Public50.BSz.iFlgER + 1);
                                Utility.Initialize(Public50.BSflgER);

                                Public50.BSflgER[Public50.BSz.iFlgER] = Public50.BSflgER[0].Clone();
                            }
                            Public50.BSflgER[0].sStich = "";
                        }
                        break;
                    case "E":
                        if (miNrEr == 0)
                        {
                            bEingesetzt = false;
                            for (i = 1; i <= Convert.ToInt16(Microsoft.VisualBasic.Information.UBound(Public50.BSeinlER, 1)); i++)
                            {
                                if (Public50.BSeinlER[i].eStich == 0)
                                {
                                    bEingesetzt = true;
                                    Public50.BSeinlER[i] = Public50.BSeinlER[0].Clone();
                                    break;
                                }
                            }

                            if (!bEingesetzt)
                            {
                                //neuer Einleger
                                Public50.BSz.iEinlER = (short)(Public50.BSz.iEinlER + 1);
                                Array.Resize(ref Public50.BSeinlER, Public50.BSz.iEinlER + 1);
                                Utility.Initialize(Public50.BSeinlER);
                                Public50.BSeinlER[Public50.BSz.iEinlER] = Public50.BSeinlER[0].Clone();
                            }
                            Public50.BSeinlER[0].sStich = "";
                        }
                        break;
                }
            }

            // On an error every snapshot is restored, the error is recorded and evaluated, and
            // Close is not called, so the user can correct the input.
            if (iultig > 0)
            {
                //Fehler aufnehmen und auswerten
                switch ((msWo ?? ""))
                {
                    case "B":
                        gtAeIr.sStichEckigRund = msMerkStich;
                        gtAeIr.yModusEckigRund = myModusEckigRund;
                        break;
                    case "F":
                        Public50.BSflgER[miNrEr] = mtEinlER.Clone();
                        break;
                    case "E":
                        Public50.BSeinlER[miNrEr] = mtEinlER.Clone();
                        break;
                }

                var tmpAufgez = (short)0;
                Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, "", iultig, false);
                erfz04.ALLG_FEHL_auswerten(ref tmpAufgez);
            }
            else
            {
                // mbOk becomes true if the "B" checkbox flag, the mode or the trimmed Stich text
                // changed. Removal counts as a change: opening with "300" and clearing the field
                // gives iultig -1 and a different text.
                if (((msWo ?? "") == "B" & (myWoEckigRund != gtAeIr.yWoEckigRund)) ||
                    (myModusEckigRund != myAktModusEckigRund) ||
                    ((Strings.Trim(msMerkStich) ?? "") != (Strings.Trim(ediEckigRundStich.Text) ?? "")))
                {
                    mbOk = true;
                }

                Close();
            }

        }

        /// <summary>
        /// Restores every snapshot, including the mode that the radio handler wrote into the live
        /// records, and reports no change.
        /// </summary>
        private void OnCancelClick(object sender, EventArgs e)
        {
            mbOk = false;

            switch ((msWo ?? ""))
            {
                case "B":
                    gtAeIr.sStichEckigRund = msMerkStich;
                    gtAeIr.yModusEckigRund = myModusEckigRund;
                    gtAeIr.yWoEckigRund = myWoEckigRund;
                    break;
                case "F":
                    Public50.BSflgER[miNrEr] = mtEinlER.Clone();
                    break;
                case "E":
                    Public50.BSeinlER[miNrEr] = mtEinlER.Clone();
                    break;
            }
            Close();
        }

        #endregion
    }
}
