/*
 * Lets the user reorder the sides of a sash field by typing their sequence numbers separated by
 * "/", while a preview picture draws each number at the centre of its field. FLG_Seitenfolge seeds
 * the form's fields from its parameters, shows the form modally, and after a confirmed OK writes
 * the new order back through its ref parameters. Load fills the text box from a remembered
 * rectangle sequence or from the current numbers. OK runs FLG_Seitenfolge_Ok, which checks the
 * text, rebuilds miSnr and miAnz, and sets mbUpdaten. All arrays are 1-based, so index 0 is unused
 * and each array has count + 1 elements.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Text;
using Environment = System.Environment;
using Microsoft.VisualBasic;
using Telbetra.Construction.Design;
using Telbetra.Construction.Design.Constants;

namespace Telbetra.Construction.Design.Forms
{
    public partial class frmFlgSeitenfolge
    {
		/// <summary>
		/// The dialog's result: true only after OK passes validation, and it decides whether
		/// FLG_Seitenfolge writes anything back.
		/// </summary>
		private bool mbUpdaten;
		
		private bool mbRechteck;
		
		/// <summary>
		/// Holds the user's filled-profile setting while the preview is drawn without it.
		/// </summary>
		private bool mbGefuellteProfile;
		
		/// <summary>
		/// Lets FormClosing go ahead when true; when false, the first close attempt is refused.
		/// </summary>
		private bool mbClose;
		
		private short miElement;
		private short miFeldNr;
		/// <summary>
		/// miAnz is the current number of entries and may shrink after validation; miAnzMerk keeps
		/// the original count so every original sequence number can still be looked up.
		/// </summary>
		private short miAnz;
		private short miAnzMerk;
		private short[] miSnr;
		private short[] miLfdNr;
		
		/// <summary>
		/// After the dialog, each new position z22 gets the old sequence number of its side: for
		/// example, with old piSnr {_,5,7,9}, piLfdNr {_,1,2,3} and new miSnr {_,9,5}, the result
		/// is piLfdNr {_,3,1}. This matching must run before piSnr and piAnz are replaced, because
		/// it reads the old values.
		/// </summary>
		public bool FLG_Seitenfolge(ref bool pbRechteck, ref short piElement, ref short piFeldNr, ref short piAnz, ref short[] piSnr, ref short[] piLfdNr, ref short[] piFeldNrFolge)
		{
			short z22 = 0;
			short z23 = 0;
			mbUpdaten = false;
			mbRechteck = pbRechteck;
			miElement = piElement;
			miFeldNr = piFeldNr;
			miAnz = piAnz;
			miAnzMerk = miAnz;
			miSnr = erfz27.AllgClassCopy(piSnr);
			miLfdNr = erfz27.AllgClassCopy(piLfdNr);
			mbClose = true;
			ShowDialog();
			if (mbUpdaten)
			{
				piLfdNr = new short[miAnz + 1];
				Utility.Initialize(piLfdNr);
				z22 = (short) 1;
				while (z22 <= miAnz)
				{
					z23 = (short) 1;
					while (z23 <= piAnz)
					{
						if (miSnr[z22] == piSnr[z23])
						{
							piLfdNr[z22] = miLfdNr[z23];
							break;
						}
						z23++;
					}
					z22++;
				}
				piAnz = miAnz;
				piSnr = new short[piAnz + 1];
				Utility.Initialize(piSnr);
				piFeldNrFolge = new short[piAnz + 1];
				Utility.Initialize(piFeldNrFolge);
				z22 = (short) 1;
				while (z22 <= miAnz)
				{
					piSnr[z22] = miSnr[z22];
					// Every entry in the new order is given the dialog's single field number.
					piFeldNrFolge[z22] = piFeldNr;
					z22++;
				}
			}
			return mbUpdaten;
		}

		private void ediFlgSeitenfolge_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			// Backspace (character 8) is always let through; any other character not found in the
			// allowed set for this key code is swallowed.
			if (eventArgs.KeyChar != Strings.ChrW(8))
			{
				if (Strings.InStr(Public60.gsEingabeMenge[(int) eKeyCode.glKcEinlegerfolge], eventArgs.KeyChar.ToString(), CompareMethod.Binary) == 0)
				{
					eventArgs.KeyChar = '\0';
					eventArgs.Handled = true;
				}
			}
		}

		
		private void frmFlgSeitenfolge_Load(Object eventSender, EventArgs eventArgs)
		{
			short z24 = 0;
			string sNr = String.Empty;
			
			GuiCallbacks.TexteFormular.Invoke(false, this, true);

			Point z2altepunkt = new Point();
			z2altepunkt.X = 0;
			z2altepunkt.Y = 0;

			z2altepunkt = DesignPanel.conFluegel.PointToScreen(z2altepunkt);

			// Places the dialog next to the right edge of conFluegel, 30 pixels below that
			// control's top in screen coordinates.
			this.Top = z2altepunkt.Y + 30;
			this.Left = DesignPanel.conFluegel.Right;

			if (mbRechteck && (Public50.BSfeldupd[miFeldNr].iNrER == (int) eElement.glElBFluegel))
			{
				//gemerkte Einlegerfolge in Eingabefeld ausgeben
				sNr = Publicg.gtBenutzer.sEinlegerfolgeRechteck.Value;
				// A remembered sequence that is blank, or sorts at or below a string of spaces of
				// the same length, is replaced by the default "1/2/3/4".
				if (sNr.CompareTo(Strings.Space(Strings.Len(sNr))) <= 0)
				{
					sNr = "1/2/3/4";
				}
			}
			else
			{
				// Builds the current order as text, for example miLfdNr {_,3,1,2} becomes "3/1/2".
				sNr = Convert.ToString(miLfdNr[1]);
				z24 = (short) 2;
				while (z24 <= miAnz)
				{
				    sNr = sNr + "/" + miLfdNr[z24].ToString();
				    z24++;
				}
			}

			ediFlgSeitenfolge.Text = sNr;
		}


        /// <summary>
        /// Snapshot of the global display parameters, taken at the start of each paint and put back
        /// at its end.
        /// </summary>
        private Types.DarstellungsParameter mtDarstPar = new Types.DarstellungsParameter();
		
		/// <summary>
		/// Changes the global display settings and switches only for this drawing, and restores
		/// each one afterwards. The global parameters are restored last, so the number overlay is
		/// drawn with the overridden origin, zoom and field as well.
		/// </summary>
		private void picFlgEinlFolge_Paint(Object eventSender, PaintEventArgs eventArgs)
		{
            mtDarstPar = Publicg.gtDarstPar.Clone();

            DesignPanel.Instance.pushMassbild(picFlgEinlFolge);

            Publicg.gtDarstPar.iXnull = (short)40;
            Publicg.gtDarstPar.iYnull = (short)40;
            Publicg.gtDarstPar.iTextBreite = (short)10;
            Publicg.gtDarstPar.iTextHoehe = (short)10;

            Publicg.gtDarstPar.iNr[(int)eBldzu.glBldEL] = miElement;
            Publicg.gtDarstPar.iZoom = (short)eStrZoom.glStrZoomNa;
            Publicg.gtDarstPar.iNr[(int)Publicg.gtDarstPar.iZoom] = miFeldNr;

            mbGefuellteProfile = Publicg.gtBenutzer.bGefuellteProfile;
            Publicg.gtBenutzer.bGefuellteProfile = false;

            Publicg.gtSchalter.bUmrissFibZeichnen = true;
            Publicg.gtSchalter.bClsMitHinterGrund2 = true;

            string dummy = string.Empty;
            if ( Publicg.gtSchalter.bBearbeitenBldEinleger )
            {
                dummy = "X";
            }
            else
            {
                dummy = "K";
            }

            // The mode string is "X" when insert editing is on and "K" otherwise.
            GuiCallbacks.BILD_darstellen.Invoke( ref dummy );

            Publicg.gtSchalter.bClsMitHinterGrund2 = false;
            Publicg.gtSchalter.bUmrissFibZeichnen = false;

            Publicg.gtBenutzer.bGefuellteProfile = mbGefuellteProfile;

            //Einlegerfolge darstellen
            if ( Publicg.gtDarstPar.iLauf == 1 )
            {
                if ( Publicg.gtSchalter.bBearbeitenBldEinleger )
                {
                    FLG_Seitenfolge_NrBld( Public50.BS1bldfelds );
                }
                else
                {
                    FLG_Seitenfolge_Nr( Public50.BS1felds );
                }
            }
            else
                if ( Publicg.gtSchalter.bBearbeitenBldEinleger )
            {
                FLG_Seitenfolge_NrBld( Public50.BS2bldfelds );
            }
            else
            {
                FLG_Seitenfolge_Nr( Public50.BS2felds );
            }

            DesignPanel.Instance.popMassbild();

            Publicg.gtDarstPar = mtDarstPar.Clone();
		}
		
		/// <summary>
		/// Draws each sequence number at the centre of its field's outer rectangle. For example,
		/// ax=100 and ex=300 give rbxm=200, which is converted to pixels and framed by a 20×20
		/// pixel box.
		/// </summary>
		private void FLG_Seitenfolge_Nr(Types.Tfeldseite[] BS0felds)
		{
			short z11 = 0;
			short xk = 0;
			short yk = 0;
			float rbxm = 0;
			float rbym = 0;
			Types.bildkoord z12 = new Types.bildkoord();
			string z21 = string.Empty;
			
			z11 = 1;
			while (z11 <= miAnz)
			{
				rbxm = BS0felds[miSnr[z11]].aussen.ax + BS0felds[miSnr[z11]].aussen.ex;
				rbxm = rbxm / 2;
				rbym = BS0felds[miSnr[z11]].aussen.ay + BS0felds[miSnr[z11]].aussen.ey;
				rbym = rbym / 2;

				GuiCallbacks.Pic_PixelUmrechnung.Invoke(rbxm, rbym, ref xk, ref yk);

				z12.ax = (short) (xk - 10);
				z12.ex = (short) (xk + 10);
				z12.ay = (short) (yk - 10);
				z12.ey = (short) (yk + 10);

				z21 = Convert.ToString(miLfdNr[z11]);

				GuiCallbacks.Pic_Nr_Zentrieren.Invoke(z12, z21, (short)7, true);
				z11++;
			}
		}
		
		/// <summary>
		/// Works the same way as FLG_Seitenfolge_Nr, but centres each number on the field's tEinlg
		/// rectangle.
		/// </summary>
		private void FLG_Seitenfolge_NrBld(Types.Tbldfeldseite[] BS0bldfelds)
		{
			short z11 = 0;
			short xk = 0;
			short yk = 0;
			float rbxm = 0;
			float rbym = 0;
			Types.bildkoord z12 = new Types.bildkoord();
			string z21 = string.Empty;
			
			//Felder
			z11 = 1;
			while (z11 <= miAnz)
			{
				rbxm = BS0bldfelds[miSnr[z11]].tEinlg.ax + BS0bldfelds[miSnr[z11]].tEinlg.ex;
				rbxm = rbxm / 2;
				rbym = BS0bldfelds[miSnr[z11]].tEinlg.ay + BS0bldfelds[miSnr[z11]].tEinlg.ey;
				rbym = rbym / 2;

                GuiCallbacks.Pic_PixelUmrechnung.Invoke(rbxm, rbym, ref xk, ref yk);

				z12.ax = (short) (xk - 10);
				z12.ex = (short) (xk + 10);
				z12.ay = (short) (yk - 10);
				z12.ey = (short) (yk + 10);

				z21 = Convert.ToString(miLfdNr[z11]);

				GuiCallbacks.Pic_Nr_Zentrieren.Invoke(z12, z21, (short)7, true);
				z11++;
			}
		}
		
		/// <summary>
		/// Each token becomes a number through Val, so an empty token counts as 0. The number must
		/// match one of the original sequence numbers, and it is mapped to that entry's side
		/// number. Fewer entries than before are accepted, and a repeated number is not rejected.
		/// For example, "3/1" against miLfdNr {_,1,2,3} and miSnr {_,5,7,9} gives miSnr {_,9,5} and
		/// miAnz 2.
		/// </summary>
		private bool FLG_Seitenfolge_Ok()
		{
			short BS0j = 0;
			short BS0a = 0;
			short BS0e = 0;
			bool BS0gefunden = false;
			string[] BS0w = null;
			string BS0zk = string.Empty;
			
			BS0zk = Strings.Trim(ediFlgSeitenfolge.Text);
			BS0w = Strings.Split(BS0zk, "/", -1, CompareMethod.Binary);
			// UBound returns the last index, so the entry count is BS0j + 1.
			BS0j = Convert.ToInt16(Information.UBound(BS0w, 1));

			if (BS0j < 0)
			{
				return false;
			}

            short[] BS0sa1 = new short[BS0j + 2];
            short[] BS0sa = new short[BS0j + 2];
            for (BS0a = 0; BS0a <= BS0j; BS0a++)
            {
                try
                {
                    BS0sa1[BS0a + 1] = Convert.ToInt16(StringTools.Val(BS0w[BS0a]));
                }
                catch (OverflowException)
                {
                    return false;
                }
                BS0gefunden = false;
                for (BS0e = 1; BS0e <= miAnzMerk; BS0e++)
                {
                    if (BS0sa1[BS0a + 1] == miLfdNr[BS0e])
                    {
                        BS0gefunden = true;
                        BS0sa[BS0a + 1] = miSnr[BS0e];
                        break;
                    }
                }

                if (!BS0gefunden)
                {
                    return false;
                }
            }

			// State is changed only here, after every token has passed, so a failed attempt leaves
			// miSnr and miAnz as they were.
			miAnz = (short) (BS0j + 1);
			BS0zk = string.Empty;
			miSnr = new short[miAnz + 1];
			Utility.Initialize(miSnr);
			for (BS0a = 1; BS0a <= miAnz; BS0a++)
			{
				miSnr[BS0a] = BS0sa[BS0a];
				BS0zk = BS0zk + Convert.ToString(BS0sa1[BS0a]);
				if (BS0a < miAnz)
				{
					BS0zk += "/";
				}
			}

			// The normalised text is remembered as the rectangle default only when all the
			// original entries are still present.
			if ((mbRechteck) && (miAnz == miAnzMerk))
			{
				Publicg.gtBenutzer.sEinlegerfolgeRechteck = (FixedString)BS0zk;
			}

			return true;
		}
		
		private void OnOkClick(Object eventSender, EventArgs eventArgs)
		{
			if (FLG_Seitenfolge_Ok())
			{
				mbClose = true;
				mbUpdaten = true;
				Close();
			}
			else
			{
				// The dialog stays open for correction.
				short dummy = 0;
				Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, "", 561, false);
				erfz04.ALLG_FEHL_auswerten(ref dummy);
				ediFlgSeitenfolge.Focus();
			}
		}
		
		private void OnCancelClick(Object eventSender, EventArgs eventArgs)
		{
			mbUpdaten = false;
			Close();
		}

		private void frmFlgSeitenfolge_FormClosing(Object eventSender, FormClosingEventArgs eventArgs)
		{
			// The refusal happens once: setting mbClose lets the next close attempt go through.
			if (!mbClose)
			{
				eventArgs.Cancel = true;
				mbClose = true;
				ediFlgSeitenfolge.Focus();
			}
		}
	}
}
