using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Sonderglas Löschen Dialog.
    /// </summary>
    public partial class frmSonder1Abfrage : DialogBase
    {
        /// <summary>
        /// Not reset by Loeschen, so on the same instance it keeps the last answer and Load copies
        /// it back into the check box. Its default is Unchecked.
        /// </summary>
        private System.Windows.Forms.CheckState miChecked;
        /// <summary>
        /// The glass type.
        /// </summary>
        private string msGlasArt = string.Empty;

        /// <summary>
        /// 0 means delete the special glass, 1 means leave the pane alone.
        /// </summary>
        private short miAuswahl;

        /// <summary>
        /// Initializes a new instance of the <see cref="frmSonder1Abfrage" /> class.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        public frmSonder1Abfrage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shows the dialog modally for one glass type and returns true only when it closes with
        /// OK. Both ref flags are written on every close, Cancel included, so callers should check
        /// the return value first.
        /// </summary>
        public bool Loeschen(string psGlasArt, ref bool pbSonderLoeschen, ref bool pbSonderAbfragen)
        {
            bool functionReturnValue = false;

            functionReturnValue = false;
            // Neither radio button starts checked, so if the user picks none the choice stays 0
            // and deletion is reported.
            this.miAuswahl = 0;
            this.m_SonderglasLoeschen.Checked = false;
            this.m_ScheibeNichtBearbeiten.Checked = false;
            this.msGlasArt = psGlasArt;

            System.Windows.Forms.DialogResult eResponse = this.ShowDialog();
            if ((eResponse == System.Windows.Forms.DialogResult.OK))
            {
                functionReturnValue = true;
            }

            if ((this.miAuswahl == 0))
            {
                pbSonderLoeschen = true;
            }
            else
            {
                pbSonderLoeschen = false;
            }

            if ((this.miChecked == System.Windows.Forms.CheckState.Checked))
            {
                pbSonderAbfragen = true;
            }
            else
            {
                pbSonderAbfragen = false;
            }
            return functionReturnValue;
        }

        /// <summary>
        /// Event handler for changing the check box value.
        /// </summary>
        /// <param name="eventSender">The event sender.</param>
        /// <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void OnSonder1AbfrageCheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            // Loeschen reads this field, not the control, so every change is stored here.
            this.miChecked = this.chkSonder1Abfrage.CheckState;
        }

        /// <summary>
        /// Event handler for loading the <see cref="frmSonder1Abfrage" /> dialog whereby
        /// the dialog controls get initialized.
        /// </summary>
        /// <param name="eventSender">The event sender.</param>
        /// <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void frmSonder1Abfrage_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
            GuiCallbacks.TexteFormular(false, this, true);
            // StartPosition is Manual, so these fixed coordinates decide where the dialog opens.
            this.Top = 35;
            this.Left = 50;
            // Runs after TexteFormular, so the glass type goes in front of the text as it stands
            // then; for "ABC" this gives "[ ABC ] nicht kombinierbar mit Sonderglas".
            this.lblSonder1Abfrage.Text = "[ " + this.msGlasArt + " ] " + this.lblSonder1Abfrage.Text;

            this.chkSonder1Abfrage.CheckState = this.miChecked;

        }

        /// <summary>
        /// Event handler for the checked change event of radio button <c> m_SonderglasLoeschen </c>.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void OnSonderglasLoeschenCheckedChanged(System.Object sender, System.EventArgs e)
        {
            if (this.m_SonderglasLoeschen.Checked)
            {
                this.miAuswahl = 0;
            }
        }

        /// <summary>
        /// Event handler for the checked change event of radio button <c> m_ScheibeNichtBearbeiten </c>.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void OnScheibeNichtBearbeitenCheckedChanged(object sender, System.EventArgs e)
        {
            if (this.m_ScheibeNichtBearbeiten.Checked)
            {
                this.miAuswahl = 1;
            }
        }

        /// <summary>
        /// Event handler for the OK Button.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void OnOkClick(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Event handler for the Cancel Button. 
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        private void OnCancelClick(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }
    }
}
