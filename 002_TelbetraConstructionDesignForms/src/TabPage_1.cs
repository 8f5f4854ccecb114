/*
 * Hosts a drawing canvas and routes input from it and from controls owned by a shared dockable
 * panel to module callbacks. InitializeComponent builds either a K3Tec or a standard canvas,
 * chosen by a global switch. Event wiring is split three ways: Initialize wires the canvas, the
 * picture boxes and button images; the Load handler wires the list view and buttons and walks
 * control trees by name; Dispose removes those same handlers again. Most handlers first ask
 * Callbacks.Modul_Initialisiert which module is active, then forward to GuiCallbacks, and send any
 * exception to ALLG_ProgrammEndeBeiFehler.
 */
namespace Telbetra.Construction.Design.Forms
{
    using System;
    using System.Windows.Forms;
    using Telbetra.Construction.Design.Controls;
    using Telbetra.Construction.Design.Forms.Common;
    using Telbetra.Construction.Design.Shared;
    using Telbetra.Framework;
    using Telbetra.Construction.Design.Forms.DockablePanel;
    using Microsoft.VisualBasic; // Für die VB-Programmteile. Sonst jedoch nicht sinnvoll

	/// <summary>
	/// The page owns only the canvas; every other control it exposes belongs to the panel at
	/// DockablePanelProxy.Instance.Entwurf and is fetched from there on each access.
	/// </summary>
	[CLSCompliant(false)]
    public class TabPage_1 : TabPageData
    {
        /// <summary>
        /// Value of the VB Timer (seconds since midnight) when the last lkKoppeln click was
        /// accepted; KlickPauseVorbei compares against it, and both module branches of
        /// lkKoppeln_Click share it.
        /// </summary>
        private float meKlickZeit;
        /// <summary>
        /// Set by ItemCheck and cleared by ItemChecked, so each ItemCheck lets at most one
        /// following ItemChecked through to the module callbacks.
        /// </summary>
        private bool mbNachCheck = false;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Created in InitializeComponent, so it is non-null once the constructor returns; its
        /// DrawingArea may still be null and is checked before every use.
        /// </summary>
        public Telbetra.Construction.Design.Controls.Canvas Canvas;

        public TabPage_1() : base(1)
        {
            // Must run before the IsK3Tec check below, because the Canvas field is only created
            // inside InitializeComponent.
            InitializeComponent();
            
			if(this.Canvas.IsK3Tec())
			{
				AddK3TecStyles();
			}

			// These values override those set in InitializeComponent: the name "TabPage_1" becomes
			// "conEntwurf" and the size 784x472 becomes 1002x618.
			this.SuspendLayout();
			this.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Location = new System.Drawing.Point(3, 3);
			this.Name = "conEntwurf";
			this.Size = new System.Drawing.Size(1002, 618);
			this.TabIndex = 0;
			this.ResumeLayout(false);
        }

		/// <summary>
		/// Wiring happens only at runtime; in the designer the panel controls behind the properties
		/// are not touched. Dispose removes these handlers again, and its picture-box part uses the
		/// same DesignMode condition.
		/// </summary>
		public override void Initialize() 
		{
			if (!this.DesignMode)
			{
				// Die Eigenschaften werden zur Laufzeit gesetzt
				lkKoppeln.Imageliste = DesignPanel.imlProg; // Imageliste setzen
				lkKoppeln.ImageSetzen(1, 39);
				lkKoppeln.ToolTipDelegate = Public60.gdelTextHolen; // Delegateadresse zuweisen ... 
				lkKoppeln.TagAuswerten();

				// All three picture boxes share one Paint handler, which uses the sender's
				// GetIndex to tell them apart.
				this.picEntwurf0.Paint += this.picEntwurf_Paint;
				this.picEntwurf1.Paint += this.picEntwurf_Paint;
				this.picEntwurf2.Paint += this.picEntwurf_Paint;
				this.Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
				this.Canvas.HelpBar.VScrollBar.GotFocus += EventHandlers.picHilfe_GotFocus;
				this.Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;

				// The same null guard appears in InitializeComponent and Dispose, so the adds and
				// removes stay symmetric.
				if (this.Canvas.DrawingArea != null)
				{
					this.Canvas.DrawingArea.Click += EventHandlers.picMassbild_Click;
					this.Canvas.DrawingArea.DoubleClick += EventHandlers.picMassbild_DoubleClick;
					this.Canvas.DrawingArea.MouseDown += EventHandlers.picMassbild_MouseDown;
					this.Canvas.DrawingArea.MouseMove += EventHandlers.picMassbild_MouseMove;
					this.Canvas.DrawingArea.MouseUp += EventHandlers.picMassbild_MouseUp;
					this.Canvas.DrawingArea.KeyDown += EventHandlers.picMassbild_KeyDown;
					this.Canvas.DrawingArea.Paint += EventHandlers.picMassbild_Paint;
					this.Canvas.DrawingArea.DragDrop += EventHandlers.picMassbild_DragDrop;
					this.Canvas.DrawingArea.DragOver += EventHandlers.picMassbild_DragOver;
					this.Canvas.DrawingArea.GotFocus += EventHandlers.picMassbild_GotFocus;
				}

				this.MouseMove += EventHandlers.EventPropertiesMouseMove;

				// The arrow images match the key each button sends: Lage0..3 map to Up, Down, Left
				// and Right in cmdSitzEckeLage_Click.
				this.cmdSitzEckeEcke0.Image = ImageProvider.Instance.GetBitmap("Up");
				this.cmdSitzEckeEcke1.Image = ImageProvider.Instance.GetBitmap("Down");
				this.cmdSitzEckeLage0.Image = ImageProvider.Instance.GetBitmap("Up");
				this.cmdSitzEckeLage1.Image = ImageProvider.Instance.GetBitmap("Down");
				this.cmdSitzEckeLage2.Image = ImageProvider.Instance.GetBitmap("Left");
				this.cmdSitzEckeLage3.Image = ImageProvider.Instance.GetBitmap("Right");
			}
		}

		/// <summary>
		/// Each getter reads through the proxy on every call, so += in Load and -= in Dispose reach
		/// whichever control the panel holds at that moment.
		/// </summary>
		public ListenKopf lkKoppeln { get { return DockablePanelProxy.Instance.Entwurf.lkKoppeln; } }
		public Button cmdSitzEckeEcke0 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeEcke0; } }
		public Button cmdSitzEckeEcke1 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeEcke1; } }
		public Button cmdSitzEckeLage0 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeLage0; } }
		public Button cmdSitzEckeLage1 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeLage1; } }
		public Button cmdSitzEckeLage2 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeLage2; } }
		public Button cmdSitzEckeLage3 { get { return DockablePanelProxy.Instance.Entwurf.cmdSitzEckeLage3; } }
		public Button cmdF1Entwurf0 { get { return DockablePanelProxy.Instance.Entwurf.cmdF1Entwurf0; } }
		public Button cmdF1Entwurf1 { get { return DockablePanelProxy.Instance.Entwurf.cmdF1Entwurf1; } }
		public Button cmdEntwurfOk0 { get { return DockablePanelProxy.Instance.Entwurf.cmdEntwurfOk0; } }
		public Button cmdEntwurfOk1 { get { return DockablePanelProxy.Instance.Entwurf.cmdEntwurfOk1; } }
		public Telbetra.Construction.Design.Controls.PictureBox picEntwurf0 { get { return DockablePanelProxy.Instance.Entwurf.picEntwurf0; } }
		public Telbetra.Construction.Design.Controls.PictureBox picEntwurf1 { get { return DockablePanelProxy.Instance.Entwurf.picEntwurf1; } }
		public Telbetra.Construction.Design.Controls.PictureBox picEntwurf2 { get { return DockablePanelProxy.Instance.Entwurf.picEntwurf2; } }
		public Label lblEntwurf0 { get { return DockablePanelProxy.Instance.Entwurf.lblEntwurf0; } }
		public Label lblEntwurf1 { get { return DockablePanelProxy.Instance.Entwurf.lblEntwurf1; } }
		public Label lblEntwurf2 { get { return DockablePanelProxy.Instance.Entwurf.lblEntwurf2; } }
		public Label lblEntwurf3 { get { return DockablePanelProxy.Instance.Entwurf.lblEntwurf3; } }
		public TextBox ediEntwurf0 { get { return DockablePanelProxy.Instance.Entwurf.ediEntwurf0; } }
		public TextBox ediEntwurf1 { get { return DockablePanelProxy.Instance.Entwurf.ediEntwurf1; } }
		public TextBox ediEntwurf2 { get { return DockablePanelProxy.Instance.Entwurf.ediEntwurf2; } }
		public TextBox ediEntwurf3 { get { return DockablePanelProxy.Instance.Entwurf.ediEntwurf3; } }
		public Telbetra.Construction.Design.Controls.ListView livEntwKoppeln { get { return DockablePanelProxy.Instance.Entwurf.livEntwKoppeln; } }
		public GroupBox shpKoppeln { get { return DockablePanelProxy.Instance.Entwurf.shpKoppeln; } }
		public GroupBox rahSitzEckeEcke { get { return DockablePanelProxy.Instance.Entwurf.rahSitzEckeEcke; } }
		public GroupBox rahSitzEckeLage { get { return DockablePanelProxy.Instance.Entwurf.rahSitzEckeLage; } }

		/// <summary>
		/// Hands the canvas to base-class code that works through TabPageData.
		/// </summary>
		public override Canvas GetCanvas()
		{
			return this.Canvas;
		}

		/// <summary>
		/// The IsDisposed guard makes a repeat call do nothing. Exceptions from unhooking are
		/// swallowed so that base.Dispose in finally always runs. Handlers are removed in the
		/// reverse groups they were added: canvas, picture boxes, name-matched panel controls, then
		/// the explicit Load subscriptions.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (!this.IsDisposed)
			{
				try
				{
					this.Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
					this.Canvas.HelpBar.VScrollBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
					this.Canvas.HelpBar.Paint -= EventHandlers.picHilfe_Paint;

					if (this.Canvas.DrawingArea != null)
					{
						this.Canvas.DrawingArea.Click -= EventHandlers.picMassbild_Click;
						this.Canvas.DrawingArea.DoubleClick -= EventHandlers.picMassbild_DoubleClick;
						this.Canvas.DrawingArea.MouseDown -= EventHandlers.picMassbild_MouseDown;
						this.Canvas.DrawingArea.MouseMove -= EventHandlers.picMassbild_MouseMove;
						this.Canvas.DrawingArea.MouseUp -= EventHandlers.picMassbild_MouseUp;
						this.Canvas.DrawingArea.KeyDown -= EventHandlers.picMassbild_KeyDown;
						this.Canvas.DrawingArea.Paint -= EventHandlers.picMassbild_Paint;
						this.Canvas.DrawingArea.DragDrop -= EventHandlers.picMassbild_DragDrop;
						this.Canvas.DrawingArea.DragOver -= EventHandlers.picMassbild_DragOver;
						this.Canvas.DrawingArea.GotFocus -= EventHandlers.picMassbild_GotFocus;
					}

					this.MouseMove -= EventHandlers.EventPropertiesMouseMove;

					if (disposing && components != null)
					{
						components.Dispose();
					}
					if (!this.DesignMode)
					{
						this.picEntwurf0.Paint -= this.picEntwurf_Paint;
						this.picEntwurf1.Paint -= this.picEntwurf_Paint;
						this.picEntwurf2.Paint -= this.picEntwurf_Paint;
					}
					// Undoes the name-based wiring of ProcessControls, but only for the panel's
					// control tree.
					this.UnprocessControls(DockablePanelProxy.Instance.Entwurf.Controls);
					livEntwKoppeln.Enter -= this.livEntwKoppeln_Enter;
					livEntwKoppeln.KeyUp -= this.livEntwKoppeln_KeyUp;
					livEntwKoppeln.MouseUp -= this.livEntwKoppeln_MouseUp;
					livEntwKoppeln.ItemCheck -= this.livEntwKoppeln_ItemCheck;
					livEntwKoppeln.ItemChecked -= this.livEntwKoppeln_ItemChecked;
					picEntwurf0.KeyDown -= this.picEntwurf_KeyDown;
					cmdSitzEckeEcke0.Click -= this.cmdSitzEckeEcke_Click;
					cmdSitzEckeEcke1.Click -= this.cmdSitzEckeEcke_Click;
					cmdEntwurfOk0.Click -= this.cmdEntwurfOk_Click;
					cmdEntwurfOk1.Click -= this.cmdEntwurfOk_Click;
					livEntwKoppeln.MouseClick -= this.livEntwKoppeln_MouseClick;
					lkKoppeln.Click -= this.lkKoppeln_Click;
				}
				catch
				{
				}
				finally
				{
					base.Dispose(disposing);
				}
			}
		}

		#region "control arrays helpers"
		/// <summary>
		/// Maps an index to one of the numbered F1 buttons; 0 and 1 are valid, and any other index
		/// returns null.
		/// </summary>
		public Button cmdF1Entwurf(int index) // needed for iteration
		{
			Button c = null;
			switch (index)
			{
				case 0:
					c = cmdF1Entwurf0;
					break;
				case 1:
					c = cmdF1Entwurf1;
					break;

			}

			return c;
		}

		/// <summary>
		/// Valid indices are 0 to 2, matching picEntwurf0..2; any other index returns null.
		/// </summary>
		public Telbetra.Construction.Design.Controls.PictureBox picEntwurf(int index) // needed for iteration
		{
			Telbetra.Construction.Design.Controls.PictureBox c = null;
			if (index == 0)
			{
				c = picEntwurf0;
			}
			else if (index == 1)
			{
				c = picEntwurf1;
			}
			else if (index == 2)
			{
				c = picEntwurf2;
			}

			return c;
		}

		/// <summary>
		/// Valid indices are 0 and 1; any other index returns null.
		/// </summary>
		public Button cmdSitzEckeEcke(int index) // needed for iteration
		{
			Button c = null;
			switch (index)
			{
				case 0:
					c = cmdSitzEckeEcke0;
					break;
				case 1:
					c = cmdSitzEckeEcke1;
					break;

			}

			return c;
		}

		/// <summary>
		/// Valid indices are 0 to 3, matching the Up, Down, Left and Right buttons; any other index
		/// returns null.
		/// </summary>
		public Button cmdSitzEckeLage(int index) // needed for iteration
		{
			Button c = null;
			switch (index)
			{
				case 0:
					c = cmdSitzEckeLage0;
					break;
				case 1:
					c = cmdSitzEckeLage1;
					break;
				case 2:
					c = cmdSitzEckeLage2;
					break;
				case 3:
					c = cmdSitzEckeLage3;
					break;

			}

			return c;
		}

		/// <summary>
		/// Index 0 is the OK (yes) button and 1 the no button, as cmdEntwurfOk_Click reads them;
		/// other indices return null.
		/// </summary>
		public Button cmdEntwurfOk(int index) // needed for iteration
		{
			Button c = null;
			switch (index)
			{
				case 0:
					c = cmdEntwurfOk0;
					break;
				case 1:
					c = cmdEntwurfOk1;
					break;

			}

			return c;
		}

		/// <summary>
		/// Valid indices are 0 to 3; other indices return null.
		/// </summary>
		public Label lblEntwurf(int index) // needed for iteration
		{
			Label c = null;
			switch (index)
			{
				case 0:
					c = lblEntwurf0;
					break;
				case 1:
					c = lblEntwurf1;
					break;
				case 2:
					c = lblEntwurf2;
					break;
				case 3:
					c = lblEntwurf3;
					break;

			}

			return c;
		}

		/// <summary>
		/// Used by ediEntwurf_KeyUp to get back from a sender index to its text box; valid indices
		/// are 0 to 3, and others return null.
		/// </summary>
		public TextBox ediEntwurf(int index) // needed for iteration
		{
			TextBox c = null;
			switch (index)
			{
				case 0:
					c = ediEntwurf0;
					break;
				case 1:
					c = ediEntwurf1;
					break;
				case 2:
					c = ediEntwurf2;
					break;
				case 3:
					c = ediEntwurf3;
					break;

			}

			return c;
		}


		/// <summary>
		/// Wired by name in ProcessControls. GetIndex runs outside the try block, so only failures
		/// inside the callback reach the error handler.
		/// </summary>
		private void cmdF1Entwurf_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = ((Control)eventSender).GetIndex();

			try
			{
				// Kurzinformation: Taste <F1>
				// ... wurde in einem der Fenster gedrückt !
				GuiCallbacks.FMOP_F1.Invoke(Index);
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Simulates a key press on the seat-corner action: button 0 sends Keys.Prior (Page Up) and
		/// button 1 sends Keys.Next (Page Down). ShiftKey 0 and bSpeichern false go in by ref, and
		/// whatever the callback writes back is dropped.
		/// </summary>
		private void cmdSitzEckeEcke_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = ((Control)eventSender).GetIndex();
			short ShiftKey = 0;
			bool bSpeichern = false;

			try
			{
				switch (Index)
				{
					case 0:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Prior, ref bSpeichern); // Form
						break;
					case 1:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Next, ref bSpeichern); // Form
						break;
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Wired by name in ProcessControls, not in Load. Button 0..3 send Up, Down, Left and
		/// Right, with no modifier.
		/// </summary>
		private void cmdSitzEckeLage_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = ((Control)eventSender).GetIndex();
			short ShiftKey = 0;
			bool bSpeichern = false;

			try
			{
				switch (Index)
				{
					case 0:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Up, ref bSpeichern); // Form
						break;
					case 1:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Down, ref bSpeichern); // Form
						break;
					case 2:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Left, ref bSpeichern); // Form
						break;
					case 3:
						GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey, Keys.Right, ref bSpeichern); // Form
						break;

				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// In picture-input mode, index 0 confirms and any other index cancels. In the seat helper
		/// mode, both buttons call the same OK action. If neither module is active, the click does
		/// nothing.
		/// </summary>
		private void cmdEntwurfOk_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = ((Control)eventSender).GetIndex();

			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.TPFM_Bildeingabe))
				{
					if (Index == 0)
					{ // Ja geklickt
						GuiCallbacks.FMOP_TASTE_OK.Invoke();
					}
					else
					{ // Nein geklickt
						GuiCallbacks.FMOP_TASTE_ESC.Invoke();
					}
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.SECK_Bildfeld_Sitz_Hilfsfeld)) // B004b, neue Sitzeckenbestimmung
				{
					GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion_Ok.Invoke(); // per se "Ja", Modul bestimmt Richtigkeit
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Leaves before the index is read whenever the shortening or seat-helper module is active,
		/// so those modes never see edit focus events.
		/// </summary>
		private void ediEntwurf_Enter(Object eventSender, EventArgs eventArgs)
		{
			if ((Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung)) ||
												Callbacks.Modul_Initialisiert.Invoke(ModulConstants.SECK_Bildfeld_Sitz_Hilfsfeld))
				return; // ignorieren unter folgender Voraussetzung ...

			short Index = ((Control)eventSender).GetIndex();

			try
			{

				// Kurzinformation: Ereignis <GotFocus>
				// ... trifft ein, wenn der Eingabe die Fokussierung eintrifft !
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.TPFM_Bildeingabe))
				{ // Form

					GuiCallbacks.FMOP_EDIT_GotFocus.Invoke(Index); 
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// The callback may rewrite Index and KeyAscii by ref. When the F1 picture or F1 list is
		/// shown and the form no longer has the stored user size, an error is recorded and
		/// evaluated, the size is restored, and the key is not forwarded.
		/// </summary>
		private void ediEntwurf_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			if ((Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung)) ||
												Callbacks.Modul_Initialisiert.Invoke(ModulConstants.SECK_Bildfeld_Sitz_Hilfsfeld))
				return; // ignorieren unter folgender Voraussetzung ...

			int KeyAscii = Convert.ToInt32(eventArgs.KeyChar);
			short Index = ((Control)eventSender).GetIndex();
			try
			{
				if ((Publicg.gtSchalter.bInF1Bild || Publicg.gtSchalter.bInF1Liste) && 
						((Width != Publicg.gtBenutzer.eFormWidth) || (Height != Publicg.gtBenutzer.eFormHeight)))
				{
					// Windows ist verschoben worden

					short rc = 0;

					Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty,
										(int)Service.EnuFehlerbehandlungsOptionen.ChildWindows, false);
					erfz04.ALLG_FEHL_auswerten(ref rc);

					SetBounds(Left, Top, Convert.ToInt32(Publicg.gtBenutzer.eFormWidth), Convert.ToInt32(Publicg.gtBenutzer.eFormHeight));
					
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.TPFM_Bildeingabe))
				{ // Form
					GuiCallbacks.FMOP_EDIT_KeyPress.Invoke(ref Index, ref KeyAscii); // Form
				}

				// Chr is applied only for codes up to 255; a larger code leaves KeyChar unchanged.
				// If the callback sets KeyAscii to 0, KeyChar becomes NUL and Handled stops the
				// box inserting it.
				if (KeyAscii <= 255)
					eventArgs.KeyChar = Microsoft.VisualBasic.Strings.Chr(KeyAscii);
				if (KeyAscii == 0)
					eventArgs.Handled = true;
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// The entry-count check runs for every key before any module test. In picture-input mode,
		/// F4 without modifiers in box 0 or 3, or Alt+Down in any box, opens F1; for example,
		/// Alt+Down in ediEntwurf1 calls FMOP_F1(1). Escape and Return are passed as key codes
		/// through the KeyPress callback and marked handled.
		/// </summary>
		private void ediEntwurf_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
			if ((Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung)) ||
											Callbacks.Modul_Initialisiert.Invoke(ModulConstants.SECK_Bildfeld_Sitz_Hilfsfeld))
				return; // ignorieren unter folgender Voraussetzung ...

			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short ShiftKey = DesignPanel.Zusatztaste(eventArgs);
			short Index = ((Control)eventSender).GetIndex();

			try
			{
				DesignPanel.EingabeAnzahlPruefung(ediEntwurf(Index));

				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.TPFM_Bildeingabe))
				{ // Form
					if (((((Index == 0) || (Index == 3)) &&
								((eventArgs.KeyCode == Keys.F4) && (ShiftKey == 0))) ||
								((eventArgs.KeyCode == Keys.Down) && eventArgs.Alt)))
					{

						GuiCallbacks.FMOP_F1.Invoke(Index); // Form
					}
					if ((eventArgs.KeyCode == Keys.Escape) || (eventArgs.KeyCode == Keys.Return))
					{

						GuiCallbacks.FMOP_EDIT_KeyPress.Invoke(ref Index, ref KeyCode); // Form
						eventArgs.Handled = true;
					}
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}


		/// <summary>
		/// meKlickZeit is updated before the callback runs, so a click whose callback throws still
		/// starts a new pause. A click that falls inside the pause is ignored. With neither module
		/// active, nothing happens.
		/// </summary>
		private void lkKoppeln_Click(Object sender, EventArgs e)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung))
				{
					// Kann auch durch Tastatur angesprungen werden
					if (KlickPauseVorbei(meKlickZeit))
					{
						 meKlickZeit = Convert.ToSingle(Microsoft.VisualBasic.DateAndTime.Timer);
						GuiCallbacks.KOPP_F1.Invoke(2);
					}
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.FP4U_Prufsystem))
				{
					if (KlickPauseVorbei(meKlickZeit))
					{
						meKlickZeit = Convert.ToSingle(Microsoft.VisualBasic.DateAndTime.Timer);
						GuiCallbacks.PRS_F1.Invoke();
					}
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Attached only to picEntwurf0. Convert.ToInt16 turns the Shift flag into 0 or 1.
		/// </summary>
		private void picEntwurf_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			try
			{
				short Index = 0;
				bool bSpeichern = false;
				short ShiftKey = Convert.ToInt16(eventArgs.Shift);

				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.SECK_Bildfeld_Sitz_Hilfsfeld))
				{
					 GuiCallbacks.SECK_Bildfeld_SitzEcke_Aktion.Invoke(ref ShiftKey,
								eventArgs.KeyCode,
								ref bSpeichern);
				}
				else
				{
					// The callback returns a menu entry index; only a positive value selects an
					// entry, and 0 or a negative value is ignored.
					Index = GuiCallbacks.DirektKey_Pruefen.Invoke(1, ref ShiftKey, (int)eventArgs.KeyCode); // Global

					if (Index > 0)
					{ // taucht im Menue auf !
						GuiCallbacks.Entwurf_Auswahl.Invoke(Index);
					}
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// While the global bKeinPaint switch is set, painting is skipped entirely and the picture
		/// keeps whatever the base control drew.
		/// </summary>
		private void picEntwurf_Paint(Object eventSender, PaintEventArgs eventArgs)
		{
			short Index = ((Control)eventSender).GetIndex();

			if (Publicg.gtSchalter.bKeinPaint)
				return;

			try
			{
				GuiCallbacks.Entwurf_Paint.Invoke(Index);
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Shortening mode takes precedence over the test system when both report as initialized.
		/// </summary>
		private void livEntwKoppeln_Enter(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung))
				{

					GuiCallbacks.KOPP_Liste_GotFokus.Invoke();
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.FP4U_Prufsystem))
				{

					GuiCallbacks.PRS_Liste_GotFokus.Invoke();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Only raises the flag; the actual forwarding waits for ItemChecked, after the new state
		/// has been applied.
		/// </summary>
		private void livEntwKoppeln_ItemCheck(Object eventSender, ItemCheckEventArgs eventArgs)
		{
			mbNachCheck = true;
		}

		private void livEntwKoppeln_ItemChecked(Object eventSender, ItemCheckedEventArgs eventArgs)
		{
			if (!mbNachCheck) return;
			mbNachCheck = false;
			// The item is fetched again from the list by its index; the flag was already cleared
			// above, so an early return below still uses up this check.
			ListViewItem Item = livEntwKoppeln.Items[eventArgs.Item.Index];

			try
			{
				// While bBemCheckAus is set, check changes are dropped and not forwarded.
				if (Publicg.gtSchalter.bBemCheckAus)
					return;

				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung))
				{

					// Item.Index + 1 passes a 1-based row number; for example, the third row
					// (index 2) is sent as 3.
					GuiCallbacks.KOPP_Liste_ItemCheck.Invoke(true, true, Item.Index + 1); // Modul
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.CAD4U_Ausgabe))
				{

					GuiCallbacks.TGUE_Liste_ItemCheck.Invoke(Item.Index + 1);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Finds the clicked row from the Y coordinate alone and passes it on as a 1-based number,
		/// or 0 when no row matches. A row with Top 20 and Height 17 matches Y from 21 to 36; Y at
		/// exactly 20 or 37 does not. If rows overlapped, the last matching row would win.
		/// </summary>
		private void livEntwKoppeln_MouseClick(Object sender, MouseEventArgs e)
		{
			int lItemNr = 0;

			try
			{
				foreach (ListViewItem objLoopItem in livEntwKoppeln.Items)
				{
					System.Drawing.Rectangle tempRect = objLoopItem.Bounds;
					if (tempRect.Top < e.Y && e.Y < objLoopItem.Bounds.Top + objLoopItem.Bounds.Height)
						lItemNr = objLoopItem.Index + 1;
				}

				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung))
				{
					var LogicalKeyDelVersteckeneElementeInTeileliste = false;
					GuiCallbacks.KOPP_Liste_ItemClick.Invoke(lItemNr, ref LogicalKeyDelVersteckeneElementeInTeileliste); 
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.CAD4U_Ausgabe))
				{

					GuiCallbacks.TGUE_Liste_ItemClick.Invoke(lItemNr);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Only the test system reacts to mouse-up in the list.
		/// </summary>
		private void livEntwKoppeln_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.FP4U_Prufsystem))
				{

					GuiCallbacks.PRS_Liste_MouseUp.Invoke();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		/// <summary>
		/// Modules are checked in a fixed order (shortening, CAD output, test system), and only the
		/// first active one receives the key.
		/// </summary>
		private void livEntwKoppeln_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short ShiftKey = DesignPanel.Zusatztaste(eventArgs);

			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.PGNV_Kuerzung))
				{

					GuiCallbacks.KOPP_Liste_Taste.Invoke(ref ShiftKey, KeyCode);
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.CAD4U_Ausgabe))
				{

					GuiCallbacks.TGUE_Liste_Taste.Invoke(ref ShiftKey, KeyCode);
				}
				else if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.FP4U_Prufsystem))
				{

					GuiCallbacks.PRS_Liste_KeyUp.Invoke(ref ShiftKey, KeyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

  #endregion
		/// <summary>
		/// Two trees are walked: this page's own controls (the canvas) and the panel's controls.
		/// The explicit subscriptions below cover controls the name rules in ProcessControls do not
		/// match, such as the Ecke and OK buttons.
		/// </summary>
		private void TabPage_1_Load(object sender, System.EventArgs e)
		{
			this.ProcessControls(this.Controls);
			this.ProcessControls(DockablePanelProxy.Instance.Entwurf.Controls);

			livEntwKoppeln.Enter += this.livEntwKoppeln_Enter;
			livEntwKoppeln.KeyUp += this.livEntwKoppeln_KeyUp;
			livEntwKoppeln.MouseUp += this.livEntwKoppeln_MouseUp;
			livEntwKoppeln.ItemCheck += this.livEntwKoppeln_ItemCheck;
			livEntwKoppeln.ItemChecked += this.livEntwKoppeln_ItemChecked;
			picEntwurf0.KeyDown += this.picEntwurf_KeyDown;
			cmdSitzEckeEcke0.Click += this.cmdSitzEckeEcke_Click;
			cmdSitzEckeEcke1.Click += this.cmdSitzEckeEcke_Click;
			cmdEntwurfOk0.Click += this.cmdEntwurfOk_Click;
			cmdEntwurfOk1.Click += this.cmdEntwurfOk_Click;
			livEntwKoppeln.MouseClick += this.livEntwKoppeln_MouseClick;
			lkKoppeln.Click += this.lkKoppeln_Click;
		}

		/// <summary>
		/// Walks the tree depth first. The exact type comparison means subclasses of TextBox or
		/// Button are not wired. A button matches the Lage rule when its name minus the last
		/// character is "cmdSitzEckeLage": cmdSitzEckeLage2 matches, but cmdSitzEckeLage12 does
		/// not.
		/// </summary>
		private void ProcessControls(ControlCollection ctrls)
		{
			foreach (Control ctrl in ctrls)
			{
				if (ctrl.GetType() == typeof(TextBox))
				{
					TextBox oEdit = (TextBox)ctrl;
					if (oEdit.Name.StartsWith("ediEntwurf"))
					{
						oEdit.Enter += this.ediEntwurf_Enter;
						oEdit.KeyUp += this.ediEntwurf_KeyUp;
						oEdit.KeyPress += this.ediEntwurf_KeyPress;
					}
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					Button btn = (Button)ctrl;
					if (btn.Name.Substring(0, 5) == "cmdF1")
					{
						btn.Click += this.cmdF1Entwurf_Click;
					}
					else if(btn.Name.Substring(0, btn.Name.Length - 1) == "cmdSitzEckeLage")
					{
						btn.Click += this.cmdSitzEckeLage_Click;
					}
				}

				ProcessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// Mirrors ProcessControls with the same name rules, so every handler added there is
		/// removed here when the same tree is passed.
		/// </summary>
		private void UnprocessControls(ControlCollection ctrls)
		{
			foreach (Control ctrl in ctrls)
			{
				if (ctrl.GetType() == typeof(TextBox))
				{
					TextBox oEdit = (TextBox)ctrl;
					if (oEdit.Name.StartsWith("ediEntwurf"))
					{
						oEdit.Enter -= this.ediEntwurf_Enter;
						oEdit.KeyUp -= this.ediEntwurf_KeyUp;
						oEdit.KeyPress -= this.ediEntwurf_KeyPress;
					}
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					Button btn = (Button)ctrl;
					if (btn.Name.Substring(0, 5) == "cmdF1")
					{
						btn.Click -= this.cmdF1Entwurf_Click;
					}
					else if(btn.Name.Substring(0, btn.Name.Length - 1) == "cmdSitzEckeLage")
					{
						btn.Click -= this.cmdSitzEckeLage_Click;
					}
				}

				UnprocessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// Only picture-input mode keeps normal tab navigation. Otherwise Tab is turned into a
		/// layout focus-change command, and returning true marks the key as handled so focus does
		/// not move by default.
		/// </summary>
		protected override bool ProcessTabKey(bool forward)
		{
			if (Callbacks.Modul_Initialisiert.Invoke(ModulConstants.TPFM_Bildeingabe))
			{
				return base.ProcessTabKey(forward);
			}
			else
			{
				DesignPanel.Instance.DoCommand((int)Command.EnuCommandLayout.FocusChange, string.Empty, false, false);
				return true;
			}
		}


		#region "Windows Form Designer generated code "
		/// <summary>
		/// The global switch bK3Tec_Entwurfszeichnungsfenster picks the canvas type. A K3Tec canvas
		/// also gets mouse, key and view event handler objects, a dash scale of 0.3 and view
		/// extents of -150, 550, -400 and 50. DrawingArea setup is wrapped in BeginInit/EndInit
		/// only when a drawing area exists. The Load handler is registered here, so the rest of the
		/// wiring depends on the page actually loading.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			if (Publicg.gtSchalter.bK3Tec_Entwurfszeichnungsfenster)
			{
				// 3D-Zeichenfläche erstellen
				this.Canvas = new Telbetra.Construction.Design.Controls.Canvas(Canvas.EnuDrawingAreaType.K3Tec, true, false);
				this.Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				this.Canvas.SetK3TecKeyEventInterface(new K3TecKeyEvents());
				this.Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
				this.Canvas.DashStyleScale = 0.3d;
				this.Canvas.SetViewMaxExtents(-50 - 100, 500 + 50, -400, 50);
			}
			else
			{
				this.Canvas = new Telbetra.Construction.Design.Controls.Canvas(Canvas.EnuDrawingAreaType.Standard, true, true);
			}

			if (this.Canvas.DrawingArea != null)
			{
				((System.ComponentModel.ISupportInitialize)(this.Canvas.DrawingArea)).BeginInit();
			}

			this.Canvas.SuspendLayout();
			this.SuspendLayout();

			this.Canvas.Dock = System.Windows.Forms.DockStyle.Fill;

			if (this.Canvas.DrawingArea != null)
			{
				this.Canvas.DrawingArea.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
				this.Canvas.DrawingArea.BackColor = System.Drawing.Color.White;
				this.Canvas.DrawingArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
				this.Canvas.DrawingArea.Cursor = System.Windows.Forms.Cursors.Default;
				this.Canvas.DrawingArea.DragIcon = null;
				this.Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
				this.Canvas.DrawingArea.DrawWidth = 1;
				this.Canvas.DrawingArea.Location = new System.Drawing.Point(5, 5);
				this.Canvas.DrawingArea.MouseIcon = System.Windows.Forms.Cursors.Default;
				this.Canvas.DrawingArea.Name = "DrawingArea";
				this.Canvas.DrawingArea.PointOfOrigin = new System.Drawing.Point(0, 0);
				this.Canvas.DrawingArea.Selectable = false;
				this.Canvas.DrawingArea.Size = new System.Drawing.Size(774, 402);
				this.Canvas.DrawingArea.TabIndex = 0;
				this.Canvas.DrawingArea.TabStop = false;
				this.Canvas.DrawingArea.Tag = "";
				this.Canvas.DrawingArea.TransformActive = true;
				this.Canvas.DrawingArea.TransformOriginX = 0;
				this.Canvas.DrawingArea.TransformOriginY = 0;
				this.Canvas.DrawingArea.TransformScaleFactorFloat = 1F;
			}
			this.Canvas.HelpBar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.Canvas.HelpBar.BackColor = System.Drawing.SystemColors.Control;
			this.Canvas.HelpBar.Cursor = System.Windows.Forms.Cursors.Default;
			this.Canvas.HelpBar.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Canvas.HelpBar.Location = new System.Drawing.Point(5, 411);
			this.Canvas.HelpBar.Name = "HelpBar";
			this.Canvas.HelpBar.Rows = 4;
			this.Canvas.HelpBar.Size = new System.Drawing.Size(774, 56);
			this.Canvas.HelpBar.TabIndex = 1;
			this.Canvas.HelpBar.TabStop = false;
			this.Canvas.HelpBar.Tag = "";
			this.Canvas.Location = new System.Drawing.Point(0, 0);
			this.Canvas.Name = "Canvas";
			this.Canvas.ShowHelp = true;
			this.Canvas.Size = new System.Drawing.Size(784, 472);
			this.Canvas.TabIndex = 1;

			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(this.Canvas);
			this.Name = "TabPage_1";
			this.Size = new System.Drawing.Size(784, 472);
			this.Load += new System.EventHandler(this.TabPage_1_Load);
			if (this.Canvas.DrawingArea != null)
			{
				((System.ComponentModel.ISupportInitialize)(this.Canvas.DrawingArea)).EndInit();
			}
			this.Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
