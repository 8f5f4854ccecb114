/*
 * Copies the spacer-input settings from Publicg.gtBenutzer into the dialog's checkboxes and radio
 * buttons on load, and writes them back only when Ok is clicked. Cancel closes the dialog without
 * touching any setting. Three flags map to single checkboxes, a bit mask maps to three checkboxes,
 * and an angle setting maps to two radio buttons.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using KUIDotNet.VB6;
using Microsoft.VisualBasic;

namespace Telbetra.Construction.Design.Forms
{
	public partial class frmEspOption : DialogBase
	{
		private void frmEspOption_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			GuiCallbacks.TexteFormular.Invoke(false, this, true);

			
			Point p = new Point(0, 0);
			// The control's origin is turned into screen coordinates so the dialog opens 30 pixels
			// below it.
			p = DesignPanel.conSprossen.PointToScreen(p);
			
			this.Top = Convert.ToInt32(p.Y + 30);
			// 0 / 25 is integer division and gives 0, so Left equals conSprossen.Right.
			this.Left = Convert.ToInt32(DesignPanel.conSprossen.Right - Convert.ToDouble(0 / 25));
			
			if (Publicg.gtBenutzer.bVermassungUmr)
			{
				chkEspOptionUmr[0].CheckState = CheckState.Checked;
			}
			if (Publicg.gtBenutzer.bSprosseF1KombiEin)
			{
				chkEspOptionUmr[1].CheckState = CheckState.Checked;
			}
			// This checkbox shows the inverse of the flag, and OnOkClick inverts it back.
			if (!Publicg.gtBenutzer.bKeineFeldNr600)
			{
				chkEspOptionUmr[2].CheckState = CheckState.Checked;
			}

			// Bits 0x1, 0x2 and 0x4 each drive one checkbox, so a mask of 5 checks boxes 0 and 2.
			if ((Publicg.gtBenutzer.iMassHilfspunkt & 0x1) > 0)
			{
				chkEspOptionHilf[0].CheckState = CheckState.Checked;
			}
			if ((Publicg.gtBenutzer.iMassHilfspunkt & 0x2) > 0)
			{
				chkEspOptionHilf[1].CheckState = CheckState.Checked;
			}
			if ((Publicg.gtBenutzer.iMassHilfspunkt & 0x4) > 0)
			{
				chkEspOptionHilf[2].CheckState = CheckState.Checked;
			}

			// Any value other than 1 selects the second option, which Ok then saves as 2.
			if (Publicg.gtBenutzer.iWinkelBezug == 1)
			{
				optEspOptionWinkel[0].Checked = true;
			}
			else
			{
				optEspOptionWinkel[1].Checked = true;
			}
		}

		private void OnOkClick(System.Object sender, System.EventArgs e)
		{

			if (chkEspOptionUmr[0].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.bVermassungUmr = true;
			}
			else
			{
				Publicg.gtBenutzer.bVermassungUmr = false;
			}
			
			if (chkEspOptionUmr[1].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.bSprosseF1KombiEin = true;
			}
			else
			{
				Publicg.gtBenutzer.bSprosseF1KombiEin = false;
			}
			
			if (chkEspOptionUmr[2].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.bKeineFeldNr600 = false;
			}
			else
			{
				Publicg.gtBenutzer.bKeineFeldNr600 = true;
			}

			// The mask is cleared first so unchecked boxes drop their bits, and boxes 0 and 2
			// together give 1 | 4 = 5.
			Publicg.gtBenutzer.iMassHilfspunkt = 0;
			if (chkEspOptionHilf[0].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.iMassHilfspunkt = (short)(Publicg.gtBenutzer.iMassHilfspunkt | 0x1);
			}
			if (chkEspOptionHilf[1].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.iMassHilfspunkt = (short)(Publicg.gtBenutzer.iMassHilfspunkt | 0x2);
			}
			if (chkEspOptionHilf[2].CheckState == CheckState.Checked)
			{
				Publicg.gtBenutzer.iMassHilfspunkt = (short)(Publicg.gtBenutzer.iMassHilfspunkt | 0x4);
			}

			if (optEspOptionWinkel[0].Checked)
			{
				Publicg.gtBenutzer.iWinkelBezug = 1;
			}
			else
			{
				Publicg.gtBenutzer.iWinkelBezug = 2;
			}

			Close();
		}

		private void OnCancelClick(System.Object sender, System.EventArgs e)
		{
			Close();
		}
	}
}
