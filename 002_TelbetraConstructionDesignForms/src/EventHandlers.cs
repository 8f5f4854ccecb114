using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Construction.Design.Sketches;
using Telbetra.Construction.Design.Shared;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Construction.Text;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Diagnostics;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Telbetra3d.Base;
using Telbetra.UI.Interop;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Telbetra.Construction.Design.Forms
{

	/// <summary>
	/// All state is held in static fields, so every handler reads and writes one shared set of
	/// flags. Handlers dereference DesignPanel.Instance and MainWindowProxy.Instance directly, so
	/// both must exist before any handler fires.
	/// </summary>
	public static class EventHandlers
	{

		// nur zur Erkennung von Änderungen der Programmteile
		private static short miPgmTeil;
		/// <summary>
		/// Time in seconds since midnight (DateAndTime.Timer) of the last tab entry.
		/// EventTabControlEnter logs the seconds elapsed since then and overwrites the value.
		/// </summary>
		private static float mePgmTeilZeit;
		/// <summary>
		/// Set by comAnbaute_KeyDown for every key except Return. The comAnbaute and comRolladen
		/// selection handlers ignore a change that arrives within 0.01 seconds of this stamp, so a
		/// selection change right after a key press is not applied; Return applies the selection
		/// directly instead.
		/// </summary>
		private static float meZeitKeyDown;
		/// <summary>
		/// Arms timFokus_Tick. It is set together with the timer's Enabled in EventTabControlEnter
		/// and cleared by the first tick that acts, which also stops the timer, so the focus step
		/// runs once per tab entry.
		/// </summary>
		private static bool mbTimerFokusAktiv;
		/// <summary>
		/// True only while EventTabControlEnter is running. SetToFocusAfterCurrentEventHandling
		/// accepts a focus target only during this window.
		/// </summary>
		private static bool mbInTabControlEnter;
		/// <summary>
		/// Records that a KeyDown in the F1 list or the F1 sketch was already processed, so the
		/// matching KeyUp does not process the same key again. Both control groups share this one
		/// flag.
		/// </summary>
		private static bool mbKommeAusKeyDown;
		/// <summary>
		/// Control to focus on the next armed timFokus tick. It is stored only during
		/// EventTabControlEnter and cleared once used.
		/// </summary>
		private static Control m_focusControlAfterCurrentEventHandling;
        
		
		/// <summary>
		/// All registrations sit inside one try, so an exception from any lookup (toolbar index,
		/// combo key, submenu index) ends registration at that point, and the subscriptions made
		/// before it stay attached. EventFormClosed detaches the six DesignPanel handlers added
		/// here.
		/// </summary>
		public static void AddEventHandlers()
		{
				try
				{
					// The toolbar indices and combo keys must match the ribbon layout, because the
					// selection handlers read the selected index back through the same index and
					// key. Toolbar 8 carries both comAnbaute and comRolladen.
					MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comAnbaute"].SelectedIndexChanged += comAnbaute_SelectedIndexChanged;
					MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comRolladen"].SelectedIndexChanged += comRolladen_SelectedIndexChanged;
					MainWindowProxy.Instance.ToolBars[4].ComboBoxes["comFluegel"].SelectedIndexChanged += comFluegel_SelectedIndexChanged;
					MainWindowProxy.Instance.ToolBars[5].ComboBoxes["comRahmen"].SelectedIndexChanged += comRahmen_SelectedIndexChanged;
					MainWindowProxy.Instance.ToolBars[1].ComboBoxes["comKoppeln"].SelectedIndexChanged += comKoppeln_SelectedIndexChanged;

					DesignPanel.Instance.MouseUp += frmErfassung2_MouseUp;
					DesignPanel.Instance.DragOver += frmErfassung2_DragOver;
					DesignPanel.Instance.DragDrop += frmErfassung2_DragDrop;
					
					DesignPanel.Instance.KeyDown += EventKeyDown;

                    DesignPanel.Instance.QATChanged += OnRibbonQATChanged;
                    DesignPanel.Instance.SizeChanged += frmErfassung2_SizeChanged;
					
					MainWindowProxy.Instance.Closing += new EventHandler<FormClosingEventArgs>(EventFormClosing);
					MainWindowProxy.Instance.Closed += new EventHandler<EventArgs>(EventFormClosed);

					DesignPanel.Instance.timFokus.Tick += timFokus_Tick;
					DesignPanel.Instance.GotFocus += designPanel_GotFocus;
					// Each submenu item under options sash items 2, 3, 4, 5, 6 and 9 gets its own
					// handler. Every one of those handlers checks option (index - 1) of the
					// Sprossen panel, so they differ only in which submenu they are attached to.
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[2].SubItems)
					{
						proxy.Click += mnuOptSpr2_Click;
					}
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[3].SubItems)
					{
						proxy.Click += mnuOptSpr3_Click;
					}
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[4].SubItems)
					{
						proxy.Click += mnuOptSpr4_Click;
					}
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[5].SubItems)
					{
						proxy.Click += mnuOptSpr5_Click;
					}
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[6].SubItems)
					{
						proxy.Click += mnuOptSpr6_Click;
					}
					foreach (var proxy in MainWindowProxy.Instance.OptionsSashBar.SubItems[9].SubItems)
					{
						proxy.Click += mnuOptSpr9_Click;
					}

					// Selected covers re-selection of the tab already current. Enter on each page
					// covers a switch to a new tab, and KeyUp on each page forwards keys to
					// Hauptauswahl_KeyUp.
					MainWindowProxy.Instance.TabControl.Selected += EventSelected;
					foreach (TabPageProxy tabProxy in MainWindowProxy.Instance.TabControl.TabPages)
					{
						tabProxy.Enter += EventTabControlEnter;
						tabProxy.KeyUp += cmdMain_KeyUp;
					}

					// Only the dropdown buttons of toolbar 6 are wired, and tbrMain_ButtonDropDown
					// acts on them only while the Sprossen module is initialized.
					foreach (var proxy in MainWindowProxy.Instance.ToolBars[6].DropDownButtons)
					{
						proxy.DropDownOpened += tbrMain_ButtonDropDown;
					}
					
				} catch (Exception ex)
				{
					ex.ToString();
				}
		}
		/// <summary>
		/// Entry point for K3Tec canvas mouse events. It converts the K3Tec state flags into the
		/// short button and modifier codes GuiCallbacks expects, then dispatches by event type. The
		/// dispatch is wrapped in its own try with an empty catch, so a failing callback does not
		/// stop the closing FinishGuiEventFromK3Tec call.
		/// </summary>
		public static void OnK3TecMouseEvent(MouseEventEnums.AT_Type type, MouseEventEnums.AT_States state, int screenX, int screenY, double worldX, double worldY, int wheelDelta)
		{
			if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
			{
				DesignPanel.Instance.GetMainPanelActionsInterface().BeginGuiEventFromK3Tec();
			}

			try
			{
				// World coordinates arrive as double and are narrowed to float for the ref
				// parameters. The *Erfz copies are the ones the callbacks may overwrite; xWorld
				// and yWorld keep the original values for later resets.
				float xWorld = System.Convert.ToSingle(worldX);
				float yWorld = System.Convert.ToSingle(worldY);
				float xWorldErfz = xWorld;
				float yWorldErfz = yWorld;
				Point xyScreen = new Point(screenX, screenY);

				// Button code: left 2, right 4, anything else 1, including no button at all, as on
				// plain moves. Left takes precedence when both left and right flags are set.
				short sButtonErfz = 0;
				short sShiftStateErfz = 0;
				if (((int)state & (int)MouseEventEnums.AT_States.AS_LBUTTON) != 0)
				{
					sButtonErfz = 2;
				}
				else if (((int)state & (int)MouseEventEnums.AT_States.AS_RBUTTON) != 0)
				{
					sButtonErfz = 4;
				}
				else
				{
					sButtonErfz = 1;
				}

				// Modifier bits: MENU adds 2, SHIFT adds 1, CONTROL adds 4. They combine, so MENU
				// with SHIFT gives 3 and all three give 7.
				if (((int)state & (int)MouseEventEnums.AT_States.AS_MENU) != 0)
				{
					sShiftStateErfz |= 2;
				}
				if (((int)state & (int)MouseEventEnums.AT_States.AS_SHIFT) != 0)
				{
					sShiftStateErfz |= 1;
				}
				if (((int)state & (int)MouseEventEnums.AT_States.AS_CONTROL) != 0)
				{
					sShiftStateErfz |= 4;
				}

				switch (type)
				{
					case MouseEventEnums.AT_Type.AT_DBLCLICK:
						{
							GuiCallbacks.Grafik_DblClick(xyScreen, ref xWorldErfz, ref yWorldErfz);

							break;
						}
					case MouseEventEnums.AT_Type.AT_DOWN:
						{
							// In the Sprossen module the canvas takes focus before the press is
							// handled, so key input after the click goes to the canvas.
							if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
							{
								DesignPanel.conSprossen.Canvas.SetFocus();
							}

							GuiCallbacks.Grafik_MouseDown(ref sButtonErfz, ref sShiftStateErfz, ref xWorldErfz, ref yWorldErfz);

							break;
						}
					case MouseEventEnums.AT_Type.AT_UP:
						{
							// While a drag is active, releasing the button completes it as a drop,
							// and no click or mouse-up is sent.
							if (Public60.gbDragDropAktiv)
							{
								GuiCallbacks.Grafik_DragDrop(ref xWorldErfz, ref yWorldErfz);
							}
							else
							{
								GuiCallbacks.Grafik_Click(xyScreen, ref xWorldErfz, ref yWorldErfz);

								// Grafik_Click takes the coordinates by ref and may overwrite
								// them. They are reset to the original world point so that
								// Grafik_MouseUp receives the real release position.
								xWorldErfz = xWorld;
								yWorldErfz = yWorld;

								GuiCallbacks.Grafik_MouseUp(ref sButtonErfz, ref sShiftStateErfz, ref xWorldErfz, ref yWorldErfz);
							}
							break;
						}
					case MouseEventEnums.AT_Type.AT_MOVE:
						{
							// During an active drag, moves go to Grafik_DragOver with a key state
							// of zero. Otherwise they are passed on as normal moves with button
							// and modifier codes.
							if (Public60.gbDragDropAktiv)
							{
								short sState = 0;

								GuiCallbacks.Grafik_DragOver(ref xWorldErfz, ref yWorldErfz, ref sState);
							}
							else
							{
								GuiCallbacks.Grafik_MouseMove(ref sButtonErfz, ref sShiftStateErfz, ref xWorldErfz, ref yWorldErfz);
							}

							break;
						}
					case MouseEventEnums.AT_Type.AT_MOUSEWHEEL:
						{
							// STRG ist in K3Tec MENU: bei Scrollen auf Zoom umschalten
							if (((int)state & (int)MouseEventEnums.AT_States.AS_MENU) != 0)
							{
								// Each wheel event scales the user scale factor by 1.5. Going up,
								// 1.0 becomes 1.5 and then 2.25; going down, 1.0 becomes about
								// 0.667. A delta of exactly 0 takes the downward branch. Without
								// MENU the wheel event does nothing here.
								if (wheelDelta > 0)
								{
									Publicg.gtDarstPar.eUserSkfaktor = Publicg.gtDarstPar.eUserSkfaktor * (float)1.5;
								}
								else
								{
									Publicg.gtDarstPar.eUserSkfaktor = Publicg.gtDarstPar.eUserSkfaktor / (float)1.5;
								}

								// Automatic zoom-all is turned off only for the redraw that
								// applies the new scale factor, then turned back on for later
								// redraws.
								DesignPanel.Instance.canvas().SetAutoZoomAll(false);

								DesignPanel.Instance.RefreshMassbild();

								DesignPanel.Instance.canvas().SetAutoZoomAll(true);
							}
							break;
						}
				}

			}
			catch (Exception exc) 
			{ 
			}

			// Runs whether or not the dispatch above threw, closing the bracket opened by
			// BeginGuiEventFromK3Tec.
			if (DesignPanel.Instance.GetMainPanelActionsInterface() != null)
			{
				DesignPanel.Instance.GetMainPanelActionsInterface().FinishGuiEventFromK3Tec();
			}
		}
		
		/// <summary>
		/// Recomputes the canvas's screen-to-world factor before notifying Grafik_K3TecViewChanged,
		/// so the callback sees the factor of the new view. A missing canvas skips only the
		/// recomputation, not the notification.
		/// </summary>
		public static void OnK3TecViewChangedEvent(System.Object sender)
		{
			try
			{
				Canvas canvas = DesignPanel.Instance.canvas();
				if (canvas != null)
				{
					canvas.CalcScreenWorldFactor();
				}
         
				GuiCallbacks.Grafik_K3TecViewChanged();
			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Only the Changed event value is acted on; all other values fall through without effect.
		/// </summary>
		public static void OnK3TecZeichnungEvent(EnuZeichnungEvent ev)
		{
			Canvas canvas;
			bool bDoInvalidateOld;

			try
			{
				// Zeichnung per Befehl geändert
				// dort wird kein Invalidate aufgerufen, daher hier nachholen

				if (ev == EnuZeichnungEvent.EnuZeichnungEventChanged)
				{
					canvas = DesignPanel.Instance.canvas();
					if (canvas != null)
					{
						// The canvas's DoInvalidate setting is saved, cleared for RefreshMassbild
						// and then put back to its previous value. The redraw therefore runs with
						// invalidation off, and whatever setting was there before returns
						// afterwards.
						bDoInvalidateOld = canvas.IsDoInvalidate();
						canvas.SetDoInvalidate(false);
						// nur Massbild direktzeichnen
						DesignPanel.Instance.RefreshMassbild();
						canvas.SetDoInvalidate(bDoInvalidateOld);
					}
				}
			
			}
			catch
			{
			}
		}
		
		/// <summary>
		/// First flags the canvas's CAD element list as changed, then shows DeleteUserElems for the
		/// current tab unless the tab is one of the excluded indices. This handler only ever shows
		/// the command; it never hides it.
		/// </summary>
		public static void OnK3TecNewCADElementEvent(System.Object sender)
		{
			Canvas canvas;

			try
			{
				// neues CAD-Element bzw. den zugehörigen QUS-Eintrag in Zeichnung
				// jetzt kann Button "Erstellen mit Bezug" freigeschaltet werden.
				canvas = DesignPanel.Instance.canvas();
				if (canvas != null)
				{
					canvas.SetCADElementListChanged(true);
				}

				int iIndex = MainWindowProxy.Instance.TabControl.SelectedIndex;
				// On tabs 1, 2, 11 and 12, DeleteUserElems is not switched visible.
				if (iIndex != 1 && iIndex != 2 && iIndex != 11 && iIndex != 12)
				{
					DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandCAD.DeleteUserElems, true, false);
				}

			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Copies the K3Tec drawing background colour into the Canvas default and into colour slot
		/// 5 of the graphics layer. InitAfterLoad goes the other way: it reads slot 5 and hands the
		/// colour to K3Tec.
		/// </summary>
		public static void OnK3TecUserConfigChanged()
		{
			Color color;

			try
			{
				// wenn K3Tec-Hintergrundfarbe geändert wird, übernehmen
				color = CanvasK3Tec.GetDrawingBackgroundColor();
				Canvas.SetColorDrawingBackground(color);
				GuiCallbacks.Grafik_SetFarbe(5, color);

			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Only stores the setting. EventTabControlEnter applies bCADScrollbars to the canvas on
		/// the next tab entry.
		/// </summary>
		public static void OnK3TecSetScrollbars(bool set)
		{
			try
			{
				// Bildschirmansicht: CAD-Scrollbars ein/aus nach Benutzereinstellung
				Publicg.gtBenutzer.bCADScrollbars = set;
			
			}
			catch
			{
			}
		}
		
		public static void OnK3TecCommandActive(bool active)
		{
			try
			{
				GuiCallbacks.Grafik_K3TecCommandActive(active);
			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Flags the drawing styles as changed by the user. A null canvas makes the call throw, the
		/// empty catch absorbs it, and the flag is then not set.
		/// </summary>
		public static void OnK3TecDimensionTypeChanged(string name)
		{
			Canvas canvas;
			
			try
			{
				canvas = DesignPanel.Instance.canvas();
				canvas.SetDrawingStylesChangedByUser(true);

			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Same handling as a dimension type change: a layer change also counts as a user change of
		/// the drawing styles.
		/// </summary>
		public static void OnK3TecLayerChanged(string name)
		{
			Canvas canvas;
			
			try
			{
				canvas = DesignPanel.Instance.canvas();
				canvas.SetDrawingStylesChangedByUser(true);

			}
			catch
			{
			}
		}

		/// <summary>
		/// Returns false only when the program part is 100, 110 or 120 and neither the F1 list flag
		/// nor the F1 picture flag is set; every other case returns true. Example: part 110 with
		/// bInF1Bild true returns true, and part 110 with both flags false returns false.
		/// </summary>
		public static bool OnActivateDockablePanel()
		{
			bool bRes = true;
			
			if (Public60.giProgrammTeil == 100 || Public60.giProgrammTeil == 110 || Public60.giProgrammTeil == 120)
			{
				if (false == Publicg.gtSchalter.bInF1Liste && false == Publicg.gtSchalter.bInF1Bild)
				{
					bRes = false;
				}
			}
			
			return bRes;
		}
		
		/// <summary>
		/// Acts only when the selected index equals giIndexMain, meaning the tab already recorded
		/// as current was selected again. A switch to a different index is left to
		/// EventTabControlEnter, which updates giIndexMain.
		/// </summary>
		public static void EventSelected(Object sender, TabControlProxyEventArgs e)    
		{
			short sTabPageIndex = System.Convert.ToInt16(e.TabPageIndex);

			try
            {
				if (GlobalShared.giIndexMain == sTabPageIndex)
				{
					GuiCallbacks.CmdMainAuswahl(sTabPageIndex);
				}

			}
			catch
			{	// Err
				// A failure in the selection callback goes to the program's central error routine
				// rather than being ignored.
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}	// EventSelected

		/// <summary>
		/// Main tab-switch handler. In order it logs timing, evaluates the module being left and
		/// hides the old frame. It then records the previous and new tab index, derives the program
		/// part when no module is initialized, and sets status bar and command visibility. Next
		/// come the user canvas settings and the selection callback. Finally it shows the new
		/// frame, offers a CAD re-analysis on parts 1100 and 1200, arms the focus timer and
		/// re-enables the panel's parent window.
		/// </summary>
		public static void EventTabControlEnter(Object sender, EventArgs e)
		{
			Font fntAlt;

			// Nur relevant, wenn geklickt wird (oder keyup/down)
			// Wenn im Reiter geklickt wird, wird kein "GotFocus" (sondern Enter()) des TabControls ausgeführt

			short sTabPageIndex = System.Convert.ToInt16(MainWindowProxy.Instance.TabControl.SelectedIndex);
			// Entering the current tab again is ignored, except for index 0, which is processed
			// again even when it is already current. Negative indices also pass through.
			if (sTabPageIndex > 0 && sTabPageIndex == GlobalShared.giIndexMain)
			{
				// wenn keine neue Reiterauswahl, dann nichts tun
				return;
			}
			
			// The font of the current measure picture is captured before the switch and applied to
			// the new tab's picture further down, so the font carries across tabs. The panel font
			// is the fallback when no measure picture exists yet.
			fntAlt = DesignPanel.Instance.Font;

			if (Public60.gpicMassbild != null)
			{
				fntAlt = Public60.gpicMassbild.Font;
			}

			try
			{
                mbInTabControlEnter = true;

				short sState = 0;

				// Logs the new index, the previous index and the seconds since the previous tab
				// entry, then stores the current time and index for the next entry.
				erfz25.Loggen("cmdmain-gotfokus start:" + sTabPageIndex.ToString() + "/" + miPgmTeil.ToString() + "/" + (DateAndTime.Timer - mePgmTeilZeit).ToString());

				mePgmTeilZeit = System.Convert.ToSingle(DateAndTime.Timer);
				miPgmTeil = sTabPageIndex;

				// The module being left is evaluated when the tab really changes or when
				// bModulAuswerten forces it. The forcing flag is cleared before the call, so it
				// applies only once.
				if (sTabPageIndex != GlobalShared.giIndexMain || Publicg.gtSchalter.bModulAuswerten)
				{
					Publicg.gtSchalter.bModulAuswerten = false;
					GuiCallbacks.Modul_Auswerten(ref sState);
				}

				// The old frame is sent back and hidden before any callback runs, so only the new
				// frame is visible afterwards. With giIndexMain at -1, as InitAfterLoad sets it,
				// there is no old frame to hide.
				Control rahAlt = null;
				if (GlobalShared.giIndexMain >= 0)
				{
					rahAlt = DesignPanel.Instance.rahMain(GlobalShared.giIndexMain);

					if (rahAlt != null)
					{
						// Alte Rahmen aus dem Weg räumen
						rahAlt.SendToBack();
						rahAlt.Visible = false;
					}
				}
				
				// A tab change made by key stays marked only while tab 2 is being entered;
				// entering any other tab clears the mark.
				if (Public60.gbTabpageWechselmitTaste && sTabPageIndex != 2)
				{
					Public60.gbTabpageWechselmitTaste = false;
				}

				// The previous index is kept in giLastIdxMain, with -1 stored as 0.
				if (GlobalShared.giIndexMain >= 0)
				{
					Public60.giLastIdxMain = GlobalShared.giIndexMain;
				}
				else
				{
					Public60.giLastIdxMain = 0;
				}
				
				GlobalShared.giIndexMain = sTabPageIndex;
				
				// When no module is initialized, the program part is the tab index times 100: tab
				// 1 gives 100 with a cross cursor, and tab 11 gives 1100 with the arrow cursor.
				// When a module is initialized, giProgrammTeil keeps its current value.
				if (Callbacks.Modul_Initialisiert(-1) == false)
				{
					Public60.giProgrammTeil = (short)(100 * GlobalShared.giIndexMain);
					if (Public60.giProgrammTeil == 100)
					{
						DesignPanel.Instance.SetMouseIcon(System.Windows.Forms.Cursors.Cross);
					} else
					{
						DesignPanel.Instance.SetMouseIcon(System.Windows.Forms.Cursors.Arrow);
					}
				}

				// Status bar button 2 is disabled on parts 100, 200, 600 and 1100 and enabled on
				// every other part.
				switch (Public60.giProgrammTeil)
				{
					case 100:
					case 200:
					case 600:
					case 1100:
						MainWindowProxy.Instance.StatusBar.Buttons[2].Enabled = false;
						break;

					default:
						MainWindowProxy.Instance.StatusBar.Buttons[2].Enabled = true;
						break;
				}

				if (Public60.giProgrammTeil == 0)
				{
					// Import and Export are shown only in part 0 and only with gbTestSyscon. The
					// switch below hides Import again for all other parts.
					DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Import, Public50.gbTestSyscon, Public50.gbTestSyscon);
					DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Export, Public50.gbTestSyscon, Public50.gbTestSyscon);
				} else
				{
					DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Import, false, false);
					DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Export, false, false);
				}

				// For Import and Export the net effect is the one set just above: both follow
				// gbTestSyscon on part 0 and are hidden on all other parts. This switch adds only
				// the left and bottom CAD toolbar toggles, which are hidden on parts 100 and 200
				// and shown elsewhere.
				switch (Public60.giProgrammTeil)
				{
					case 0:
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Import, Public50.gbTestSyscon, Public50.gbTestSyscon);
						break;

					case 100:
					case 200:
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOptions.CADLeftToolbarVisible, false, false);
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOptions.CADBottomToolbarVisible, false, false);
						break;

					default:
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOptions.CADLeftToolbarVisible, true, false);
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOptions.CADBottomToolbarVisible, true, false);
						DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Import, false, false);
						break;
				}

				erfz25.Loggen("cmdmain vor paint");

				// The picture number and the short-help bar are refreshed for the new part before
				// the main selection callback runs.
				GuiCallbacks.Bildnummerausgeben(Public60.giProgrammTeil);

				DesignPanel.Instance.ShowHelpBar(Publicg.gtBenutzer.bKurzHilfe);

				erfz25.Loggen("cmdmain vor Hauptauswahl");
				// The shared measure picture is rebound to the new tab's picture and given the
				// font captured at entry. gpicMassbildPBoxOrK3Tec is rebound even when the panel
				// returns null for it.
				if (DesignPanel.Instance.picMassbild() != null)
				{
					Public60.gpicMassbild = DesignPanel.Instance.picMassbild();
					Public60.gpicMassbild.Font = fntAlt;
                }

				Public60.gpicMassbildPBoxOrK3Tec = DesignPanel.Instance.picMassbildPBoxOrK3Tec();
				GuiCallbacks.ALLG_Aufbau_Variabel();

				// User options are pushed to the canvas on every tab entry: inch display,
				// visibility of the top, left and bottom CAD components, text styles and scroll
				// bars. Each step is skipped when the tab has no canvas.
				Canvas canvas = DesignPanel.Instance.canvas();
				if (canvas != null)
				{
					canvas.SetOutputUnitInch(Publicg.gtBenutzer.bMassAnzeigeInInch, Publicg.gtBenutzer.bInchWithFoot);
				}
				// Sichtbarkeit von CAD-Toolbar und FixmassTable nach Benutzeroptionen einschalten
				if (canvas != null)
				{
					canvas.SetCADComponentVisibility(Canvas.EnuCadComponent.EnuCadComponentToolbarTop, Publicg.gtBenutzer.bCADToolbarSichtbarOben); // oben im canvas
					canvas.SetCADComponentVisibility(Canvas.EnuCadComponent.EnuCadComponentToolbarLeft, Publicg.gtBenutzer.bCADToolbarSichtbarLinks); // links
					canvas.SetCADComponentVisibility(Canvas.EnuCadComponent.EnuCadComponentFixmasstable, Publicg.gtBenutzer.bCADToolbarSichtbarUnten); // unten (Fixmasstabelle)
				}

				if (canvas != null)
				{
					DesignPanel.CanvasTakeTextstyles(canvas);
				}

				if (canvas != null)
				{
					canvas.SetScrollbars(Publicg.gtBenutzer.bCADScrollbars);
				}

				// The first entry of part 100 after start consumes bProgrammStart. If bit 1 of
				// gstatus is clear and a form number is set, that form is evaluated, the main
				// selection reset and the tab selected. If bit 1 is clear and anzmal is 0, the tab
				// is selected and a design starts with the outline start action. Otherwise the
				// main selection is reset and the tab selected. Later entries only select.
				if (Public60.giProgrammTeil == 100 && Publicg.gtSchalter.bProgrammStart)
				{
					Publicg.gtSchalter.bProgrammStart = false;
					if ((erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 1) == 0 && Public50.gsFormNr != string.Empty)
					{
						GuiCallbacks.FMIP_FormAuswerten(Public50.gsFormNr);
						GuiCallbacks.Hauptauswahl_Setzen(0);
						GuiCallbacks.CmdMainAuswahl(GlobalShared.giIndexMain);
					} else if ((erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 1) == 0 && Public50.anzmal == 0)
					{
						GuiCallbacks.CmdMainAuswahl(GlobalShared.giIndexMain);
						GuiCallbacks.Entwurf_Auswahl(GuiCallbacks.UmrissStartAktion());
					} else
					{
						GuiCallbacks.Hauptauswahl_Setzen(0);
						GuiCallbacks.CmdMainAuswahl(GlobalShared.giIndexMain);
					}
				} else
				{
					GuiCallbacks.CmdMainAuswahl(GlobalShared.giIndexMain);
				}

				// The handler can still run after the main window has closed; EventFormClosed sets
				// gbProgramClosed. The flag is reset here because this return skips the reset at
				// the end of the method.
				if (Publicg.gbProgramClosed)
				{
					mbInTabControlEnter = false;
					return; // man kommt noch rein nach dem Schliessen
				}

				// The frame of the tab that is now current is shown and brought to the front after
				// the callbacks have built it.
				rahAlt = GlobalShared.giIndexMain >= 0 ? DesignPanel.Instance.rahMain(GlobalShared.giIndexMain) : null;
				if (rahAlt != null)
				{
					rahAlt.Visible = true;
					rahAlt.BringToFront();
				}

				// Parts 1100 and 1200, while bUebersichtCADAuswertung is false, ask about a new
				// CAD analysis when bit 8 of merkmal11 is set. Yes runs CadAnalysis in update mode
				// and clears the need-update flag so the question is not repeated. The drawing
				// area is invalidated whether or not the question was asked.
				if (Public60.giProgrammTeil == 1100 || Public60.giProgrammTeil == 1200)
				{
					if (!Publicg.gtSchalter.bUebersichtCADAuswertung)
					{
						bool bVorhandeneZeichnungAuswerten = false;
						if ((erfz25.Asc_C(Public50.CSaftmerk.merkmal11) & 8) == 8)
						{
							bVorhandeneZeichnungAuswerten = true;
						}

						if (bVorhandeneZeichnungAuswerten)
						{
							bool bNeu3dDarstellung = false;
							string sFrageText = DesignPanel.GetResourceString("ERF_CAD_AUSWERTUNG_UPDATE", "Konstruktion wurde verändert.\nSoll die CAD-Auswertung erneut durchgeführt werden ?");
							string sCaption = DesignPanel.GetResourceString("CONSTRUCTION_CAPTION", "Konstruktion 3.0");
							if (System.Windows.Forms.MessageBox.Show(sFrageText, sCaption, MessageBoxButtons.YesNo) == DialogResult.Yes)
							{
								bNeu3dDarstellung = true;
							}

							if (bNeu3dDarstellung)
							{
								// bCADAuswertungUpdateExisting is true only for the duration of
								// the CadAnalysis command.
								Publicg.gtSchalter.bCADAuswertungUpdateExisting = true;
								DesignPanel.Instance.DoCommand((int)Command.EnuCommandOverview.CadAnalysis, Command.EnuCommandOverview.CadAnalysis.ToString(), false, false);
								Publicg.gtSchalter.bCADAuswertungUpdateExisting = false;
								DesignPanel.SetAuftragsmerkmalNeedQUSUpdate(false);	// das Flag wieder zurückgesetzt, damit er nicht jedesmal abgefragt wird
							}
						}
						DesignPanel.Instance.canvas().InvalidateDrawingArea(false);
					}
				}

				// timFokus um den Fokus nach dem laufenden Eventhandling zu setzen
                mbTimerFokusAktiv = true;
				DesignPanel.Instance.timFokus.Enabled = true;

				// Desktopfenster enablen falls nötig
				IPanel panel = DockablePanelProxy.Instance.GetPanel(GlobalShared.giIndexMain);
				if (panel != null)
				{
					// The window above the docking panel's container is re-enabled through Win32
					// EnableWindow. When no panel is registered for the tab, nothing changes.
					var handle = User32.GetParent(panel.NativeUserInterface.PanelContainer.Handle);
					User32.EnableWindow(handle, true);
				}

				erfz25.Loggen("cmdmain-gotfokus Ende");

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}

            // Runs after both the normal path and the error path, so the flag is cleared either
            // way. The closed-program return clears it on its own.
            mbInTabControlEnter = false;
		}
		
		/// <summary>
		/// Property-pane mouse moves are forwarded only while the Sprossen module is initialized.
		/// </summary>
		public static void EventPropertiesMouseMove(Object sender, MouseEventArgs e)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN)) // Sprosse
				{
					GuiCallbacks.ESP_Rahmen_MouseMove();
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		/// <summary>
		/// Focus on the help picture is redirected: to the F1 sketch when module 80 is initialized,
		/// otherwise to the measure picture on tab 1. On other tabs nothing happens.
		/// </summary>
		public static void picHilfe_GotFocus(Object sender, EventArgs e)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(80)) // F1- Skizze
				{
					Public60.gF1Skz.Fokus();
				} else if (GlobalShared.giIndexMain == 1)
				{
					DesignPanel.Instance.SetFocusMassbild();
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		/// <summary>
		/// Short help is painted only when painting is allowed and neither module 80 nor module 81
		/// is initialized.
		/// </summary>
		public static void picHilfe_Paint(Object sender, PaintEventArgs eventArgs)
		{
			try
			{
				if (Publicg.gtSchalter.bKeinPaint == true)
				{
					return;
				}
				
				if (Callbacks.Modul_Initialisiert(81) || Callbacks.Modul_Initialisiert(80))
				{
					return;
				}
				
				GuiCallbacks.Grafik_Kurzhilfe();

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picHilfe_Paint

		// Tastendrücke an PLW-Tabs weiterleiten
		public static void cmdMain_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
			// Converts the key and modifier state to the int and short that Hauptauswahl_KeyUp
			// takes by ref; Rueckkehr starts at 0.
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
		
			short Rueckkehr = 0;
		
			try
			{
				GuiCallbacks.Hauptauswahl_KeyUp(ref Rueckkehr, ref Shift, ref KeyCode);

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // cmdMain_KeyUp
		
		public static void comAnbaute_SelectedIndexChanged(Object eventSender, EventArgs eventArgs)
		{
				try
				{
					// Ignores changes while bBemCheckAus is set, and ignores changes that arrive
					// within 0.01 seconds of a comAnbaute key press. DateAndTime.Timer restarts at
					// midnight, so a change just after midnight that follows a key press just
					// before it gives a negative difference and is also ignored.
					if (Publicg.gtSchalter.bBemCheckAus == false && DateAndTime.Timer - meZeitKeyDown > 0.01)
					{
						GuiCallbacks.ROL_AnbauteWaehlen(MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comAnbaute"].SelectedIndex); // Wenn der unselected-Event nachgelaufen kommt
					}

				}
				catch
				{ // Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // comAnbaute_SelectedIndexChanged
		
		/// <summary>
		/// Return applies the current selection immediately. Every other key only stamps
		/// meZeitKeyDown, which holds off the selection-change handlers briefly.
		/// </summary>
		public static void comAnbaute_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			DesignPanel.Zusatztaste(eventArgs);
			
			try
			{
				if (eventArgs.KeyCode == Keys.Return)
				{
					GuiCallbacks.ROL_AnbauteWaehlen(MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comAnbaute"].SelectedIndex);
				} else
				{
					meZeitKeyDown = System.Convert.ToSingle(DateAndTime.Timer);
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // comAnbaute_KeyDown
		
		/// <summary>
		/// The Rahmen, Fluegel and Koppeln combos pass the selected index to their material
		/// callback unless bBemCheckAus suppresses it. Unlike comAnbaute, they have no key-press
		/// delay.
		/// </summary>
		private static void comRahmen_SelectedIndexChanged(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (!Publicg.gtSchalter.bBemCheckAus)
				{
					GuiCallbacks.BLD_Material(MainWindowProxy.Instance.ToolBars[5].ComboBoxes["comRahmen"].SelectedIndex); // Wenn der unselected-Event nachgelaufen kommt
				}
			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // comRahmen_SelectedIndexChanged
		
		private static void comFluegel_SelectedIndexChanged(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (!Publicg.gtSchalter.bBemCheckAus)
				{
					GuiCallbacks.FLG_Material(MainWindowProxy.Instance.ToolBars[4].ComboBoxes["comFluegel"].SelectedIndex);
				}
			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // comFluegel_SelectedIndexChanged
		
		private static void comKoppeln_SelectedIndexChanged(Object eventSender, EventArgs eventArgs)
		{
			
			try
			{
				if (!Publicg.gtSchalter.bBemCheckAus)
				{
					GuiCallbacks.KOPP_Material(MainWindowProxy.Instance.ToolBars[1].ComboBoxes["comKoppeln"].SelectedIndex);
				}
			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // comKoppeln_SelectedIndexChanged

		/// <summary>
		/// Shares the comAnbaute key-press timestamp, so a key press in comAnbaute also holds off
		/// this combo for 0.01 seconds. The true argument goes to ROL_MassBasis on every change
		/// that is accepted.
		/// </summary>
		private static void comRolladen_SelectedIndexChanged(Object eventSender, EventArgs eventArgs)
		{

			try
			{
				if (Publicg.gtSchalter.bBemCheckAus == false && DateAndTime.Timer - meZeitKeyDown > 0.01)
				{
					GuiCallbacks.ROL_MassBasis(MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comRolladen"].SelectedIndex, true); // Wenn der unselected-Event nachgelaufen kommt
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // comRolladen_SelectedIndexChanged

		public static void picMassbild_Click(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				// The xWorld and yWorld names here hold client pixel coordinates of the cursor.
				// They come from the current mouse position, not from the event data.
				var canvaspoint = ((System.Windows.Forms.PictureBox)eventSender).PointToClient(System.Windows.Forms.Cursor.Position);
                
				float xWorld = System.Convert.ToSingle(canvaspoint.X);
				float yWorld = System.Convert.ToSingle(canvaspoint.Y);

				if (Public60.gbDragDropAktiv)
				{
					// Klick übernehmen als DragDrop
					GuiCallbacks.Grafik_DragDrop(ref xWorld, ref yWorld);
				}
				else
				{
					// Fokus aufnehmen in den angezeigten Entwurf
					if (Callbacks.Modul_Initialisiert(110) || Callbacks.Modul_Initialisiert(120)) // Entwurf
					{
						// Part 121 focuses the first design picture; other design parts focus the
						// design canvas drawing area when one exists.
						if (Public60.giProgrammTeil == 121)
						{
							DesignPanel.conEntwurf.picEntwurf(0).Focus();
						} else
						{
							if (DesignPanel.conEntwurf.Canvas.DrawingArea != null)
							{
								DesignPanel.conEntwurf.Canvas.DrawingArea.Focus();
							}
						}
					}
					// The Sprossen focus is checked separately from the design check. When both
					// modules report initialized, both Focus calls run and this one runs last.
					if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN) == true)
					{ // Sprosse
						if (DesignPanel.conSprossen.Canvas.DrawingArea != null)
						{
							DesignPanel.conSprossen.Canvas.DrawingArea.Focus();
						}
					}

					GuiCallbacks.Grafik_Click(canvaspoint, ref xWorld, ref yWorld);
					// The click time and point go into DesignPanel's static fields after
					// Grafik_Click, whatever the click did.
					DesignPanel.s_ClickTime = DateAndTime.Timer;
					DesignPanel.s_Punkt = canvaspoint;
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_Click

		public static void picMassbild_DoubleClick(Object eventSender, EventArgs eventArgs)
		{
			// Unlike the single click, the position is read outside the try, so a sender that is
			// not a WinForms PictureBox throws out of the handler.
			var canvaspoint = ((System.Windows.Forms.PictureBox)eventSender).PointToClient(System.Windows.Forms.Cursor.Position);

			try
			{
				float xWorld = canvaspoint.X;
				float yWorld = canvaspoint.Y;

				GuiCallbacks.Grafik_DblClick(canvaspoint, ref xWorld, ref yWorld);

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_DoubleClick

		public static void picMassbild_DragDrop(Object sender, DragEventArgs e)
		{

			float x = e.X;
			float y = e.Y;

			try
			{
				GuiCallbacks.Grafik_DragDrop(ref x, ref y);

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_DragDrop

		public static void picMassbild_DragOver(Object sender, DragEventArgs e)
		{

			float x = e.X;
			float y = e.Y;
			// KeyState carries the mouse-button and modifier bits of the drag, narrowed to short
			// for the ref parameter.
			short state = (short)e.KeyState;

			try
			{
				GuiCallbacks.Grafik_DragOver(ref x, ref y, ref state);

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_DragOver
		
		/// <summary>
		/// The key goes to Grafik_KeyDown first. If it is not handled, the Sprossen module is
		/// active and the frame is exactly of type PanelSprossen, the key code cast to char is
		/// tried as a mnemonic of that panel. The exact type check excludes subclasses.
		/// </summary>
		public static void picMassbild_KeyDown(Object sender, KeyEventArgs e)
		{
			short Shift = 0;

			Shift = DesignPanel.Zusatztaste(e);
			int KeyCode = (int)e.KeyCode;
			bool b;
			b = false;

			try
			{
				GuiCallbacks.Grafik_KeyDown(ref Shift, ref KeyCode, ref b);
				e.Handled = b;
               
				if (b == false)
				{
					if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
					{
						ScrollableControl rahMain = DesignPanel.Instance.rahMain(GlobalShared.giIndexMain);
						if (rahMain != null && rahMain.GetType() == typeof(PanelSprossen))
						{
							PanelSprossen panel = (PanelSprossen)rahMain;
							e.Handled = panel.ProcessMnemonicPublic((char)KeyCode);
						}
					}
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}

		} // picMassbild_KeyDown
		
		public static void picMassbild_KeyUp(Object sender, KeyEventArgs e)
		{
			short Shift = 0;

			Shift = DesignPanel.Zusatztaste(e);
			int KeyCode = (int)e.KeyCode;
			bool b = false;

			
			try
			{
				GuiCallbacks.Grafik_KeyDown(ref Shift, ref KeyCode, ref b);
				e.Handled = b; 

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_KeyUp
		
		public static void picMassbild_MouseDown(Object eventSender, MouseEventArgs eventArgs)
		{
			// WinForms MouseButtons and Keys flags are divided down to small codes. Left 0x100000
			// gives 1, Right 0x200000 gives 2, Middle 0x400000 gives 4. Shift 0x10000 gives 1,
			// Control 0x20000 gives 2, Alt 0x40000 gives 4, so Shift with Ctrl is 3. Modifiers
			// come from the live keyboard state, not from the event.
			short Button = System.Convert.ToInt16((int)eventArgs.Button / 1048576);
			short Shift = System.Convert.ToInt16((int)Control.ModifierKeys / 65536);
			
			float X = System.Convert.ToSingle(eventArgs.X);
			float Y = System.Convert.ToSingle(eventArgs.Y);


			try
			{
				GuiCallbacks.Grafik_MouseDown(ref Button, ref Shift, ref X, ref Y);

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_MouseDown
		
		public static void picMassbild_MouseMove(Object eventSender, MouseEventArgs eventArgs)
		{
			float X = System.Convert.ToSingle(eventArgs.X);
			float Y = System.Convert.ToSingle(eventArgs.Y);
			
				// Mouse capture on the measure picture is released on every move. Failures here
				// are ignored so that the move itself is still processed.
				try
				{
					if (DesignPanel.Instance.picMassbild() != null)
					{
						if (DesignPanel.Instance.picMassbild().Capture)
						{
							DesignPanel.Instance.picMassbild().Capture = false;
						}
					}
				} catch
				{
				}


			try
			{
				if (Public60.gbDragDropAktiv)
				{
					short iState = 0;

					GuiCallbacks.Grafik_DragOver(ref X, ref Y, ref iState);
				} else
				{
					short Button = System.Convert.ToInt16((int)eventArgs.Button / 1048576);
					short Shift = System.Convert.ToInt16((int)Control.ModifierKeys / 65536);

					GuiCallbacks.Grafik_MouseMove(ref Button, ref Shift, ref X, ref Y); // Normalverhalten
				}
			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_MouseMove
		
		public static void picMassbild_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{

			float X = System.Convert.ToSingle(eventArgs.X);
			float Y = System.Convert.ToSingle(eventArgs.Y);

			
			try
			{
				// During a drag, a release drops at the event position. Otherwise the button and
				// modifier codes are derived the same way as in picMassbild_MouseDown.
				if (Public60.gbDragDropAktiv)
				{
					GuiCallbacks.Grafik_DragDrop(ref X, ref Y);
				} else
				{
					short Button = System.Convert.ToInt16((int)eventArgs.Button / 1048576);
					short Shift = System.Convert.ToInt16((int)Control.ModifierKeys / 65536);

					GuiCallbacks.Grafik_MouseUp(ref Button, ref Shift, ref X, ref Y); // Normalverhalten
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_MouseUp
		
		public static void picMassbild_MouseLeave(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				// Leaving the picture during a drag in work mode 1 ends the drag: the flag and the
				// drag timer are cleared, the arrow cursor is restored, and Grafik_DragOver gets
				// state 1 at 0,0. In any other work mode the drag continues.
				if (Public60.gbDragDropAktiv && Public60.giWorkModus == 1)
				{
					short State = 1;

					float X = 0;
					float Y = 0;

					Public60.gbDragDropAktiv = false;
					Public60.gTimDrag.Enabled = false;
					DesignPanel.Instance.Cursor = System.Windows.Forms.Cursors.Arrow;

					GuiCallbacks.Grafik_DragOver(ref X, ref Y, ref State);
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_MouseLeave
		
		public static void picMassbild_Paint(Object eventSender, PaintEventArgs eventArgs)
		{
			try
			{
				// Dieses If-Konstrukt ist zum Debuggen gedacht
				if (Publicg.gtSchalter.bKeinPaint == true)
				{
					return;
				}

				if (DesignPanel.Instance.picMassbild() != null)
				{
					// The shared gpicMassbild points to the panel's picture only while ClipInit
					// and Grafik_Paint run, and is set back afterwards, so code outside this paint
					// keeps seeing the previous picture, which may be null.
					Telbetra.Construction.Design.Controls.PictureBox picDummy = Public60.gpicMassbild;
					Public60.gpicMassbild = DesignPanel.Instance.picMassbild(); // hinterher das alte Bild zurücksetzen
					if (Public60.gpicMassbild != null)
					{
						Public60.gpicMassbild.ClipInit();

						GuiCallbacks.Grafik_Paint();
					}
					Public60.gpicMassbild = picDummy;
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_Paint

		public static void designPanel_GotFocus(Object eventSender, EventArgs e)
		{
			try
			{
				// Hands focus on to the panel's active control if there is one, otherwise to the
				// last control that had focus. With neither set, the panel keeps focus.
				if (DesignPanel.Instance.ActiveControl != null)
				{
					DesignPanel.Instance.ActiveControl.Focus();
				}
				else if (DesignPanel.Instance.LastFocusControl != null)
				{
					DesignPanel.Instance.LastFocusControl.Focus();
				}
			}
			catch (Exception ex)
			{
			}
		}
		
		public static void picMassbild_GotFocus(Object eventSender, EventArgs e)
		{
			try
			{
				// Routing depends on the module and on the Tag of the picture-or-K3Tec control.
				// Module 80 sends focus to the F1 sketch if it is enabled. Tag "S" forwards to the
				// Sprossen graphics. Any Tag other than "S" or "N" triggers the Sprossen or module
				// 120 got-focus callback, and "N" does nothing. A null Tag makes ToString throw,
				// which ends in the error routine.
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1- Skizze
					if (Public60.gF1Skz.Enabled == true)
					{
						Public60.gF1Skz.Focus();
					}
				}
				else if (DesignPanel.Instance.picMassbildPBoxOrK3Tec() != null)
				{
					if (DesignPanel.Instance.picMassbildPBoxOrK3Tec().Tag.ToString() == "S")
					{
						if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN) == true)
						{
							GuiCallbacks.ESP_Weiterleitung_Grafik();
						}
					}
					else if (DesignPanel.Instance.picMassbildPBoxOrK3Tec().Tag.ToString() != "N")
					{
						if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
						{
							GuiCallbacks.ESP_Grafik_GotFokus();
						}
						else if (Callbacks.Modul_Initialisiert(120))
						{
							GuiCallbacks.PRS_Grafik_GotFokus();
						}
					}
				}

			}
			catch
			{ // Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // picMassbild_GotFocus
        
		public static void gediBem_TextChanged(Object eventSender, EventArgs eventArgs)
		{
			// The gediBem handlers route to the Sprossen module first and to module 200 second,
			// except MouseDown, MouseMove and MouseUp, which test module 200 first. The index is
			// computed before the try, so a sender name without digits throws out of the handler.
			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_Change(Index);
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_Change(Index);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_TextChanged
		
		public static void gediBem_Enter(Object eventSender, EventArgs eventArgs)
		{
			Trace.Write("ErfassenBemEditEvents", "gediBem_Enter");
			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					// The entry time is recorded for gediBem_Validating, which refuses validation
					// within 0.1 seconds of entering. giAktFokus is set to 6 after the got-focus
					// callback.
					DesignPanel.s_StayTime = DateAndTime.Timer;
					GuiCallbacks.ESP_EditBem_GotFokus(Index);
					Public60.giAktFokus = 6;
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_GotFokus(Index);
				}
			
			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_Enter
		
		public static void gediBem_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			short Index = gediBem_Index(eventSender);
			
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_KeyDown(ref Shift, ref KeyCode);
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_KeyDown(ref Shift, ref KeyCode);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_KeyDown
		
		public static void gediBem_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			int KeyAscii = System.Convert.ToInt32(eventArgs.KeyChar);
			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_KeyPress(ref KeyAscii);
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_KeyPress(ref KeyAscii);
				}
				
				// The callbacks may rewrite KeyAscii. A value up to 255 is written back as the
				// typed character, and a value of 0 also marks the key as handled, so setting it
				// to 0 swallows the keystroke. Values above 255 leave the original character in
				// place.
				if (KeyAscii <= 255)
				{
					eventArgs.KeyChar = Strings.Chr(KeyAscii);
				}
				if (KeyAscii == 0)
				{
					eventArgs.Handled = true;
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_KeyPress
		
		public static void gediBem_Leave(Object eventSender, EventArgs eventArgs)
		{
			Trace.Write("ErfassenBemEditEvents", "gediBem_Leave");

			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_LostFokus();
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_LostFokus();
				}
			
			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_Leave
		
		public static void gediBem_MouseDown(Object eventSender, MouseEventArgs eventArgs)
		{
			short Shift = System.Convert.ToInt16((int)Control.ModifierKeys / 65536);
			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_MouseDown((Shift));
				}
				else if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_MouseDown(Shift);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_MouseDown
		
		public static void gediBem_MouseMove(Object eventSender, MouseEventArgs eventArgs)
		{
			short Index = gediBem_Index(eventSender);
		
			try
			{
				if (Callbacks.Modul_Initialisiert(200))
				{
					GuiCallbacks.BEM_EDIT_MouseMove(Index);
				}
				else if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse
					GuiCallbacks.ESP_EditBem_MouseMove(Index);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_MouseMove
		
		public static void gediBem_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{
			short Index = gediBem_Index(eventSender);
			float X = eventArgs.X;
			float Y = eventArgs.Y;

			try
			{
				// Mouse-up is forwarded only while a drag is active; ordinary releases inside the
				// edit are not passed on.
				if (Public60.gbDragDropAktiv)
				{ // wird an Hauptform weitergeleitet
					if (Callbacks.Modul_Initialisiert(200))
					{
						GuiCallbacks.BEM_EDIT_MouseUp(ref X, ref Y);
					}
					else if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
					{ // P3-Sprosse
						GuiCallbacks.ESP_EditBem_MouseUp(ref X, ref Y);
					}
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_MouseUp
		
		public static void gediBem_Validating(Object eventSender, CancelEventArgs eventArgs)
		{
			Trace.Write("ErfassenBemEditEvents", "gediBem_Validating");
			// Cancel starts from the incoming value and is then replaced by whatever the callback
			// leaves in it, so a callback that does not touch it keeps the incoming value.
			bool Cancel = eventArgs.Cancel;
			short Index = gediBem_Index(eventSender);

			
			try
			{
				if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
				{ // P3-Sprosse

					// In the Sprossen module, validation within 0.1 seconds after gediBem_Enter is
					// refused by cancelling, which keeps focus in the edit. Example: entering at
					// 100.00 s and leaving at 100.05 s cancels; leaving at 100.20 s validates.
					if (DateAndTime.Timer - DesignPanel.s_StayTime < 0.1)
					{
						eventArgs.Cancel = true;
						return;
					}

					if (!Publicg.gtSchalter.bBemCheckAus)
					{
						GuiCallbacks.ESP_EditBem_Validate(ref Cancel);
					}
				}
				else if (Callbacks.Modul_Initialisiert(200))
				{ // M4-Bemerkung
					GuiCallbacks.BEM_EDIT_Validate(ref Cancel);
				}

				eventArgs.Cancel = Cancel;

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // gediBem_Validating
		
		private static short gediBem_Index(Object eventSender)
		{
			// Builds the index from every digit character in the name, in order and wherever it
			// appears: "gediBem3" gives 3, "ed1Bem12" gives 112. A name without digits makes
			// short.Parse throw FormatException, more than 32767 throws OverflowException, and a
			// sender that is not a TextBox throws InvalidCastException.
			string sName = ((System.Windows.Forms.TextBox)eventSender).Name;
			string sNumber = string.Empty;
			string sTemp = string.Empty;

			int iVar;
			
			for (int i = 0; i < sName.Length; i++)
			{
				sTemp = sName.Substring(i,1);
				if (int.TryParse(sTemp, out iVar))
				{
					sNumber = sNumber + sTemp;
				}
			}
			
			return short.Parse(sNumber);
		} // gediBem_Index
		
		public static void livF1Liste_Click(Object eventSender, EventArgs eventArgs)
		{
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
						// The sender's Tag must hold an integer string. Values of 0 or below are
						// ignored; a null or non-numeric Tag ends in the error routine.
						int iVar = int.Parse((string)((Control)eventSender).Tag);
						
						if (iVar >0)
						{
							GuiCallbacks.F1LV_Toolbar_CLICK(iVar);
						}
					}


				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_Click
		
		public static void livF1Liste_DoubleClick(Object eventSender, EventArgs eventArgs)
		{
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
						// The position is the current cursor position converted to the F1 list's
						// client area, not the event's own data.
						GuiCallbacks.F1LV_DBLCLICK(Public60.gF1Lst.PointToClient(System.Windows.Forms.Cursor.Position));
					}
					
				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_DoubleClick
		
		public static void livF1Liste_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
				int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
				short Shift = DesignPanel.Zusatztaste(eventArgs);

		
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
				  // KeyDown sets mbKommeAusKeyDown first so that the following KeyUp does not
				  // repeat the key. When the door-configurator Escape flag is set, the key is used
				  // up by clearing the flag instead of calling F1LV_TASTE.
				  mbKommeAusKeyDown = true;
				  if (Publicg.gtSchalter.bEscInTuerKonfigurator == true)
				  {
					  Publicg.gtSchalter.bEscInTuerKonfigurator = false;
				  } else
				  {
					  GuiCallbacks.F1LV_TASTE(Shift, KeyCode);
				  }
					}
					
				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_KeyDown
		
		public static void livF1Liste_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
				int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
				short Shift = DesignPanel.Zusatztaste(eventArgs);
		
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
				  if (Publicg.gtSchalter.bEscInTuerKonfigurator == true)
				  {
					  mbKommeAusKeyDown = false;
					  Publicg.gtSchalter.bEscInTuerKonfigurator = false;
					  return;
				  }

				  // A key whose KeyDown was not processed here is handled on KeyUp instead. After
				  // a processed KeyDown the flag is cleared, so the next press starts fresh.
				  if (!mbKommeAusKeyDown)
				  {
					  GuiCallbacks.F1LV_TASTE(Shift, KeyCode); // doppelt wenn gehaltener Leertaste
				  }

				  mbKommeAusKeyDown = false;
					}

					// F1LV_ListView_KeyUp runs on every KeyUp in module 81, including after a key
					// already handled on KeyDown, but not after the Escape-flag early return.
					if (Callbacks.Modul_Initialisiert(81))
					{
						GuiCallbacks.F1LV_ListView_KeyUp();
					}

				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_KeyUp
		
		/// <summary>
		/// Press, move and release in module 81 drive the list's drag with client coordinates from
		/// the event; the release passes no position.
		/// </summary>
		public static void livF1Liste_MouseDown(Object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(81))
				{ // F1-Bildauswahl
					GuiCallbacks.F1LV_DRAG_MouseDown(eventArgs.X, eventArgs.Y);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // livF1Liste_MouseDown
		
		public static void livF1Liste_MouseMove(Object eventSender, MouseEventArgs eventArgs)
		{
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
						GuiCallbacks.F1LV_DRAG_MouseMove(eventArgs.X, eventArgs.Y);
					}

				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_MouseMove
		
		public static void livF1Liste_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{
				try
				{
					if (Callbacks.Modul_Initialisiert(81))
					{ // F1-Bildauswahl
						GuiCallbacks.F1LV_DRAG_MouseUp();
					}
					
				}
				catch
				{	// Err
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
		} // livF1Liste_MouseUp
		
		public static void F1ListeSkz_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			// Uses the same KeyDown/KeyUp pairing as the F1 list and shares mbKommeAusKeyDown with
			// it, but has no Escape-flag handling.
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
		
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen

					mbKommeAusKeyDown = true;

					GuiCallbacks.F1IM_TASTE(Shift, KeyCode);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
			
		} // F1ListeSkz_KeyDown
		
		public static void F1ListeSkz_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
		
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen
					if (!mbKommeAusKeyDown)
					{
						GuiCallbacks.F1IM_TASTE(Shift, KeyCode);
					}
					mbKommeAusKeyDown = false;
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
			
		} // F1ListeSkz_KeyUp
		
		/// <summary>
		/// Press, move and release in module 80 drive the sketch drag in the same way as the F1
		/// list drag.
		/// </summary>
		public static void F1ListeSkz_MouseDown(Object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen
					GuiCallbacks.F1IM_DRAG_MouseDown(eventArgs.X, eventArgs.Y);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_MouseDown
		
		public static void F1ListeSkz_MouseMove(Object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen
					GuiCallbacks.F1IM_DRAG_MouseMove(eventArgs.X, eventArgs.Y);
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_MouseMove
		
		public static void F1ListeSkz_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{
	
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen
					GuiCallbacks.F1IM_DRAG_MouseUp();
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_MouseUp
		
		public static void F1ListeSkz_Click(Object eventSender, EventArgs eventArgs)
		{
	
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen

					// The sender is identified by its runtime type name. The construction
					// PictureBox is the second sketch and is handled as a click at the cursor
					// position relative to gPicSkz. Any other sender is a toolbar item whose Tag
					// holds its index, and only indices above 0 are acted on.
					if (eventSender.GetType().ToString() == "Telbetra.Construction.Design.Controls.PictureBox")  // 2. Skizze
					{
						short Shift = 0;
						GuiCallbacks.F1IM_CLICK(ref Shift, ((Control)Public60.gPicSkz).PointToClient(System.Windows.Forms.Cursor.Position), true);
					} else
					{
						short Index = short.Parse((string)((Control)eventSender).Tag);
					
						if (Index > 0)
						{
							GuiCallbacks.F1IM_Toolbar_CLICK(Index);
						}
					}

				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_Click
		
		public static void F1ListeSkz_DoubleClick(Object eventSender, EventArgs eventArgs)
		{
	
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen
					GuiCallbacks.F1IM_DBLCLICK(((Control)Public60.gPicSkz).PointToClient(System.Windows.Forms.Cursor.Position));
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_DoubleClick

		
		public static void F1ListeSkz_Scroll(Object eventSender, ScrollEventArgs eventArgs)
		{
			try
			{
				// Scroll changes are ignored while bBemCheckAus is set.
				if (Callbacks.Modul_Initialisiert(80) && !Publicg.gtSchalter.bBemCheckAus)
				{ // F1 - 2 Skizzen
					GuiCallbacks.F1IM_SCROLL_CHANGE(false, eventArgs.NewValue, true);
				}
			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_Scroll
		
		public static void F1ListeSkz_Resize(Object eventSender, EventArgs eventArgs)
		{
	
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen

					// The page is rebuilt on resize only while the sketch picture is visible.
					if (((Control)Public60.gPicSkz).Visible)
                   {
						GuiCallbacks.F1IM_Init_Aufbau_Seite(false);
					}

				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_Resize
				
		public static void F1ListeSkz_Paint(Object eventSender, PaintEventArgs eventArgs)
		{
	
			try
			{
				if (Callbacks.Modul_Initialisiert(80))
				{ // F1 - 2 Skizzen

					// Transformation is switched off on the sketch picture, which is then pushed
					// as the current measure picture for ClipInit and F1IM_PAINT and popped
					// afterwards, so the previous measure picture is current again after painting.
					Public60.gPicSkz.TransformActive = false;
					DesignPanel.Instance.pushMassbild(Public60.gPicSkz);
					Public60.gpicMassbild.ClipInit();
					GuiCallbacks.F1IM_PAINT();
					DesignPanel.Instance.popMassbild();
				}

			}
			catch
			{	// Err
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		} // F1ListeSkz_Paint
		
		public static void F1ListeCad_Cancel(System.Object sender, EventArgs e)
		{
	
			// Cancel and Accept reuse the key path of F1IM_TASTE with no modifiers instead of a
			// separate callback.
			if (Callbacks.Modul_Initialisiert(80))
			{ // F1 - 2 Skizzen
				GuiCallbacks.F1IM_TASTE(0, 27); // 27 =VK_ESCAPE
			}
		} // F1ListeCad_Cancel
		
		public static void F1ListeCad_Accept(System.Object sender, EventArgs e)
		{
			if (Callbacks.Modul_Initialisiert(80))
			{ // F1 - 2 Skizzen
				GuiCallbacks.F1IM_TASTE(0, 13); // 13 =VK_RETURN
			}
		} // F1ListeCad_Accept
		
		public static void timer_Tick(System.Object sender, EventArgs e)
		{
			// Safety net for drags: when a drag is marked active but no mouse button is held any
			// more, drag mode is stopped.
			if (Public60.gbDragDropAktiv && (int) Control.MouseButtons == 0)
			{
				DesignPanel.Instance.StopDragDropModus();
			}
		} // timer_Tick

		public static void SetToFocusAfterCurrentEventHandling(Control focusControl)
		{
			// Has an effect only while EventTabControlEnter is running; a call at any other time
			// is dropped.
			if (mbInTabControlEnter)
			{
				m_focusControlAfterCurrentEventHandling = focusControl; // wird am Ende des laufenden EventHandlings gesetzt
			}
		}
		
		public static void timFokus_Tick(System.Object sender, EventArgs e)
		{
				// One-shot focus step armed by EventTabControlEnter. It first focuses a control
				// stored by SetToFocusAfterCurrentEventHandling, then the default control of the
				// current tab, then disarms, stops the timer and shows errors. Ticks while
				// disarmed do nothing. An exception before disarming leaves the timer armed, so
				// the next tick tries again.
				try
				{
					if (mbTimerFokusAktiv)
					{
						if (m_focusControlAfterCurrentEventHandling != null)
						{
							m_focusControlAfterCurrentEventHandling.Focus();
							m_focusControlAfterCurrentEventHandling = null;
						}

						using (new MultipleGuiUpdates())
						{
							switch (GlobalShared.giIndexMain)
							{
								case 0:
									DesignPanel.conUebersicht.livUebersicht.Focus();
									break;

								case 1:
									DesignPanel.Instance.SetFocusMassbild();
									break;

								case 2:
									// Tab 2 depends on the vstatus bits. With all five low bits
									// set, button 0 is focused. Otherwise, when the bits of value
									// 1 and 2 are not both set, bit 1 clear selects and clicks
									// button 0, and bit 1 set with bit 2 clear selects and clicks
									// button 3. Example: low bits 01 click button 3, low bits 10
									// click button 0, and 11 without all five does nothing.
									if ((erfz25.Asc_C(Public50.CSaftmerk.vstatus) & 31) == 31)
									{
										DesignPanel.conBemassung.cmdBemAuswahl(0).Focus();
									}
									else if ((erfz25.Asc_C(Public50.CSaftmerk.vstatus) & 3) < 3)
									{
										if ((erfz25.Asc_C(Public50.CSaftmerk.vstatus) & 1) == 0)
										{
											DesignPanel.conBemassung.cmdBemAuswahl(0).Select();
											DesignPanel.conBemassung.cmdBemAuswahl(0).PerformClick();
										}
										else if ((erfz25.Asc_C(Public50.CSaftmerk.vstatus) & 2) == 0)
										{
											DesignPanel.conBemassung.cmdBemAuswahl(3).Select();
											DesignPanel.conBemassung.cmdBemAuswahl(3).PerformClick();
										}
									}

									break;

								case 3:
									DesignPanel.conBeschlag.ediBeschlag(0).Focus();
									break;

								case 4:
									DesignPanel.conFluegel.ediFluegel(0).Focus();
									break;

								case 5:
									DesignPanel.conRahmen.ediRahmen(0).Focus();
									break;

								case 6:
									DesignPanel.conSprossen.ediSprossen(0).Focus();
									break;

								case 7:
									DesignPanel.conFuellungen.ediGlas(0).Focus();
									break;

								case 8:
									DesignPanel.conAnbaute.ediRolladen(0).Focus();
									break;

								case 9:
									DesignPanel.conHandelstyp.ediHandel(0).Focus();
									break;

								case 10:
									DesignPanel.conKonstruktionsbezug.livKonbez.Focus();
									break;
							}

							mbTimerFokusAktiv = false; // war einmal aktiviert

							DesignPanel.Instance.timFokus.Enabled = false;

							// Fehleranzeige
							GuiCallbacks.AUFT_FehlerAnzeigen();
						}
					}

				}
				catch (Exception)
				{	// Err
				}
		} // timFokus_Tick
		
                public static void SkizzeCAD_LoadCompleted(Object sender, SketchLoadCompletedEventArgs e)
                {
                    // e.Result must be a Sketch array. The loaded sketches are appended to the
                    // existing items, not swapped in.
                    Public60.gF1CadSkz.Items.AddRange((Sketch[])e.Result);
                } // SkizzeCAD_LoadCompleted

        private static void tbrMain_ButtonDropDown(Object eventSender, EventArgs eventArgs)
        {
            // The cast and the GetIndex lookup happen before the try. The button's index is passed
            // on only in the Sprossen module.
            var buttonProxy = ((ToolStripItem)eventSender);
            short Index = buttonProxy.GetIndex();

            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                { // P3-Sprosse
                    GuiCallbacks.ESP_Toolbar_ButtonDropDown(Index);
                }

            }
            catch
            {	// Err
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        } // tbrMain_ButtonDropDown

          public static void mnuOptSpr2_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Submenu items carry 1-based indices while the Sprossen option array is 0-based, so
              // item 3 checks option 2.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;
              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }

          }  // mnuOptSpr2_Click

          public static void mnuOptSpr3_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Same index shift as mnuOptSpr2_Click; only the submenu it is attached to differs.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;

              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }

          }  // mnuOptSpr3_Click

          public static void mnuOptSpr4_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Same index shift as mnuOptSpr2_Click; only the submenu it is attached to differs.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;
              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }

          }  // mnuOptSpr4_Click

          public static void mnuOptSpr5_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Same index shift as mnuOptSpr2_Click; only the submenu it is attached to differs.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;
              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }

          }  // mnuOptSpr5_Click

          public static void mnuOptSpr6_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Same index shift as mnuOptSpr2_Click; only the submenu it is attached to differs.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;

              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }

          }  // mnuOptSpr6_Click

          public static void mnuOptSpr9_Click(System.Object eventSender, EventArgs eventArgs)
          {
              // Same index shift as mnuOptSpr2_Click; only the submenu it is attached to differs.
              int Index = eventSender.GetIndex();

              try
              {
                  DesignPanel.conSprossen.optSprossenEinzel(Index - 1).Checked = true;

              }
              catch
              {	// Err
                  GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
              }
          }  // mnuOptSpr9_Click

        public static void InitAfterLoad(bool pbCloseImBlinddurchlauf, bool pbMakeMainWindowVisible)
        {
            // Post-load setup of the main window, in order: F1 data, status-file enabling, start
            // flags, an optional blind close, K3Tec handles and HauptForm_Load. Then come the main
            // selection reset, hints and errors, accelerators, choice and selection of the start
            // tab, help and licence-dependent captions, command visibility and finally the
            // background colour. Any exception goes to the central error routine.
            try
            {
                DesignPanel.Instance.AllowDrop = true;

                DesignPanel.InitF1Daten();

                int iVar;

                iVar = -1;

                // erste Pgmteil = -1 damit erst der Timer-Name den Pgmteil Erfassung setzt
                miPgmTeil = -1;

                // bStatusDateiEnablen is used up once: it is cleared before
                // ALLG_StatusDateiEnablen is called.
                if (Publicg.gtSchalter.bStatusDateiEnablen)
                {
                    Publicg.gtSchalter.bStatusDateiEnablen = false;
                    Callbacks.ALLG_StatusDateiEnablen();
                }

                erfz25.Loggen("zurück in Form_Load");

                // Programmstart muss hier gesetzt werden
                Publicg.gtSchalter.bProgrammStart = true;
                Publicg.gtSchalter.b3DAuswertungBereitsDa = false;

                // A blind run with bit 4 of merkmal3 set closes the window at once and skips all
                // further setup. EventFormClosing treats the same bit as the bSTueKz case.
                if (pbCloseImBlinddurchlauf && (erfz25.Asc_C(Public50.CSaftmerk.merkmal3) & 4) > 0)
                {
                    erfz25.Loggen("blind");
                    MainWindowProxy.Instance.Close(false);
                    return;
                }

                MainWindowProxy.Instance.StatusBar.Labels[2].Image = Enu_ImageNrProg.IconProgrammeCut;

                // K3Tec receives the main window handle and the project directory before
                // HauptForm_Load runs.
                CanvasK3Tec.SetMainWindowHandle(MainWindowProxy.Instance.Handle);
                CanvasK3Tec.SetProjectDir(Public50.gsProjektverzeichnis);

                using (new MultipleGuiUpdates())
                {
                    GuiCallbacks.HauptForm_Load();

                    // Screen clearing and PCOPY run only when the canvas is not the K3Tec one.
                    if (!DesignPanel.IsCanvasK3Tec())
                    {
                        GuiCallbacks.BildschirmLoeschen(Enu_Grundfarben.glasauswahl_3dS2);
                        erfz25.Loggen("nach BildschirmLoeschen");

                        GuiCallbacks.PCOPY(0);
                        erfz25.Loggen("nach PCOPY");
                    }
                    GuiCallbacks.Hauptauswahl_Setzen(0);

                    erfz25.Loggen("nach Hauptauswahl_Setzen");

                    if (Public50.xiAnzHinw > 0)
                    {
                        GuiCallbacks.Anzeige_ErfHinw();
                    }

                    if (LicenseData.Instance.ConstructionSafety)
                    {
                        Callbacks.Anzeige_ErfErr();
                    }

                    if (Public50.xbDateifehler)
                    {
                        Callbacks.ALLG_StatusDateiEnablen();
                    }

                    Publicg.gtSchalter.bFormErfassungGeladen = true;
                    erfz25.Loggen("vor setfocus");

                    DesignPanel.Instance.DoRibbonCommandVisibility(true);

                    Canvas.SetDimensionStylename(DesignPanel.GetResourceString("ERF_CAD_STILNAME_2DKONSTRUKTION", "2D-Konstruktion"));

                    // The user scale factor starts at 1 on every load. The mouse wheel in
                    // OnK3TecMouseEvent multiplies or divides it by 1.5.
                    Publicg.gtDarstPar.eUserSkfaktor = 1;

                    // Each layout command takes its accelerator from the text of the legacy menu
                    // entry named by the resource key.
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_5", (int)Command.EnuCommandLayout.Line);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_6", (int)Command.EnuCommandLayout.Arc);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_7", (int)Command.EnuCommandLayout.Rectangle);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_8", (int)Command.EnuCommandLayout.Circle);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_9", (int)Command.EnuCommandLayout.BasketArc);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_10", (int)Command.EnuCommandLayout.Mullion);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_11", (int)Command.EnuCommandLayout.Transom);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_13", (int)Command.EnuCommandLayout.FalseMullionVertical);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_14", (int)Command.EnuCommandLayout.FalseMullionHorizontal);
                    DesignPanel.Instance.SetAcceleratorFromOldMenuText("KLAESWOR_ERFASSNG.M2200_16", (int)Command.EnuCommandLayout.DeleteInternalParts);

                    // giIndexMain is set to -1 so that the next entry counts as a tab change in
                    // EventTabControlEnter and no old frame is hidden there. A start tab that is
                    // not selectable or not enabled falls back to 0.
                    iVar = GlobalShared.giIndexMain;
                    GlobalShared.giIndexMain = -1;
                    if (!DesignPanel.Instance.cmdMain(iVar).IsSelectable || !DesignPanel.Instance.cmdMain(iVar).Enabled)
                    {
                        iVar = 0;
                    }

                    // Start tab 0 is redirected by the low two bits of gstatus. If both are clear,
                    // the Design command runs and tab 1 is used; if either is set, the Overview
                    // command runs and tab 0 stays.
                    if (iVar == 0)
                    {
                        if ((Public50.CSaftmerk.gstatus & 3) == 0)
                        {
                            DesignPanel.Instance.DoCommand((int)Command.EnuCommandCategory.Design, string.Empty, false, false);
                            iVar = 1;
                        }
                        else
                        {
                            DesignPanel.Instance.DoCommand((int)Command.EnuCommandCategory.Overview, string.Empty, false, false);
                        }
                    }

                    if (pbMakeMainWindowVisible)
                    {
                        DesignPanel.Instance.cmdMain(iVar).Select(true);
                        DesignPanel.Instance.cmdMain(iVar).Focus();
                        // When the category of the chosen tab equals the last selected category,
                        // giIndexMain is set and CmdMainAuswahl is called directly here.
                        if (DesignPanel.Instance.GetCommandCategoryFromIndex(iVar) == DesignPanel.GetLastSelectedCategory())
                        {
                            GlobalShared.giIndexMain = (short)iVar;
                            GuiCallbacks.CmdMainAuswahl(iVar);
                        }

                        // Stored K3Tec drawings are loaded, and a paint is forced only when at
                        // least one was loaded.
                        if (DesignPanel.Instance.LoadK3TecZeichnungsdaten() > 0)
                        {
                            GuiCallbacks.Grafik_Paint();
                        }

                        // iKurzHilfe is the inverse of bKurzHilfe: 0 when short help is on, 1 when
                        // it is off. The help menu check and the status icon follow bKurzHilfe.
                        if (Publicg.gtBenutzer.bKurzHilfe)
                        {
                            MainWindowProxy.Instance.Help.SubItems[0].Checked = true;
                            MainWindowProxy.Instance.StatusBar.Labels[2].Image = Enu_ImageNrProg.IconProgrammeCut;
                            Public60.gtOptionen.iKurzHilfe = 0;
                        }
                        else
                        {
                            MainWindowProxy.Instance.Help.SubItems[0].Checked = false;
                            MainWindowProxy.Instance.StatusBar.Labels[2].Image = Enu_ImageNrProg.IconProgrammeUncut;
                            Public60.gtOptionen.iKurzHilfe = 1;
                        }

                        // Wood material together with the door-leaf licence renames toolbar 3
                        // buttons 17 and 18 and category 3 from the resources.
                        if (Public50.CSaftmerk.material.IsWood && LicenseData.Instance.DoorLeafGenerator)
                        {
                            MainWindowProxy.Instance.ToolBars[3].Buttons[17].Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("ERFASSNG.STAMMDATENBESCHLAGVOLLBLATT");
                            MainWindowProxy.Instance.ToolBars[3].Buttons[18].Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("ERFASSNG.EINSTELL_BESCHLAGVOLLBLATT");
                            DesignPanel.Instance.DoSetCategoryName(3, Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("ERFASSNG.BESCHLAGVOLLBLATT"));
                        }

                        DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOptions.MeasureFontFormat, false, false);
                        DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.DefineClipping, false, false);
                        DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.FullScreen, false, false);

                        DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Import, Public50.gbTestSyscon, false);
                        DesignPanel.Instance.SetCommandVisible((int)Command.EnuCommandOverview.Export, Public50.gbTestSyscon, false);

                    }

                    DesignPanel.Instance.SetConstrViewInsideOutsideCommands();

                    // Category 12 is enabled exactly when the material is AluPlus. The window is
                    // made visible only at the end, after all setup inside the MultipleGuiUpdates
                    // block.
                    DesignPanel.Instance.DoEnableCategory(12, Public50.CSaftmerk.material.IsAluPlus);
                    if (pbMakeMainWindowVisible)
                    {
                        erfz25.Loggen("gui: showing mainpanel");
                        MainWindowProxy.Instance.Visible = true;
                    }
                }

                // Colour slot 5 is read from the graphics layer, staying white if the call leaves
                // it unchanged, and handed to K3Tec as the background before the first refresh.
                Color color = Color.White;
                int dummy = 0;
                GuiCallbacks.GRAF_FarbeErmitteln(5, ref color, 0, 0, false, ref dummy);
                CanvasK3Tec.SetDrawingBackgroundColor(color);
                DesignPanel.Instance.RefreshMassbild();

                if (pbMakeMainWindowVisible)
                {
                    erfz25.Loggen("gui: mainpanel shown");
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        } // InitAfterLoad
        
        
        // nur zum Testen der Umrechnungsengine
        private static void TestUnitInchConversion()
        {
            string str;
            double wert;

					// Round-trips every length from 0 feet 0 inches up to 19 feet 11 63/64 inches
					// in steps of 1/64 inch, 20 × 12 × 64 = 15360 values. Each value is parsed
					// from text such as "3 7 5/64", formatted back with 6 as the second argument
					// and parsed again, and the absolute difference between the two parsed values
					// is computed.
					str = string.Empty;

					wert = 0.1D;

					// durchlaufen alle feinsten Masse
					for (int iFeet = 0; iFeet < 20; iFeet++)
					{
						for (int iInches = 0; iInches < 12; iInches++)
						{
							for (int i64tel = 0; i64tel < 64; i64tel++)
							{
								str = iFeet.ToString() + " " + iInches.ToString() + " " + i64tel.ToString() + "/64";

								short sStatus = 0;

								double dblNetto = StringTools.ValLengthInputInternal(str, true, ref sStatus);

								var dblAbweichung = Math.Abs(StringTools.ValLengthInputInternal(StringTools.ValMMToInputString(dblNetto, 6, true, false), true, ref sStatus) - dblNetto);
							}
						}
					}
        } //TestUnitInchConversion

        private static void EventFormClosing(System.Object sender, FormClosingEventArgs e)
        {
            // Decides on closing whether to save, discard or cancel. In the bSTueKz case (bit 4 of
            // merkmal3) it returns at once unless the window was opened for drawing only, so the
            // bSTueKz branches below run only in that drawing-only case. e.Cancel is set on the
            // three cancel paths and on VB error 380; each of these restores merkmal5 through
            // Merkmal5ZurueckSetzen.
            erfz25.Loggen("gui: closing mainpanel");

            bool bSTueKz = (erfz25.Asc_C(Public50.CSaftmerk.merkmal3) & 4) == 4;

            if (bSTueKz && !Publicg.gtSchalter.bMainWindowOpenForDrawingOnly)
            {
                return;
            }


            try
            {
                short iVar = 0;
                short iMessageBoxResult = 0;
                short iActCodeEntwurf = 0;
                bool bAbbruch = false;
                bool bStatusBeschlagAlt = false;
                bool[] bVorhanden = new bool[6] { false, false, false, false, false, false };
                string Text = string.Empty;

                DesignPanel.Instance.Focus();

                if (GlobalShared.giIndexMain == 0)
                {
                    GuiCallbacks.UEB_Toolbar_AuswahlGruppe(Enu_Uebersicht.UEBERSICHT_DATEIEN);
                }

                if (GlobalShared.giIndexMain == 8)
                {
                    Publicg.gtBenutzer.bGefuellteProfile = Publicg.gtSchalter.bGefuellteProfile;
                }

                if (!Publicg.gtSchalter.bExitOhneSpeichern)
                {
                    if (!bSTueKz)
                    {
                        // With a roller shutter licence and system, the execution check records
                        // error 440 at most once. Indices 2 and 3 are exempt when iSysKasten is 0,
                        // indices 4 and 5 when iSysPanzer is 0, and index 1 is never exempt. The
                        // first non-exempt index from 1 to 5 with execution 0 records the error
                        // and ends the loop. Example: iSysKasten 0, iSysPanzer 3, executions
                        // 5,0,0,7,0 for indices 1 to 5 reports index 5.
                        if ((LicenseData.Instance.RollerShutterDetailProfile || LicenseData.Instance.RollerShutter) && Public50.CSaftmerk.iPtrRolladensystem > 0)
                        {
                            if (Public50.SRSz.iSysKasten == 0)
                            {
                                bVorhanden[2] = true;
                                bVorhanden[3] = true;
                            }

                            if (Public50.SRSz.iSysPanzer == 0)
                            {
                                bVorhanden[4] = true;
                                bVorhanden[5] = true;
                            }

                            short sErrorNr = 0;

                            for (int ii = 1; ii <= 5; ii++)
                            {
                                if (!bVorhanden[ii] && Public50.CSaftmerk.iRollAusfuehrung[ii] == 0)
                                {
                                    Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty, 440, false);
                                    erfz04.ALLG_FEHL_auswerten(ref sErrorNr);
                                    sErrorNr = 0;
                                    break;
                                }
                            }
                        }

                        GuiCallbacks.UEB_Toolbar_Cad_Auswertung_DateiInit(true);
                    }

                    // Leaving from tab 1 evaluates the module: with changes it uses state 0 with
                    // bKeinQuit set for that call only; without changes it uses state 99.
                    if (GlobalShared.giIndexMain == 1)
                    {
                        if (Publicg.gtSchalter.bProgrammAenderung)
                        {
                            Publicg.gtSchalter.bKeinQuit = true;
                            iVar = 0;
                            GuiCallbacks.Modul_Auswerten(ref iVar);
                            Publicg.gtSchalter.bKeinQuit = false;
                        }
                        else
                        {
                            iVar = 99;
                            GuiCallbacks.Modul_Auswerten(ref iVar);
                        }
                    }

                    // A changed outside-view setting counts as a program change and requests a
                    // recalculation. Bit 32 of merkmal5 is then written to mirror
                    // bAussenansichtSpeichern, and the cancel paths restore it through
                    // Merkmal5ZurueckSetzen.
                    if (Publicg.gtSchalter.bAussenansichtAlt != Publicg.gtSchalter.bAussenansichtSpeichern)
                    {
                        GuiCallbacks.SetzePgmAenderung();
                        DesignPanel.SetAuftragsmerkmalPostextOderSkizzeNeuberechnen();
                    }

                    char u;
                    u = Public50.CSaftmerk.merkmal5;

                    if (Publicg.gtSchalter.bAussenansichtSpeichern)
                    {
                        erfz25.ALLG_SetzeBit(ref u, 32, 1);
                    }
                    else
                    {
                        erfz25.ALLG_SetzeBit(ref u, 32, 0);
                    }

                    Public50.CSaftmerk.merkmal5 = u;

                    try
                    {
                        // All panel controls and the current frame are validated with
                        // bKommeAusQueryUnload set. Exceptions from validation are ignored so that
                        // closing continues.
                        Publicg.gtSchalter.bKommeAusQueryUnload = true;
                        VB6.ValidateControls(DesignPanel.Instance);
                        ContainerControl rahMain = DesignPanel.Instance.rahMain(GlobalShared.giIndexMain);
                        if (rahMain != null)
                        {
                            rahMain.Validate();
                        }
                    }
                    catch
                    {
                    }

                    bool bPngSave = false;
                    // Changed K3Tec drawings mark a program change and set the 192 mask in
                    // gstatus. They are stored further down only when the end query yields 0.
                    if (DesignPanel.Instance.CheckForK3TecZeichnungsdatenChanges())
                    {
                        bPngSave = true;
                        GuiCallbacks.SetzePgmAenderung();
                        char geStatus;
                        geStatus = Public50.CSaftmerk.gstatus;
                        erfz25.ALLG_SetzeBit(ref geStatus, 192, 1);
                        Public50.CSaftmerk.gstatus = geStatus;
                    }

                    bool bAussenansichtAltNeuIst = !(Publicg.gtSchalter.bAussenansichtAlt == Publicg.gtSchalter.bAussenansichtSpeichern);

                    // With no new position, no new type position, no new window price, no program
                    // change and no outside-view change, the position is closed without saving and
                    // the handler returns. e.Cancel stays unset, so the window closes.
                    if (!Publicg.gtDaten67.bNeuePosition && !Publicg.gtDaten67.bNeueTypPosition && !Publicg.gtDaten67.bFensterPreisNeu && !Publicg.gtSchalter.bProgrammAenderung && !bAussenansichtAltNeuIst)
                    {
                        GuiCallbacks.ALLG_OnPositionClose(false);

                        Publicg.gtSchalter.bExitOhneSpeichern = true;

                        return;
                    }

                    GuiCallbacks.ALLG_OnPositionClose(true);

                    Publicg.gtSchalter.bKommeAusQueryUnload = false;

                    // Tabs 2 and 6, when there are changes, run their own quit routines before the
                    // status checks.
                    if (GlobalShared.giIndexMain == 2)
                    {
                        if (Publicg.gtSchalter.bProgrammAenderung)
                        {
                            GuiCallbacks.BEM_QUIT(false, (1));
                        }
                    }
                    else if (GlobalShared.giIndexMain == 6)
                    {
                        if (Publicg.gtSchalter.bProgrammAenderung)
                        {
                            GuiCallbacks.ESP_QUIT_GlasSprRahmen(true);
                        }
                    }

                    // Bit 32 of gstatus triggers the VTMB and PLSB runs. bStatusBeschlagBeiEnde is
                    // forced to false during PLSB_Ablauf and restored afterwards.
                    if ((erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 32) > 0)
                    {
                        erf250.VTMB_Ablauf_JF();
                        erf250.VTMB_Ablauf_KonBezug();
                        bStatusBeschlagAlt = Publicg.gtBenutzer.bStatusBeschlagBeiEnde;
                        Publicg.gtBenutzer.bStatusBeschlagBeiEnde = false;

                        erf050.PLSB_Ablauf(0, "AB2CDEFGHJKLS");
                        Publicg.gtBenutzer.bStatusBeschlagBeiEnde = bStatusBeschlagAlt;

                        GuiCallbacks.GetFittingTemplateInputService();
                    }

                    short[] bStatOptZellen = null;

                    // Drawing-only bSTueKz close: the error and status lists are shown without a
                    // cancel option and the file display opens; no end query is asked.
                    if (bSTueKz)
                    {
                        Public50.xtStatIdent.iGrpNr = (short)-100;
                        if (Publicg.gtSpezDat.bErfErrVorhanden)
                        {
                            bool dummy = false;
                            GuiCallbacks.KS_Anzeige(false, ref dummy);
                        }

                        if (Public50.up == "S")
                        {
                            bStatOptZellen = new short[2];
                            short sMessageBoxResult = 0;
                            bool dummy = false;
                            GuiCallbacks.STAT_Anzeige(ref sMessageBoxResult, ref bStatOptZellen, false, ref dummy);
                        }

                        GuiCallbacks.DATEI_Anzeige(0);
                    }
                    else
                    {

                        if (Publicg.gtSpezDat.bErfErrVorhanden)
                        {
                            GuiCallbacks.KS_Anzeige(true, ref bAbbruch);
                            if (bAbbruch)
                            {
                                e.Cancel = true;
                                Public50.CSaftmerk.merkmal5 = DesignPanel.Merkmal5ZurueckSetzen(Public50.CSaftmerk.merkmal5);
                                return;
                            }
                        }


                        // prüft, ob eine Fehlermeldung (Statusdatei) vorliegt.
                        iMessageBoxResult = GuiCallbacks.AUFT_StatusAuswerten();
                        Publicg.gtSchalter.iMeldungNrAusgeben = iMessageBoxResult;

                        // A positive status result is mapped to a query text: 3000 gives text 9,
                        // 2000 gives 10, 4000 gives 8, and any other value gives 0. The status
                        // list then runs with iGrpNr set to 0 temporarily, and it can cancel the
                        // close.
                        if (iMessageBoxResult > 0)
                        {
                            short sAbfrage = 0;

                            switch (iMessageBoxResult)
                            {
                                case 3000: 
                                    sAbfrage = 9;
                                    break;

                                case 2000:
                                    sAbfrage = 10;
                                    break;

                                case 4000: 
                                    sAbfrage = 8;
                                    break;
                            }
                            erfmod0.AbfrageText(sAbfrage, ref Text);
                            iVar = Public50.xtStatIdent.iGrpNr;
                            Public50.xtStatIdent.iGrpNr = 0;
                            bStatOptZellen = new short[2];
                            Public50.PRG = Text;
                            short sMessageBoxResult = 0;
                            GuiCallbacks.STAT_Anzeige(ref sMessageBoxResult, ref bStatOptZellen, true, ref bAbbruch);
                            Public50.xtStatIdent.iGrpNr = iVar;

                            if (bAbbruch)
                            {
                                e.Cancel = true;
                                Public50.CSaftmerk.merkmal5 = DesignPanel.Merkmal5ZurueckSetzen(Public50.CSaftmerk.merkmal5);
                                return;
                            }
                        }


                        // The end query appears only when bit 1 of gstatus is set, there are
                        // program changes and bit 64 of merkmal2 is clear. Otherwise the result is
                        // 0, which goes ahead with saving.
                        if (((erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 1) == 1) && Publicg.gtSchalter.bProgrammAenderung && ((erfz25.Asc_C(Public50.CSaftmerk.merkmal2) & 64) == 0))
                        {
                            frmEndeAbfrage Querys = new frmEndeAbfrage();
                            iActCodeEntwurf = Querys.EndeAbfrage(Text);
                        }
                        else
                        {
                            iActCodeEntwurf = 0;
                        }

                        // On tab 0 the module is evaluated for the results 0 and 1, but not for 2,
                        // which cancels the close.
                        if (GlobalShared.giIndexMain == 0)
                        {
                            if (iActCodeEntwurf == 0 || iActCodeEntwurf == 1)
                            {
                                short sState = 0;
                                GuiCallbacks.Modul_Auswerten(ref sState);
                            }
                        }


                        if (iActCodeEntwurf == 0)
                        {
                            if (bPngSave)
                            {
                                int iCount = DesignPanel.Instance.AddK3TecZeichnungsdaten();
                                erfz25.Loggen("Anzahl zu speichernde K3Tec-Zeichnungen: " + iCount.ToString());
                            }
                        }

                        switch (iActCodeEntwurf)
                        {
                            case 1: // nein
                                Publicg.gtSchalter.bExitOhneSpeichern = true;
                                // Discard: if the position was saved before, its save form is
                                // loaded. Otherwise, with bit 8 of merkmal2 set, bit 32 of gstatus
                                // is set and the status result zeroed, which skips the status list
                                // below, and CSaftmerk is reset to the copy in gtCSaftmerk.
                                if (Publicg.gtSchalter.bPositionGespeichert)
                                {
                                    GuiCallbacks.PositionSpeichern_Load();
                                }
                                else
                                {
                                    if ((erfz25.Asc_C(Public50.CSaftmerk.merkmal2) & 8) > 0)
                                    {
                                        char sCh = Public50.CSaftmerk.gstatus;

                                        erfz25.ALLG_SetzeBit(ref sCh, 32, 1);
                                        Public50.CSaftmerk.gstatus = sCh;

                                        iMessageBoxResult = 0;
                                        Publicg.gtSchalter.iMeldungNrAusgeben = iMessageBoxResult;
                                    }
                                    Public50.CSaftmerk = Publicg.gtCSaftmerk;
                                }
                                break;

                            case 2: // Abbrechen
                                e.Cancel = true;
                                Public50.CSaftmerk.merkmal5 = DesignPanel.Merkmal5ZurueckSetzen(Public50.CSaftmerk.merkmal5);
                                return;
                        }
                    }

                    // Status results of 1000 and above show the status list once more after the
                    // decision, without a cancel option and with iGrpNr at -100, restored
                    // afterwards. Example: result 3000 with answer 0 shows it; result 3000 with
                    // answer 1 and bit 8 of merkmal2 set is zeroed and skips it.
                    if (iMessageBoxResult >= 1000)
                    {
                        iVar = Public50.xtStatIdent.iGrpNr;
                        Public50.xtStatIdent.iGrpNr = (short)-100;
                        if (Publicg.gtSpezDat.bErfErrVorhanden)
                        {
                            bool dummy = false;
                            GuiCallbacks.KS_Anzeige(false, ref dummy);
                        }

                        bStatOptZellen = new short[2];
                        short sMessageBoxResult = 0;
                        bool dummy2 = false;
                        GuiCallbacks.STAT_Anzeige(ref sMessageBoxResult, ref bStatOptZellen, false, ref dummy2);
                        Public50.xtStatIdent.iGrpNr = iVar;
                    }

                    // The single-type dialog appears for program version 2 when gstatus has bit 32
                    // set and bit 1 clear (value & 33 equals 32), and both level and rank are
                    // below 8.
                    if ((Public50.CSaftmerk.pgmversion.ToString() == "2") && (erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 33) == 32 && (Public50.BSzebene < 8) && (Public50.BSzrang < 8))
                    {
                        frmEinzelTyp EinzelTyp = new frmEinzelTyp();
                        EinzelTyp.ShowDialog();
                    }

                }

                // Outside the bSTueKz case, the working-area size is stored as the user's screen
                // size.
                if (!bSTueKz)
                {
                    Public60.gbFehlerHandelstypenAngezeigt = false;
                    Publicg.gtBenutzer.lBildpixelX = SystemInformation.WorkingArea.Width;
                    Publicg.gtBenutzer.lBildpixelY = SystemInformation.WorkingArea.Height;
                }
            }
            catch
            {
					// VB error number 380 is treated as a user cancel and keeps the window open;
					// any other number is recorded and evaluated as a program error.
					if (Information.Err().Number == 380)
					{   // beim Ändern der Mehrflügelart. User hat Abbruch gedrückt
						e.Cancel = true;
						Public50.CSaftmerk.merkmal5 = DesignPanel.Merkmal5ZurueckSetzen(Public50.CSaftmerk.merkmal5); // Auftragsmerkmalsbyte wiederherstellen
					}
					else
					{
						{
							short sErrorNr = 0;
							Erfz28.ALLG_FEHL_aufnehmen(2, 0, 0, string.Empty, Information.Err().Number, false);
							erfz04.ALLG_FEHL_auswerten(ref sErrorNr);
						}
					}
            }
        } // EventFormClosing



        private static void EventFormClosed(System.Object sender, EventArgs e)
        {
            // Marks the program as closed, which EventTabControlEnter checks, drops the shared
            // picture references and detaches the six DesignPanel handlers attached by
            // AddEventHandlers.
            Publicg.gbProgramClosed = true;
            Public60.gpicMassbild = null;
            Public60.gpicMassbildPBoxOrK3Tec = null;
            DesignPanel.Instance.MouseUp -= frmErfassung2_MouseUp;
            DesignPanel.Instance.DragOver -= frmErfassung2_DragOver;
            DesignPanel.Instance.DragDrop -= frmErfassung2_DragDrop;
            DesignPanel.Instance.KeyDown -= EventKeyDown;
            DesignPanel.Instance.QATChanged -= OnRibbonQATChanged;
            DesignPanel.Instance.SizeChanged -= frmErfassung2_SizeChanged;
            erfz25.Loggen("gui: mainpanel closed");
        }

        private static void frmErfassung2_MouseUp(object eventSender, MouseEventArgs eventArgs)
        {
            // Any mouse release over the panel sets the arrow cursor.
            DesignPanel.Instance.Cursor = System.Windows.Forms.Cursors.Arrow;
        } // frmErfassung2_MouseUp


        private static void frmErfassung2_SizeChanged(System.Object sender, EventArgs e)
        {
            try
            {
                // Skipped while the window is minimized or the panel is missing or has zero width.
                // Otherwise painting is re-enabled, the window size stored and the layout rebuilt,
                // and the measure picture is redrawn only when the window is visible.
                if (MainWindowProxy.Instance.WindowState == FormWindowState.Minimized || DesignPanel.Instance == null || DesignPanel.Instance.Width == 0)
                {
                    return;
                }
                Publicg.gtSchalter.bKeinPaint = false;

                Publicg.geFensterBreite = MainWindowProxy.Instance.Width;
                Publicg.geFensterHoehe = MainWindowProxy.Instance.Height;

                if (DesignPanel.Instance != null)
                {
                    GuiCallbacks.ALLG_Aufbau_Variabel();
                    if (MainWindowProxy.Instance.Visible)
                    {
                        DesignPanel.Instance.RefreshMassbild();
                    }

                }

                if (DesignPanel.Instance.picMassbild() != null)
                {
                    DesignPanel.Instance.picMassbild().Refresh();
                }

            }
            catch
            {	// Err
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        private static void frmErfassung2_DragDrop(object sender, DragEventArgs e)
        {
            float xVB, yVB;
            Point xyMouse = new Point { X = 0, Y = 0 };
            Telbetra.Construction.Design.Controls.PictureBox xyPBox = null;

            // WinForms gives DragEventArgs X and Y in screen coordinates; they are converted to
            // the client area of the current tab's drawing area. Only tabs 1, 3, 4, 5, 6 and 9
            // have one, and on any other tab the drop is ignored.
            xyMouse.X = e.X;
            xyMouse.Y = e.Y;
            switch (GlobalShared.giIndexMain)
            {
                case 1:
                    xyPBox = DesignPanel.conEntwurf.Canvas.DrawingArea;
                    break;
                case 3:
                    xyPBox = DesignPanel.conBeschlag.Canvas.DrawingArea;
                    break;
                case 4:
                    xyPBox = DesignPanel.conFluegel.Canvas.DrawingArea;
                    break;
                case 5:
                    xyPBox = DesignPanel.conRahmen.Canvas.DrawingArea;
                    break;
                case 6:
                    xyPBox = DesignPanel.conSprossen.Canvas.DrawingArea;
                    break;
                case 9:
                    xyPBox = DesignPanel.conHandelstyp.Canvas.DrawingArea;
                    break;
            }

            if (xyPBox == null)
            {
                return;
            }

            xyMouse = xyPBox.PointToClient(xyMouse);

            xVB = xyMouse.X;
            yVB = xyMouse.Y;

            try
            {
                GuiCallbacks.Grafik_DragDrop(ref xVB, ref yVB);

            }
            catch
            {	// Err
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        } // frmErfassung2_DragDrop

        private static void frmErfassung2_DragOver(object sender, DragEventArgs e)
        {
            float xVB, yVB;
            Point xyMouse = new Point { X = 0, Y = 0 };
            Telbetra.Construction.Design.Controls.PictureBox xyPBox = null;

            short sStateVB = (short)e.KeyState;

            xyMouse.X = e.X;
            xyMouse.Y = e.Y;

            // Same tab lookup and screen-to-client conversion as the drop, but tabs without a
            // drawing area refuse the drag with effect None. After Grafik_DragOver, gbDragOverOk
            // chooses between Copy and None.
            switch (GlobalShared.giIndexMain)
            {
                case 1:
                    xyPBox = DesignPanel.conEntwurf.Canvas.DrawingArea;
                    break;
                case 3:
                    xyPBox = DesignPanel.conBeschlag.Canvas.DrawingArea;
                    break;
                case 4:
                    xyPBox = DesignPanel.conFluegel.Canvas.DrawingArea;
                    break;
                case 5:
                    xyPBox = DesignPanel.conRahmen.Canvas.DrawingArea;
                    break;
                case 6:
                    xyPBox = DesignPanel.conSprossen.Canvas.DrawingArea;
                    break;
                case 9:
                    xyPBox = DesignPanel.conHandelstyp.Canvas.DrawingArea;
                    break;
            }

            if (xyPBox == null)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            xyMouse = xyPBox.PointToClient(xyMouse);

            xVB = xyMouse.X;
            yVB = xyMouse.Y;

            try
            {
                GuiCallbacks.Grafik_DragOver(ref xVB, ref yVB, ref sStateVB);

                if (Public60.gbDragOverOk)
                {
                    e.Effect = DragDropEffects.Copy;
                }
                else
                {
                    e.Effect = DragDropEffects.None;
                }

            }
            catch
            {	// Err
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        } // frmErfassung2_DragOver

        private static void EventKeyDown(object sender, KeyEventArgs e)
        {
            int KeyCode = System.Convert.ToInt32(e.KeyCode);

            try
            {
                // F1 without modifiers opens help mode 1 and Shift+F1 mode 2; F1 with Ctrl does
                // nothing. Alt+F7 shows hints only if there are any, Alt+F8 shows errors only if
                // present, and Alt+F9 calls Optionen_KurzHilfe. Alt+F10 calls Optionen_KurzText
                // unless status label 3 already shows tooltip text 2. Alt+F11 shows files only
                // while status button 1 is enabled.
                if (e.KeyCode == Keys.F1 & !(e.Shift) & !(e.Control))
                {  // ohne Shift/ohne Ctrl
                    GuiCallbacks.OnlineHilfe(1);
                }
                else if (e.KeyCode == Keys.F1 & e.Shift & !(e.Control))
                { // Shift-F1
                    GuiCallbacks.OnlineHilfe(2);
                }
                else if ((Keys)KeyCode == Keys.F7 & e.Alt)
                {
                    if (Public50.xiAnzHinw > 0)
                    { // mit Alt-F7
                        bool dummy = false;
                        GuiCallbacks.Hinweis_Anzeige(false, ref dummy);
                    }
                }
                else if ((Keys)KeyCode == Keys.F8 & e.Alt)
                {
                    if (Publicg.gtSpezDat.bErfErrVorhanden)
                    { // mit Alt-F8
                        bool dummy = false;
                        GuiCallbacks.KS_Anzeige(false, ref dummy);
                    }
                }
                else if ((Keys)KeyCode == Keys.F9 & e.Alt)
                {
                    GuiCallbacks.Optionen_KurzHilfe();
                }
                else if ((Keys)KeyCode == Keys.F10 & e.Alt)
                {
                    if (MainWindowProxy.Instance.StatusBar.Labels[3].ToolTipText != Publicg.gsTooltipKurztext[2])
                    {
                        GuiCallbacks.Optionen_KurzText();
                    }
                }
                else if ((Keys)KeyCode == Keys.F11 & e.Alt && MainWindowProxy.Instance.StatusBar.Buttons[1].Enabled)
                {
                    GuiCallbacks.DATEI_Anzeige(0);
                }

            }
            catch
            {	// Err
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        } // EventKeyDown

        private static void OnRibbonQATChanged(System.Object sender, EventArgs args)
        {
            // A change of the quick-access toolbar redraws the short help.
            GuiCallbacks.Grafik_Kurzhilfe();
        }
	}
}
