/*
 * Modal dialog for choosing a fill type: each radio button sets miAuswahl to 1 or 2, and
 * AuswahlGlasTyp shows the form and returns that value with whether OK closed it.
 */
using System;
using System.Windows.Forms;
using Telbetra.Framework.UI;

namespace Telbetra.Construction.Design.Forms
{
	public partial class frmGlasTyp : DialogBase
	{

		[System.Diagnostics.DebuggerNonUserCode()]
		public frmGlasTyp()
		{
			InitializeComponent();
		}

		/// <summary>
		/// piAuswahl is set even on cancel; only the return value tells OK apart.
		/// </summary>
		public bool AuswahlGlasTyp(ref short piAuswahl)
		{
			bool bOk = false;
			var result = this.ShowDialog();
			if (result == DialogResult.OK)
			{
				bOk = true;
			}
			piAuswahl = this.miAuswahl;
			return bOk;
		}

		/// <summary>
		/// Stays 1 if no radio button gets checked.
		/// </summary>
		private short miAuswahl = 1;
		private void frmGlasTyp_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			GuiCallbacks.TexteFormular.Invoke(false, this, true);
			this.Top = 35;
			this.Left = 50;
		}

		private void OnStandardGlasCheckedChanged(object sender, EventArgs e)
		{
			// Unchecking also raises this event, so only the checked button writes.
			if (this.m_StandardGlas.Checked)
			{
				this.miAuswahl = 1;
			}
		}

		private void OnSandwichFuellungCheckedChanged(object sender, EventArgs e)
		{
			if (this.m_SandwichFuellung.Checked)
			{
				this.miAuswahl = 2;
			}
		}

		private void OnOkClick(object sender, EventArgs e)
		{
           // ShowDialog's result comes from the button's DialogResult.
           Close();
        }

		private void OnCancelClick(object sender, EventArgs e)
		{
			Close();
		}
	}
}
