using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Construction.Design.Forms.K3Tec;
using Telbetra.Construction.Design.Forms.MainPanel;
using Telbetra.Construction.Design.Forms.StatusBar;
using Telbetra.Construction.Design.Forms.Combo;
using Telbetra.Construction.Design.Forms.Ribbon;
using Telbetra.Construction.K3TecInterface;
using Telbetra.Telbetra3d.Interface;
using Telbetra.Construction.Design.Sketches;
using Telbetra.Construction.Design.Sketches.Forms;
using Telbetra.Construction.Types;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Interop.Mfc;
using Telbetra.Framework.Interop.Win32;
using PictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Construction.Design.Forms
{

    /// <summary>
    /// Instances of this class represent the main panel of the Konstruktion 4.0 program. 
    /// </summary>
    public class DesignPanel : UserControl,
      MainPanel.IMainPanelHandler,
      Command.ICommandHandler,
      StatusBar.IStatusBarHandler,
      Combo.IComboBoxHandler,
      Ribbon.IRibbonHandler
    {       
        #region constants / fields

        private const short klModul = 6500;
        private const int klModulID = 6500000;
        
        public const short kiQuPositionNichtKorrekt = 8;
        public const short kiQuPositionNichtAuswertbar = 9;
        public const short kiQuPositionNichtKomplett = 10;

        public const short kiF1SprossenListe = 6;    /* Auswahl der Registrierkarte: Sprossen-Y */
        public const short kiF1RolladenListe = 6;    /* Auswahl der Registrierkarte: Rolladen */

		/// <summary>
		/// Set once the position-sketch settings dialog is confirmed in DoOverviewCommand; from
		/// then on CheckForK3TecZeichnungsdatenChanges reports a change no matter what the canvases
		/// say. No method in this class resets it.
		/// </summary>
		private bool m_bK3TecSketchCfgChanged = false;
        /// <summary>
        /// Tracks whether CAD evaluation data (category 11, stored under code "AU") exists. Change
        /// it only through SetK3TecAuswertungExist so that the enabled state of the CAD category
        /// follows the flag.
        /// </summary>
        private bool m_bK3TecCADAuswertungExist = false;        
        /// <summary>
        /// The one panel object; it is assigned both by CreateInstance and by the constructor
        /// itself, and cleared by DestroyInstance.
        /// </summary>
        private static DesignPanel s_Instance = null;
        #endregion

        public static double s_ClickTime = 0;
        public static double s_StayTime = 0;
        public static Point s_Punkt;
        /// <summary>
        /// Focus bookkeeping exposed through LastFocusControl; ChangeTabPage resets it to null on
        /// every tab switch it carries out.
        /// </summary>
        private Control m_LastFocusControl;
        /// <summary>
        /// Result of the last OnKeyDown pass, so code that forwards keys through PerformKeyDown can
        /// check afterwards whether the panel consumed the key.
        /// </summary>
        private bool m_bKeyDownHandled = false;

        /// <summary>
        /// Image lists filled once by the constructor from ImageProvider and shared by all F1 list
        /// controls; the static property setters further down reject null.
        /// </summary>
        private static ImageList s_imlProg;
        private static ImageList s_imlSprossenY;    // erfz01
        private static ImageList s_imlF1Bild;
        private static System.Drawing.Image[] s_imlMassRolladen;    // erfz01
        public static bool s_bWithCADRibbon = false;
        
        /// <summary>
        /// Host-side action interface handed in through SetMainPanelActionsInterface. Some methods
        /// check it for null, but SetListUpCommandEnabled, SetListDownCommandEnabled and
        /// ChangeTabPage use it directly, so it must be set before they run.
        /// </summary>
        private IMainPanelActions mainpanelactions = null;
        /// <summary>
        /// Bridge object created in the constructor and registered there both as MFC extension and
        /// as KUI extension; GetK3Tec2Kui returns it.
        /// </summary>
        private K3Tec2KUI m_k3tec2kui = null;
        /// <summary>
        /// Static, so the CAD command connections made in DoCategoryCommand are set up once per
        /// process, not once per panel object.
        /// </summary>
        private static bool m_bK3TecCommandsConnected = false;

        /// <summary>
        /// Set when ribbon visibility is recalculated while the F1 list is open (work mode 2);
        /// F1ListActivated(false) replays DoRibbonCommandVisibility on closing and clears it.
        /// </summary>
        private bool m_bRibbonCommandVisibilityStateChangedWhileF1Modus = false;
        /// <summary>
        /// Re-entry guard for the 3D evaluation that ChangeTabPage triggers when the 3D tab (12) is
        /// entered.
        /// </summary>
        private bool m_bInChangeTabPageTo3DAuswertung = false;

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Timer timFokus;
        /// <summary>
        /// Becomes Public60.gTimDrag in InitF1Daten, where its Tick is connected to the shared
        /// drag-drop handler; StartDragDropModus and StopDragDropModus switch it on and off.
        /// </summary>
        public System.Windows.Forms.Timer timDragDrop;
        /// <summary>
        /// A 1×1 image list with 8-bit colour depth, created in InitializeComponent.
        /// </summary>
        public System.Windows.Forms.ImageList imlDummy;

        #region interface access
		/// <summary>
		/// Static store of drawing data keyed by category code. It is created lazily for writing,
		/// replaced for loading, and disposed by DisposeZeichnungsdaten or Dispose; it outlives the
		/// panel, so callers without a main window can still read it.
		/// </summary>
		private static ZeichnungsdatenListe m_K3TecZeichnungsdatenListe = null;
		/// <summary>
		/// Additional sketch elements captured from the overview canvas by
		/// CheckForK3TecZeichnungsdatenChanges; HoleK3TecZeichnungsElementeFuerSkizze hands them
		/// out while the main window exists.
		/// </summary>
		private static List<ZElement> m_K3TecZElementeFuerSkizze = null;
		/// <summary>
		/// Set to true when HoleK3TecZeichnungsElementeFuerSkizze had to initialize the 3D
		/// interface itself.
		/// </summary>
		public static bool m_bTelbetra3dInterfaceInitialized = false;

        public Control LastFocusControl
        {
            get { return m_LastFocusControl; }
            set { m_LastFocusControl = value; }
        }

        public bool KeyDownHandled
        {
            get { return m_bKeyDownHandled;}
            set { m_bKeyDownHandled = value; }
        }

        /// <summary>
        /// With forRead true the list is never created, so readers get null until something has
        /// added or loaded data. With forRead false a missing list is created empty and kept in the
        /// static field.
        /// </summary>
        public static ZeichnungsdatenListe GetK3TecZeichnungsdatenListe(bool forRead)
        {
            if (m_K3TecZeichnungsdatenListe == null && !forRead)
                m_K3TecZeichnungsdatenListe = new ZeichnungsdatenListe();
            return m_K3TecZeichnungsdatenListe;
        }

        public bool K3TecAuswertungExist()
        {
            return m_bK3TecCADAuswertungExist;
        }

        /// <summary>
        /// Keeps the flag and the enabled state of category 11 in step. DoEnableCategory raises its
        /// event only when the host has subscribed, so the flag can change while the ribbon is not
        /// updated.
        /// </summary>
        public void SetK3TecAuswertungExist(bool pbExist)
        {
            m_bK3TecCADAuswertungExist = pbExist;
            DoEnableCategory(11, pbExist); // CAD
        }

        public static ZeichnungsdatenListe GetK3TecZeichnungsdatenListeForRead()
        {
            // Read access never creates the list, so the result may be null.
            return GetK3TecZeichnungsdatenListe(true);
        }

        /// <summary>
        /// Always starts a fresh, empty list, so a load never merges with data left over from an
        /// earlier position.
        /// </summary>
        public static ZeichnungsdatenListe GetK3TecZeichnungsdatenListeForLoad()
        {       
            m_K3TecZeichnungsdatenListe = null;
            m_K3TecZeichnungsdatenListe = new ZeichnungsdatenListe();
            return m_K3TecZeichnungsdatenListe;
        }

        /// <summary>
        /// Returns null when no list exists yet; otherwise it returns whatever the list holds for
        /// the key.
        /// </summary>
        public static Zeichnungsdaten GetK3TecZeichnungsdaten(string psKey)
        {
            ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListeForRead();
            if (zdListe != null) return zdListe.GetZeichnungsdaten(psKey);
            return null;
        }

        /// <summary>
        /// Maps a tab/category index to the short code under which its drawing data is stored.
        /// Index 1, negative indices and anything above 11 have no code and return an empty string,
        /// so the design tab (1) never gets its own entry.
        /// </summary>
        public static string GetKategorieKuerzel(int piHp)
        {
            switch (piHp)
            {
                case 0: return "ZU";
                case 2: return "BM";
                case 3: return "BS";
                case 4: return "FL";
                case 5: return "RA";
                case 6: return "SP";
                case 7: return "FU";
                case 8: return "RO";
                case 9: return "HA";
                case 10: return "KB";
                case 11: return "AU"; // CAD
                default: return string.Empty;
            }
        }

        /// <summary>
        /// Stores the canvas of category piHp under its code, creating the list if needed. The
        /// caller's counter goes up only when Add reports success, so categories whose Add fails
        /// are not counted.
        /// </summary>
        private void AddK3TecZD(int piHp, ref int piCountAdded)
        {
            ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListe(false);
            string kuerzel = GetKategorieKuerzel(piHp);
            if (zdListe.Add(kuerzel, GetCanvas(piHp)))
                ++piCountAdded;
        }

        /// <summary>
        /// Saves the drawing data of categories 0 and 2 to 11 (category 1 has no code), then the
        /// overview canvas's position-sketch settings. An exception ends the run silently and the
        /// count reached so far is returned: if category 5 throws after 0, 2, 3 and 4 were added,
        /// the result is at most 4.
        /// </summary>
        public int AddK3TecZeichnungsdaten()
        {
            int iCountAdded = 0;
            try
            {
                // Fetched first so that the list exists and the sketch settings at the end can be
                // written into it.
                ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListe(false);
                AddK3TecZD(0, ref iCountAdded);
                AddK3TecZD(2, ref iCountAdded);
                AddK3TecZD(3, ref iCountAdded);
                AddK3TecZD(4, ref iCountAdded);
                AddK3TecZD(5, ref iCountAdded);
                AddK3TecZD(6, ref iCountAdded);
                AddK3TecZD(7, ref iCountAdded);
                AddK3TecZD(8, ref iCountAdded);
                AddK3TecZD(9, ref iCountAdded);
				AddK3TecZD(10, ref iCountAdded);
				AddK3TecZD(11, ref iCountAdded); // CAD
				zdListe.CanvasAddPositionSketchCfg(GetCanvas(0));
			}
			catch (System.Exception) { }            
            return iCountAdded;
        }

        /// <summary>
        /// Pushes the stored data of one category back into its canvas. The bool result lets the
        /// caller react to one category, which LoadK3TecZeichnungsdaten uses for CAD.
        /// </summary>
        private bool LoadK3TecZD(int piHp, ref int piCountLoaded, ref ZeichnungsdatenListe zdListe)
        {
			string kuerzel = GetKategorieKuerzel(piHp);
			if (zdListe.Load(kuerzel, GetCanvas(piHp)))
			{
				++piCountLoaded;
				return true;
			}
			return false;
        }

        /// <summary>
        /// Loads stored drawing data back into every category canvas but never creates a list; with
        /// no list nothing is loaded and 0 is returned. Exceptions are swallowed and the count so
        /// far is returned.
        /// </summary>
        public int LoadK3TecZeichnungsdaten()
        {
            int iCountLoaded = 0;
            try
            {
                // Cleared first, so the CAD category ends up enabled only when CAD data is
                // actually loaded further down.
                SetK3TecAuswertungExist(false); // CAD
                ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListe(true);
                if (zdListe != null)
                {
                    LoadK3TecZD(0, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(2, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(3, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(4, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(5, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(6, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(7, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(8, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(9, ref iCountLoaded, ref zdListe);
                    LoadK3TecZD(10, ref iCountLoaded, ref zdListe);
                    // Only a successful load of the CAD entry re-enables the CAD category.
                    if (LoadK3TecZD(11, ref iCountLoaded, ref zdListe)) // CAD
                        SetK3TecAuswertungExist(true);
                    // The position-sketch settings go back onto the overview canvas after all
                    // categories are loaded.
                    zdListe.CanvasLoadPositionSketchCfg(GetCanvas(0));
                }
            }
            catch (System.Exception) { }
            return iCountLoaded;
        }

        /// <summary>
        /// Reports whether anything that needs saving has changed: either the sketch-settings flag
        /// is set or some category canvas says the user changed its drawing. A category without a
        /// canvas counts as unchanged, because the type pattern fails on null.
        /// </summary>
        public bool CheckForK3TecZeichnungsdatenChanges()
        {
			// Local helper that combines the null check and the user-change test into one call per
			// category.
			Func<int, bool> HasUserChangedDrawingQuick = delegate(int piCategory) { return GetCanvas(piCategory) is Canvas canvas && canvas.IsDrawingChangedByUser(); };
			// Captured on every call, before the early returns, so
			// HoleK3TecZeichnungsElementeFuerSkizze has current elements while the main window is
			// up.
			m_K3TecZElementeFuerSkizze = GetCanvas(0).GetAdditionalElementsForSketch();
			if (m_bK3TecSketchCfgChanged) return true;
            if (HasUserChangedDrawingQuick(0)) return true;
            if (HasUserChangedDrawingQuick(0)) return true;
	      	if (HasUserChangedDrawingQuick( 2)) return true;
	      	if (HasUserChangedDrawingQuick( 3)) return true;
	      	if (HasUserChangedDrawingQuick( 4)) return true;
	      	if (HasUserChangedDrawingQuick( 5)) return true;
	      	if (HasUserChangedDrawingQuick( 6)) return true;
	      	if (HasUserChangedDrawingQuick( 7)) return true;
	      	if (HasUserChangedDrawingQuick( 8)) return true;
	      	if (HasUserChangedDrawingQuick( 9)) return true;
	      	if (HasUserChangedDrawingQuick(10)) return true;
	      	if (HasUserChangedDrawingQuick(11)) return true; // CAD
			return false;
        }

        /// <summary>
        /// Disposes and drops the stored list and forgets the cached sketch elements. A second call
        /// finds both null and does nothing.
        /// </summary>
        public static void DisposeZeichnungsdaten()
        {
			if (m_K3TecZeichnungsdatenListe != null)
			{
				m_K3TecZeichnungsdatenListe.Dispose();
				m_K3TecZeichnungsdatenListe = null;
			}
			if (m_K3TecZElementeFuerSkizze != null) m_K3TecZElementeFuerSkizze = null; 
        }

		/// <summary>
		/// Without a main window the elements are rebuilt from stored data. This needs both the
		/// position-sketch settings bytes and an overview ("ZU") entry, and the 3D interface is
		/// initialized first. With a main window the list cached by
		/// CheckForK3TecZeichnungsdatenChanges is returned, which is null until that method has
		/// run. Every other path returns null.
		/// </summary>
		public static List<ZElement> HoleK3TecZeichnungsElementeFuerSkizze()
		{
			if (!MainWindowProxy.HasInstance)
			{
				if (m_K3TecZeichnungsdatenListe != null)
				{
					byte[]? bytes = m_K3TecZeichnungsdatenListe.GetPositionSketchCfg();
					if (bytes != null)
					{
						Zeichnungsdaten zeichnungsdaten = m_K3TecZeichnungsdatenListe.GetZeichnungsdaten("ZU");
						if (zeichnungsdaten != null)
						{
							// Initialization has to come before the element computation below; the
							// static flag records for other code that it has happened.
							K3TecInitializer.InitTelbetra3dInterface();
							m_bTelbetra3dInterfaceInitialized = true;
							byte[] sKonstokooBlockName = zeichnungsdaten.Data;
							// The overview entry's data and the sketch settings bytes are combined
							// into the element list.
							return Canvas.GetAdditionalElementsForSketch(sKonstokooBlockName, bytes);
						}
					}
				}
			}
			else
				return m_K3TecZElementeFuerSkizze;
			return null;
		}

        #endregion

        #region InitMainPanel

        /// <summary>
        /// Startup hook supplied from outside. EnsureMainPanel and TerminateApp do nothing with it
        /// while it is null.
        /// </summary>
        private static MainPanel.IMainPanelStarter? mainpanelstarter = null;

        public static void SetMainPanelStarter(MainPanel.IMainPanelStarter mps)
        {
            mainpanelstarter = mps;
        }

        /// <summary>
        /// Without a main window the starter runs its full Init; with one it only makes sure the
        /// panel is in place. Without a starter the call does nothing.
        /// </summary>
        public static void EnsureMainPanel()
        {
            if (!MainWindowProxy.HasInstance && mainpanelstarter != null)
                mainpanelstarter.Init();
            else if (mainpanelstarter != null)
                mainpanelstarter.EnsureMainPanel();
        }
        #endregion

        #region Singleton methods
        /// <summary>
        /// Lazy single instance: the first call builds the panel, whose constructor also stores
        /// itself, and later calls return that same object.
        /// </summary>
        public static DesignPanel CreateInstance() 
        {
            if (s_Instance == null)
                s_Instance = new DesignPanel();
            return s_Instance;
        }

        /// <summary>
        /// The panel survives a normal close when the host asks to keep it; forShutdown overrides
        /// that. The reference to the stored drawing-data list is dropped in every case, whether or
        /// not the panel is disposed.
        /// </summary>
        public static void DestroyInstance(bool forShutdown)
        {
            if ((!DontDestroyMainPanelOnCloseS() || forShutdown) && s_Instance != null)
            {
                s_Instance.Dispose();
                s_Instance = null;
            }
            m_K3TecZeichnungsdatenListe = null;
        }

        public static DesignPanel Instance 
        { 
            get { return s_Instance; } 
        }

        /// <summary>
        /// Ends data entry and asks for the worker thread to stop; TerminateApp calls the same
        /// routine with false.
        /// </summary>
        public static void PrepareTerminate()
        {
            bool mbStopThread = true;
            GuiCallbacks.ALLG_ErfassungEnde(mbStopThread);
        }

        #endregion

        #region properties (Tabpages)
        /// <summary>
        /// The tab page object currently added to this panel's Controls; ChangeTabPage removes it
        /// before adding the next one, so only one page is hosted at a time.
        /// </summary>
        TabPageData m_SelectedPage = null; 
        public TabPageData SelectedPage { get { return m_SelectedPage; } }
        /// <summary>
        /// Null when no main window exists, instead of throwing.
        /// </summary>
        public static Canvas canvasUebersicht
        { get { return MainWindowProxy.HasInstance ? MainWindowProxy.Instance.TabControl.TabPages[0].Data.GetCanvas() : null; } }
        /// <summary>
        /// Returns null instead of throwing when there is no main window, the index is out of range
        /// or the page has no data, so callers can probe any category index.
        /// </summary>
        public static Canvas GetCanvas(int piTabPageIndex)
        { try { return MainWindowProxy.HasInstance ? MainWindowProxy.Instance.TabControl.TabPages[piTabPageIndex].Data.GetCanvas() : null; } catch (System.Exception) { return null; }; }
        /// <summary>
        /// These accessors assume the main window exists and use the fixed tab order 0 to 12. A
        /// missing window or a page of another type throws, unlike GetCanvas.
        /// </summary>
        public static TabPage_0 conUebersicht { get { return (TabPage_0)MainWindowProxy.Instance.TabControl.TabPages[0].Data; } }
        public static TabPage_1 conEntwurf { get { return (TabPage_1)MainWindowProxy.Instance.TabControl.TabPages[1].Data; } }
        public static TabPage_2 conBemassung { get { return (TabPage_2)MainWindowProxy.Instance.TabControl.TabPages[2].Data; } }
        public static TabPage_3 conBeschlag { get { return (TabPage_3)MainWindowProxy.Instance.TabControl.TabPages[3].Data; } }
        public static TabPage_4 conFluegel { get { return (TabPage_4)MainWindowProxy.Instance.TabControl.TabPages[4].Data; } }
        public static TabPage_5 conRahmen { get { return (TabPage_5)MainWindowProxy.Instance.TabControl.TabPages[5].Data; } }
        public static TabPage_6 conSprossen { get { return (TabPage_6)MainWindowProxy.Instance.TabControl.TabPages[6].Data; } }
        public static TabPage_7 conFuellungen { get { return (TabPage_7)MainWindowProxy.Instance.TabControl.TabPages[7].Data; } }
        public static TabPage_8 conAnbaute { get { return (TabPage_8)MainWindowProxy.Instance.TabControl.TabPages[8].Data; } }
        public static TabPage_9 conHandelstyp { get { return (TabPage_9)MainWindowProxy.Instance.TabControl.TabPages[9].Data; } }
        public static TabPage_10 conKonstruktionsbezug { get { return (TabPage_10)MainWindowProxy.Instance.TabControl.TabPages[10].Data; } }
        public static TabPage_CAD conK3tecCad { get { return (TabPage_CAD)MainWindowProxy.Instance.TabControl.TabPages[11].Data; } }
        public static TabPage_3D conK3tec3D { get { return (TabPage_3D)MainWindowProxy.Instance.TabControl.TabPages[12].Data; } }
        #endregion

        #region public events
        /// <summary>
        /// Events through which the host mirrors the panel's state into its ribbon, combos and
        /// status bar. Each Do… or On… method further down raises its event only when a handler is
        /// attached.
        /// </summary>
        public event EventHandler<EventArgs>? ShowAsModalDialog;
        public event EventHandler<UpdateCommandEventArgs>? UpdateCommand;
        public event EventHandler<UpdateStatusBarTextEventArgs>? UpdateStatusBarText;
        public event EventHandler<UpdateStatusBarImageEventArgs>? UpdateStatusBarImage;
        public event EventHandler<UpdateStatusBarBildschirmNrEventArgs>? UpdateStatusBarBildschirmNr;
        public event EventHandler<UpdateStatusBarTooltipEventArgs>? UpdateStatusBarTooltip;
        public event EventHandler<AddTextEventArgs>? AddText;
        public event EventHandler<RemoveTextEventArgs>? RemoveText;
        public event EventHandler<SetSelectedEventArgs>? SetCurSel;
        public event EventHandler<SelectCategoryEventArgs>? SelectCategory;
        public event EventHandler<EnableCategoryEventArgs>? EnableCategory;
        public event EventHandler<SetCategoryNameEventArgs>? SetCategoryName;
        public event EventHandler<EventArgs>? QATChanged;
        #endregion
        #region Methods

		#region accessors for GUI elements

		#region helper methods / properties

		/// <summary>
		/// Formats a millimetre length with the given precision through StringTools.ValLengthString
		/// in normal (not small) size; any exception yields an empty string.
		/// </summary>
		public static string GetVermassungTextGFPInInch(double ValMM, int Prec)
		{
			try
			{
				bool b_small = false;
				return Telbetra.Construction.Text.StringTools.ValLengthString(ValMM, Prec, b_small);
			}
			catch (System.Exception) { }
			return string.Empty;
		}

		#endregion

		#region GUI control accessors

		/// <summary>
		/// The char parameter is a copy, so the caller must use the returned value. Mask 32 is
		/// passed to ALLG_SetzeBit with value 0.
		/// </summary>
		public static char Merkmal5ZurueckSetzen(char merkmal5)
		{
			erfz25.ALLG_SetzeBit(ref merkmal5, 32, 0);
			return merkmal5;
		}

		/// <summary>
		/// Reads the status, calls ALLG_SetzeBit on a local copy with mask 128 and value 1, and
		/// writes the copy back. DoOverviewCommand and DoDeleteCADUserElems use it after sketch
		/// settings change or overview elements are cleared.
		/// </summary>
		public static void SetAuftragsmerkmalPostextOderSkizzeNeuberechnen()
		{
			char merkmal0 = Public50.CSaftmerk.gstatus;
			erfz25.ALLG_SetzeBit(ref merkmal0, 128, 1);

			Public50.CSaftmerk.gstatus = merkmal0;
		}
		
		/// <summary>
		/// Same read–modify–write pattern on merkmal11 with mask 8. ChangeTabPage reads this same
		/// bit to decide whether the 3D evaluation has to run again.
		/// </summary>
		public static void SetAuftragsmerkmalNeedQUSUpdate(bool pbSet)
		{
			int iSet = pbSet ? 1 : 0;
			char merkmal11 = Public50.CSaftmerk.merkmal11;
			erfz25.ALLG_SetzeBit(ref merkmal11, 8 /* 0x0008 Bit 3 QUS nachgeliefert */, iSet);
			Public50.CSaftmerk.merkmal11 = merkmal11;
		}

		/// <summary>
		/// Cuts a text box down to MaxLength characters after trailing spaces are trimmed. The
		/// UTF-16 byte count divided by 2 equals the string length. For "ABCDEF" with MaxLength 4
		/// the loop tests lengths 6, 5 and 4 and stops with iPruefLen 3, so the box gets "ABCD". A
		/// text that already fits is left unchanged, trailing spaces included.
		/// </summary>
		public static void EingabeAnzahlPruefung(System.Windows.Forms.TextBox po)
		{
			int iPruefLen = 0;
			int iLen = 0;
			int iLenNeu = 0;
			string sEingabeNeu  = null;
			string sEingabe = null;

			//Eingabe sichern

			sEingabe = po.Text.TrimEnd(' '); //Eingabe ohne Space am Ende
			iLen = sEingabe.Length;

			//Test auf Überlauf
			iPruefLen = iLen;
			if (iPruefLen > 0)
			{
				do
				{
					// The prefix length is iPruefLen before the decrement, so after the loop
					// iPruefLen + 1 is the length that fits.
					sEingabeNeu = sEingabe.Substring(0, iPruefLen - 1 + 1);
					--iPruefLen;
					iLenNeu = System.Text.Encoding.Unicode.GetByteCount(sEingabeNeu) / 2;

				} while (iLenNeu > po.MaxLength);
				//Erfassung abgeschnitten(alter Wert kann nicht zurueckgemeldet werden)
				//Wert kürzen
				if (iLen != iPruefLen + 1)
				{
					// Reached only when the loop had to shorten, that is when the fitting length
					// differs from the trimmed length.
					po.Text = sEingabe.Substring(0, iPruefLen + 1);
					//Cursor an das Ende vom gekürzten Text (WM_KEYDOWN, VK_END)
                    User32.SendMessage(po.Handle, 256, new IntPtr(35), IntPtr.Zero);
                }
			}
		}

        /// <summary>
        /// Builds the modifier mask handed to Grafik_KeyDown: Shift adds 1, Control 2 and Alt 4,
        /// combined by OR. Ctrl+Shift gives 3 and Ctrl+Alt gives 6.
        /// </summary>
        public static short Zusatztaste(KeyEventArgs e)
        {
            // BIT 0  gedrückt: $1
            // BIT 1  gedrückt: $2
            short Zusatztaste = 0;
            if (e.Shift) Zusatztaste |= 1;
            if (e.Control) Zusatztaste |= 2;
            // 1. Alt-Taste          
            if (e.Alt) Zusatztaste |= 4;
            return Zusatztaste;
        }

        /// <summary>
        /// Rebuilds the F1 selection controls kept in Public60: the list, the sketch list with its
        /// picture box, the CAD sketch list view, and the shared drag timer. Each old control is
        /// first removed from the panel and disposed, so repeated calls replace them instead of
        /// duplicating them. Instance must be set. New lists start hidden at 0,0 with size 100×100
        /// and no anchoring, so other code has to place and show them.
        /// </summary>
        public static void InitF1Daten()
        {
            if (Public60.gF1Lst != null)
            {
                Instance.Controls.Remove(Public60.gF1Lst);
                Public60.gF1Lst.Dispose();
                Public60.gF1Lst = null;
            }
            {

                // The list's key, click and mouse events all go to the shared static
                // EventHandlers, and Dispose detaches the same set.
                F1ListeLst control = new F1ListeLst();
                control.Left = 0;
                control.Top = 0;
                control.Width = 100;
                control.Height = 100;
                control.Name = "F1ListeLst";
                control.Anchor = AnchorStyles.None;
                control.Visible = false;
                control.KeyDown += EventHandlers.livF1Liste_KeyDown;
                control.KeyUp += EventHandlers.livF1Liste_KeyUp;
                control.Click += EventHandlers.livF1Liste_Click;
                control.DoubleClick += EventHandlers.livF1Liste_DoubleClick;
                control.MouseDown += EventHandlers.livF1Liste_MouseDown;
                control.MouseMove += EventHandlers.livF1Liste_MouseMove;
                control.MouseUp += EventHandlers.livF1Liste_MouseUp;
                control.BorderStyle = BorderStyle.FixedSingle;
                Public60.gF1Lst = control;
            }

            // Column images come from imlProg and row images from imlF1Bild; each ImageSetzen call
            // binds a list position to an image index.
            Public60.gF1Lst.ImagelisteSpalten = imlProg;

            Public60.gF1Lst.Imageliste = imlF1Bild;
            Public60.gF1Lst.ImageSetzen(3, 16);
            Public60.gF1Lst.ImageSetzen(4, 17);
            Public60.gF1Lst.ImageSetzen(6, 18);
            Public60.gF1Lst.ImageSetzen(8, 7); // CAD
            Public60.gF1Lst.ImageSetzen(9, 6);
            // Tooltips are wired and tags evaluated only after the images are in place.
            Public60.gF1Lst.ToolTipDelegate = Public60.gdelTextHolen;
            Public60.gF1Lst.TagAuswerten();

            if (Public60.gF1Skz != null)
            {
                Instance.Controls.Remove(Public60.gF1Skz);
                Public60.gF1Skz.Dispose();
                Public60.gF1Skz = null;
            }
            // Unlike the other controls this one is created before its setup block, because the
            // block configures it through Public60.gF1Skz.
            Public60.gF1Skz = new F1ListeSkz();
            {
                F1ListeSkz control = Public60.gF1Skz;
                control.Left = 0;
                control.Top = 0;
                control.Width = 100;
                control.Height = 100;
                control.Name = "F1ListeSkz";
                control.Anchor = AnchorStyles.None;
                control.Visible = false;
                control.KeyDown += EventHandlers.F1ListeSkz_KeyDown;
                control.KeyUp += EventHandlers.F1ListeSkz_KeyUp;
                control.Click += EventHandlers.F1ListeSkz_Click;
                control.DoubleClick += EventHandlers.F1ListeSkz_DoubleClick;
                control.MouseDown += EventHandlers.F1ListeSkz_MouseDown;
                control.MouseMove += EventHandlers.F1ListeSkz_MouseMove;
                control.MouseUp += EventHandlers.F1ListeSkz_MouseUp;
                control.Scroll += EventHandlers.F1ListeSkz_Scroll;
                control.Resize += EventHandlers.F1ListeSkz_Resize;
            }
            Public60.gF1Skz.Imageliste = imlF1Bild;
            Public60.gF1Skz.ImageSetzen(4, 13); // CAD
            Public60.gF1Skz.ImageSetzen(6, 7);
            Public60.gF1Skz.ImageSetzen(7, 6);

            // The old picture box is taken out of the sketch list it was added to, then disposed.
            if (Public60.gPicSkz != null)
            {
                Public60.gF1Skz.Remove(Public60.gPicSkz);
                Public60.gPicSkz.Dispose();
                Public60.gPicSkz = null;
            }
            {
                // Fills the whole sketch list and shares the list's click, mouse and paint
                // handlers, so clicks on the picture behave like clicks on the list.
                PictureBox control = new PictureBox();
                control.Dock = DockStyle.Fill;
                control.Name = "F1PicSkz";
                control.Visible = true;
                control.BackColor = SystemColors.Window;
                control.Click += EventHandlers.F1ListeSkz_Click;
                control.DoubleClick += EventHandlers.F1ListeSkz_DoubleClick;
                control.MouseDown += EventHandlers.F1ListeSkz_MouseDown;
                control.MouseMove += EventHandlers.F1ListeSkz_MouseMove;
                control.MouseUp += EventHandlers.F1ListeSkz_MouseUp;
                control.Paint += EventHandlers.F1ListeSkz_Paint;
                Public60.gPicSkz = control;
            }
            // Added to the sketch list, not to the panel, and the edit part of the sketch list is
            // hidden.
            Public60.gF1Skz.Add(Public60.gPicSkz);
            Public60.gF1Skz.HideEdit();
            Public60.gF1Skz.ToolTipDelegate = Public60.gdelTextHolen;
            Public60.gF1Skz.TagAuswerten();

            // Only the first call wires the timer, so its Tick handler is attached once; the
            // panel's own timDragDrop serves as the drag timer.
            if (Public60.gTimDrag == null)
            {
                Public60.gTimDrag = Instance.timDragDrop;
				Public60.gTimDrag.Tick += EventHandlers.timer_Tick;
            }

            // CAD
            if (Public60.gF1CadSkz != null)
			{
			    Instance.Controls.Remove(Public60.gF1CadSkz);
			    Public60.gF1CadSkz.Dispose();
			    Public60.gF1CadSkz = null;
			}
			{
			    // The CAD sketch list reports its result through Accept and Cancel events instead
			    // of key and click handlers, and reuses the sketch list's mouse handlers for
			    // dragging.
			    SketchListView control = new SketchListView();
			    control.View = SketchView.List;
				control.Left = 0;
			    control.Top = 0;
			    control.Width = 100;
			    control.Height = 100;
			    control.Name = "F1ListeCadSkz";
			    control.Anchor = AnchorStyles.None;
			    control.Visible = false;
				control.Accept += EventHandlers.F1ListeCad_Accept;
                control.Cancel += EventHandlers.F1ListeCad_Cancel;
			    control.MouseDown += EventHandlers.F1ListeSkz_MouseDown;
			    control.MouseMove += EventHandlers.F1ListeSkz_MouseMove;
			    control.MouseUp += EventHandlers.F1ListeSkz_MouseUp;
			    control.BorderStyle = BorderStyle.FixedSingle;
			    Public60.gF1CadSkz = control;
			}

			// Lets the CAD sketch list react when the shared sketch loader finishes; Dispose
			// detaches this handler.
			Public60.gtSketchLoader.LoadCompleted += EventHandlers.SkizzeCAD_LoadCompleted;

		}

		#endregion

		#endregion

		/// <summary>
		/// When the dimensioning hot-key flag is set, the next mnemonic is swallowed and the flag
		/// reset, so the key goes on to KeyUp instead of firing an accelerator. Otherwise normal
		/// mnemonic handling applies.
		/// </summary>
		protected override bool ProcessMnemonic(char charCode)
        {
            bool result = false;
            
            if (Public60.gbHotKeyBemassung)
            {
                Public60.gbHotKeyBemassung = false;
                // alle Tasten ausschließen und zum KeyUp durchlassen
                return true;
            }

            if (result == false)
                result = base.ProcessMnemonic(charCode);

            return result;            
        }

        /// <summary>
        /// Saves the position again; DoProgramCommand does the same when error number 380 comes up
        /// during a save.
        /// </summary>
        public static void WeiterNachFehler380()
        {
            GuiCallbacks.PositionSpeichern(true);
        }


        /// <summary>
        /// Stores the number of decimal places, tells the callback layer and repaints. Any
        /// exception ends the program through ALLG_ProgrammEndeBeiFehler rather than showing a
        /// message.
        /// </summary>
        public static void OptionNachkommastellen(short nkstellen)
        {
            try
            {
                Publicg.gtBenutzer.iAnzNachkomma = nkstellen;
                GuiCallbacks.Optionen_Nachkomma();
                Instance.RefreshMassbild();
            }
            catch (System.Exception)
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same flow for the click distance, which the options menu sets to 2 to 8 pixels.
        /// </summary>
        public static void OptionKIPSize(short kipsize)
        {
            try
            {
                Publicg.gtBenutzer.iKlickAbstand = kipsize;
                GuiCallbacks.Optionen_KlickAbstand();
                Instance.RefreshMassbild();
            }
            catch (System.Exception)
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }


        /// <summary>
        /// Lets outside code send a key through the panel's full OnKeyDown path, including
        /// KeyDownHandled.
        /// </summary>
        public void PerformKeyDown(KeyEventArgs e)
        {
            OnKeyDown(e);
        }

        /// <summary>
        /// Escape goes to the window's cancel button when it is visible and enabled, else to the
        /// list Cancel command. Return goes to a focused button first, then to the accept button,
        /// then to the list Accept command. e.Handled is set only when one of these acted; an
        /// exception leaves it as it was.
        /// </summary>
        public void HandleKeyDownReturnAndEscape(ref KeyEventArgs e)
        {
            try
            {
                // Escape
                if (e.KeyCode == Keys.Escape)
                {
                    if (MainWindowProxy.Instance.CancelButton != null && MainWindowProxy.Instance.CancelButton.Visible && MainWindowProxy.Instance.CancelButton.Enabled)
                    {
                        MainWindowProxy.Instance.CancelButton.PerformClick();
                        e.Handled = true;
                    }
                    else
                        if (DoListCommand(EnuCommandList.Cancel))
                            e.Handled = true;
                }
                else if (e.KeyCode == Keys.Return)
                {
                    // A focused button takes precedence, so Return triggers the button the user
                    // tabbed to rather than the default button.
                    var button = (System.Windows.Forms.Button?)Telbetra.Framework.UI.Focus.GetFocusControlWithType(typeof(System.Windows.Forms.Button));
                    if (button != null)
                    {
                        InvokeOnClick(button, EventArgs.Empty);
                        e.Handled = true;
                    }
                    else if (MainWindowProxy.Instance.AcceptButton != null && MainWindowProxy.Instance.AcceptButton.Visible && MainWindowProxy.Instance.AcceptButton.Enabled)
                    {
                        InvokeOnClick(MainWindowProxy.Instance.AcceptButton, EventArgs.Empty);
                        e.Handled = true;
                    }
                    else
                        if (DoListCommand(EnuCommandList.Accept))
                            e.Handled = true;
                }
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// The base handler runs first, then Return/Escape handling. Only keys still unhandled
        /// reach Grafik_KeyDown with the modifier mask and key code, and its keyhandled result
        /// becomes e.Handled. An exception skips the update of KeyDownHandled.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);

            try
            {
                HandleKeyDownReturnAndEscape(ref e);

                if (!e.Handled)
                {
                    short keymask = Zusatztaste(e);
                    int keycode = (int)e.KeyCode;
                    bool keyhandled = false;

                    GuiCallbacks.Grafik_KeyDown(ref keymask, ref keycode, ref keyhandled);
                    e.Handled = keyhandled;
                }
                KeyDownHandled = e.Handled;
            }
            catch (System.Exception)
            {
            }
        }

        #region initialization and disposal code
        /// <summary>
        /// Order matters: paint styles, components, image lists, the stored instance, the bridge
        /// object, the global text styles, then the main window proxy and event handlers, and last
        /// the connection of every interface command.
        /// </summary>
        public DesignPanel()
        {
            // Double buffering is switched off, and the control does all its own painting,
            // including the background, in WM_PAINT.
            SetStyle(ControlStyles.DoubleBuffer | ControlStyles.OptimizedDoubleBuffer, false);
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);

            Tag = "C000001";
            Text = "Konstruktion";

            InitializeComponent();
            BackColor = AfxGlobalData.ColorBarFace;

			// The image property setters throw ArgumentNullException, so construction fails if the
			// provider returns null for any of these names.
			ImageProvider.CreateInstance();
			imlProg = ImageProvider.Instance.GetImageList("imlProg");
			imlSprossenY = ImageProvider.Instance.GetImageList("imlSprossenY");	// erfz01
			imlF1Bild = ImageProvider.Instance.GetImageList("imlF1Bild");
			imlMassRolladen = ImageProvider.Instance.GetImages("imlMassRolladen");	// erfz01

            // Stored here as well as in CreateInstance, so a panel created with new is also
            // reachable through Instance, which the later setup steps may rely on.
            s_Instance = this;

            // The same bridge object is registered with both extension points so that both sides
            // talk to one object.
            m_k3tec2kui = new K3Tec2KUI();
            MFCExtensionSetter.SetMFCExtension(m_k3tec2kui);
            KUIInterface.SetKUIExtension(m_k3tec2kui); 

            // Init K3T-Texstyles
            Publicg.gtDarstPar.tTextStyleNummern.sName = GetResourceString("NUMMER", "Nummern");
            // Default text styles: all use font Simplex at scale 1 with a height that is not
            // fixed. Heights are 30 for numbers, 20 for profile names, 5 for dimensions, 20 for
            // other text and 6 for the layout; ReadUserDataK3tec can override them.
            Publicg.gtDarstPar.tTextStyleNummern.sFont = "Simplex";
            Publicg.gtDarstPar.tTextStyleNummern.dSkalierung = 1;
            Publicg.gtDarstPar.tTextStyleNummern.dHoehe = 30;
            Publicg.gtDarstPar.tTextStyleNummern.bHoeheIstFest = false;
            Publicg.gtDarstPar.tTextStyleProfilNamen.sName = GetResourceString("MGK_PROFILE", "Profile");
            Publicg.gtDarstPar.tTextStyleProfilNamen.sFont = "Simplex";
            Publicg.gtDarstPar.tTextStyleProfilNamen.dSkalierung = 1;
            Publicg.gtDarstPar.tTextStyleProfilNamen.dHoehe = 20;
            Publicg.gtDarstPar.tTextStyleProfilNamen.bHoeheIstFest = false;
            Publicg.gtDarstPar.tTextStyleMasse.sName = GetResourceString("KLAESWOR_ERFASSNG.C0002_9", "Bemaßung");
            Publicg.gtDarstPar.tTextStyleMasse.sFont = "Simplex";
            Publicg.gtDarstPar.tTextStyleMasse.dSkalierung = 1;
            Publicg.gtDarstPar.tTextStyleMasse.dHoehe = 5;
            Publicg.gtDarstPar.tTextStyleMasse.bHoeheIstFest = false;
            Publicg.gtDarstPar.tTextStyleSonstiges.sName = GetResourceString("KST_SONSTIGES", "Sonstiges");
            Publicg.gtDarstPar.tTextStyleSonstiges.sFont = "Simplex";
            Publicg.gtDarstPar.tTextStyleSonstiges.dSkalierung = 1;
            Publicg.gtDarstPar.tTextStyleSonstiges.dHoehe = 20;
            Publicg.gtDarstPar.tTextStyleSonstiges.bHoeheIstFest = false;
            Publicg.gtDarstPar.tTextStyleEntwurf.sName = GetResourceString("FTCTRL_FT_PTAB_EDIT_ENTWURF", "Entwurf");
            Publicg.gtDarstPar.tTextStyleEntwurf.sFont = "Simplex";
            Publicg.gtDarstPar.tTextStyleEntwurf.dSkalierung = 1;
            Publicg.gtDarstPar.tTextStyleEntwurf.dHoehe = 6;
            Publicg.gtDarstPar.tTextStyleEntwurf.bHoeheIstFest = false;

            // The proxy has to exist before the event handlers are attached and before any tab
            // accessor is used.
            MainWindowProxy.CreateInstance();      
            EventHandlers.AddEventHandlers();
            
            // Each interface command id is connected to target cmdID - 8880 and sent to both
            // canvases; an enum value of 8881 would map to 1.
            var iCommandList = Enum.GetValues(typeof(Telbetra.Construction.Design.Forms.Command.EnuCommandTelbetra3dInterface));
            foreach (int cmdID in iCommandList)
            {
                Telbetra.Telbetra3d.Interface.Commands.Connect(
                       cmdID,
                       cmdID - 8880,
                       Telbetra.Telbetra3d.Interface.Commands.EnuK3TecIFCmdDestination.SendToBothCanvasses);                    
            }                     
        }

        /// <summary>
        /// Designer-style setup: both timers and the image list are owned by components, so
        /// components.Dispose in Dispose releases them.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.timFokus = new System.Windows.Forms.Timer(this.components);
            this.timDragDrop = new System.Windows.Forms.Timer(this.components);
            this.imlDummy = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // imlDummy
            // 
            this.imlDummy.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imlDummy.ImageSize = new System.Drawing.Size(1, 1);
            this.imlDummy.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // DesignPanel
            // 
            this.Name = "DesignPanel";
            this.Size = new System.Drawing.Size(530, 406);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Runs once because of the IsDisposed check. With disposing true it detaches and disposes
        /// the shared F1 controls and the drag timer, clears their Public60 slots, and releases
        /// components and the tooltip registry. The main window proxy and the stored drawing-data
        /// list are released on both paths. Exceptions are swallowed and base.Dispose runs in
        /// finally.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!this.IsDisposed)
            {
                try
                {
                    if (disposing)
                    {
                        // remove timer
                        if (Public60.gTimDrag != null)
                        {
                            // Handlers are detached before Dispose so the shared static
                            // EventHandlers keep no references to the disposed controls.
                            Public60.gTimDrag.Tick -= EventHandlers.timer_Tick;
                            Public60.gTimDrag.Dispose();
                            Public60.gTimDrag = null;
                        }
                        // remove F1List
                        if (Public60.gF1Lst != null)
                        {
                            Public60.gF1Lst.KeyDown -= EventHandlers.livF1Liste_KeyDown;
                            Public60.gF1Lst.KeyUp -= EventHandlers.livF1Liste_KeyUp;
                            Public60.gF1Lst.Click -= EventHandlers.livF1Liste_Click;
                            Public60.gF1Lst.DoubleClick -= EventHandlers.livF1Liste_DoubleClick;
                            Public60.gF1Lst.MouseDown -= EventHandlers.livF1Liste_MouseDown;
                            Public60.gF1Lst.MouseMove -= EventHandlers.livF1Liste_MouseMove;
                            Public60.gF1Lst.MouseUp -= EventHandlers.livF1Liste_MouseUp;
                            Public60.gF1Lst.Dispose();
                            Public60.gF1Lst = null;
                        }
                        // remove Skizze
                        if (Public60.gPicSkz != null)
                        {
                            Public60.gPicSkz.Click -= EventHandlers.F1ListeSkz_Click;
                            Public60.gPicSkz.DoubleClick -= EventHandlers.F1ListeSkz_DoubleClick;
                            Public60.gPicSkz.MouseDown -= EventHandlers.F1ListeSkz_MouseDown;
                            Public60.gPicSkz.MouseMove -= EventHandlers.F1ListeSkz_MouseMove;
                            Public60.gPicSkz.MouseUp -= EventHandlers.F1ListeSkz_MouseUp;
                            Public60.gPicSkz.Paint -= EventHandlers.F1ListeSkz_Paint;
                            Public60.gPicSkz.Dispose();
                            Public60.gPicSkz = null;
                        }
                        if (Public60.gF1Skz != null)
                        {
                            Public60.gF1Skz.KeyDown -= EventHandlers.F1ListeSkz_KeyDown;
                            Public60.gF1Skz.KeyUp -= EventHandlers.F1ListeSkz_KeyUp;
                            Public60.gF1Skz.Click -= EventHandlers.F1ListeSkz_Click;
                            Public60.gF1Skz.DoubleClick -= EventHandlers.F1ListeSkz_DoubleClick;
                            Public60.gF1Skz.MouseDown -= EventHandlers.F1ListeSkz_MouseDown;
                            Public60.gF1Skz.MouseMove -= EventHandlers.F1ListeSkz_MouseMove;
                            Public60.gF1Skz.MouseUp -= EventHandlers.F1ListeSkz_MouseUp;
                            Public60.gF1Skz.Scroll -= EventHandlers.F1ListeSkz_Scroll;
                            Public60.gF1Skz.Dispose();  
                            Public60.gF1Skz = null;
                        }

                        // CAD
						if (Public60.gF1CadSkz != null)
						{
							Public60.gF1CadSkz.Accept -= EventHandlers.F1ListeCad_Accept;
                            Public60.gF1CadSkz.Cancel -= EventHandlers.F1ListeCad_Cancel;   
							Public60.gF1CadSkz.MouseDown -= EventHandlers.F1ListeSkz_MouseDown;
							Public60.gF1CadSkz.MouseMove -= EventHandlers.F1ListeSkz_MouseMove;
							Public60.gF1CadSkz.MouseUp -= EventHandlers.F1ListeSkz_MouseUp;
							Public60.gF1CadSkz.Dispose();
							Public60.gF1CadSkz = null;
						}

						if (Public60.gtSketchLoader != null)
							Public60.gtSketchLoader.LoadCompleted -= EventHandlers.SkizzeCAD_LoadCompleted;

					}
                    if (disposing && (components != null))
                    {
                        ToolTipRegistry.DestroyInstance();
                        this.components.Dispose();
                    }
            
                    // Runs even when disposing is false, so finalization also tears down the main
                    // window proxy.
                    MainWindowProxy.Instance.Dispose();
                    MainWindowProxy.DestroyInstance();

					// The static list is disposed here as well, since it outlives the panel
					// otherwise.
					if (m_K3TecZeichnungsdatenListe != null)
					{
						m_K3TecZeichnungsdatenListe.Dispose();
						m_K3TecZeichnungsdatenListe = null;
					}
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
        #endregion
        #region ressource handling (don't use the Resources class since it contains a lot of other ressource strings
        /// <summary>
        /// Looks the key up in the default resource manager; a null or empty result falls back to
        /// _default. Text from a '#' at position 1 or later is cut off and the rest trimmed, so
        /// "Nummern # Hinweis" becomes "Nummern". A '#' at position 0 is kept.
        /// </summary>
        public static string GetResourceString(string key, string _default ) {        
            var strResult = ResourceManager.Default.GetString(key);
            if (string.IsNullOrEmpty(strResult)) {
                strResult = _default;
            } else {
                int iFound = strResult.IndexOf("#");
                if (iFound > 0)
                {
                    strResult = strResult.Substring(0, iFound);
                    strResult = strResult.Trim();
                }
            }
            return strResult;            
        }

        /// <summary>
        /// Derives an accelerator from an old menu text: the character just before the first ')' is
        /// upper-cased and used as key code, so "Speichern (s)" yields 'S', i.e. 83. Nothing
        /// happens without an action interface, with an empty text, or when ')' is missing or comes
        /// first.
        /// </summary>
        public void SetAcceleratorFromOldMenuText(string Resourcekey, int cmdId)
        {
            if (this.mainpanelactions != null)
            {
                string sText = ResourceManager.Default.GetString(Resourcekey);
                if (!string.IsNullOrEmpty(sText))
                {
                    int Acctast = 0;
                    int iPosKlammer = sText.IndexOf(")");
                    if (iPosKlammer > 0)
                    {
                        // The character's numeric value is passed as the key, with Shift, Control
                        // and Alt all off.
                        Acctast = sText.Substring(iPosKlammer - 1, 1).ToUpper()[0];
                        this.mainpanelactions.SetAccelerator(cmdId, Acctast, false, false, false);
                    }
                }
            }
        }
        #endregion

        #region Static Properties


        /// <summary>
        /// Static image-list properties shared by all F1 lists; the setters throw on null, so these
        /// lists can never be reset to null through them.
        /// </summary>
        public static ImageList imlProg
        {
            get { return s_imlProg; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                s_imlProg = value;
            }
        }

        public static ImageList imlSprossenY	// erfz01
        {
            get { return s_imlSprossenY; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                s_imlSprossenY = value;
            }
        }

        public static ImageList imlF1Bild
        {
            get { return s_imlF1Bild; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                s_imlF1Bild = value;
            }
        }

        public static System.Drawing.Image[] imlMassRolladen	// erfz01
        {
            get { return s_imlMassRolladen; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                s_imlMassRolladen = value;
            }
        }
        #endregion

        #region ICommandInterface
        /// <summary>
        /// Copies a selection index into the matching toolbar combo box: additional-unit combos on
        /// toolbar 8, the material combo on toolbar 1, the frame combo on 5, the sash combo on 4.
        /// Other ids, and other members of these enums, do nothing.
        /// </summary>
        public void DoSelChanged(int cmdID, int idx)
        { 
            if (Enum.IsDefined(typeof(EnuCommandAdditionalUnit), cmdID)) {
                switch ((EnuCommandAdditionalUnit)cmdID) {
                    case EnuCommandAdditionalUnit.ChooserComboBox:
                        MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comAnbaute"].SetSelectedIndex(idx);
                        return;
                    case EnuCommandAdditionalUnit.DimensionReferenceComboBox:
                        MainWindowProxy.Instance.ToolBars[8].ComboBoxes["comRolladen"].SetSelectedIndex(idx);
                        return;
                }
            } else if (Enum.IsDefined(typeof(EnuCommandLayout), cmdID)) {
                var command = (EnuCommandLayout)cmdID;
                if (command == EnuCommandLayout.MaterialComboBox) {
                    MainWindowProxy.Instance.ToolBars[1].ComboBoxes["comKoppeln"].SetSelectedIndex(idx);
                    return;
                }
            } else if (Enum.IsDefined(typeof(EnuCommandFrame), cmdID)) {
                var command = (EnuCommandFrame)cmdID;
                switch (command) {
                    case EnuCommandFrame.FrameComboBox:
                        MainWindowProxy.Instance.ToolBars[5].ComboBoxes["comRahmen"].SetSelectedIndex(idx);
                        return;
                }
            } else if (Enum.IsDefined(typeof(EnuCommandSash), cmdID)) {
                var command = (EnuCommandSash)cmdID;
                switch (command) {
                    case EnuCommandSash.SashComboBox:
                        MainWindowProxy.Instance.ToolBars[4].ComboBoxes["comFluegel"].SetSelectedIndex(idx);
                        break;
                }
            }
        }
        #endregion ICommandInterface


        /// <summary>
        /// Forwarded only when an action interface exists.
        /// </summary>
        public void BeginMultipleGuiElementUpdates()
        {
            if (GetMainPanelActionsInterface() != null)
                GetMainPanelActionsInterface().BeginMultipleGuiElementUpdates();
        }

        /// <summary>
        /// Painting is blocked both by the global flag and on every PictureBox while the host
        /// applies the batched updates; both are turned back on afterwards.
        /// </summary>
        public void FinishMultipleGuiElementUpdates()
        {
            if (GetMainPanelActionsInterface() != null)
            {
                Publicg.gtSchalter.bKeinPaint = true;
                PictureBox.SetNoPaintAllInstances(true);
                GetMainPanelActionsInterface().FinishMultipleGuiElementUpdates();
                PictureBox.SetNoPaintAllInstances(false);
                Publicg.gtSchalter.bKeinPaint = false;
            }
        }

        /// <summary>
        /// Without an action interface the panel is kept on close (true).
        /// </summary>
        public bool DontDestroyMainPanelOnClose()
        {
            bool bResult = true;
            if (GetMainPanelActionsInterface() != null)            
                bResult = GetMainPanelActionsInterface().DontDestroyMainPanelOnClose();            
            else
                bResult = true;
            return bResult;
        }


        /// <summary>
        /// Static variant used by DestroyInstance; with no panel it also answers true.
        /// </summary>
        public static bool DontDestroyMainPanelOnCloseS()
        {
            return s_Instance == null || s_Instance.DontDestroyMainPanelOnClose();
        }

        /// <summary>
        /// The delete-user-elements command is shown when the category's canvas has user changes or
        /// the stored list holds data under the category's code. The category is expected to have a
        /// canvas.
        /// </summary>
        private void SetDeleteUserElemsCommand(int category)
        {
            var bUserElementsAvailable = GetCanvas(category).IsDrawingChangedByUser();
			if (!bUserElementsAvailable)
			{
				var zeichnungsdatenListe = GetK3TecZeichnungsdatenListeForRead();
				if (zeichnungsdatenListe != null)
				{
					string zeichnungsdatenKuerzel = GetKategorieKuerzel(category);
					if (!string.IsNullOrEmpty(zeichnungsdatenKuerzel) && zeichnungsdatenListe.HasZeichnungsdaten(zeichnungsdatenKuerzel)) bUserElementsAvailable = true;
				}
			}
			SetCommandVisible((int)EnuCommandCAD.DeleteUserElements, bUserElementsAvailable);
        }

        /// <summary>
        /// Shows or hides commands for one category. Enabling decides the CAD delete commands: both
        /// hidden on design and dimensioning (1, 2), DeleteCAD shown on CAD (11), and for other
        /// tabs DeleteCAD hidden while user-element deletion depends on SetDeleteUserElemsCommand.
        /// Outside categories 11 to 13 every toolbar button of the category is enabled or disabled,
        /// which needs a toolbar at that index.
        /// </summary>
        private void EnableDisableCommands(int category, bool enable)
        {                                        
            // On the overview the edit-list command simply follows enable.
            if (category == 0) // Übersicht
            {                          
                if (enable)                
                    SetCommandVisible((int)EnuCommandLayout.ShowEditList, true);
                else                
                    SetCommandVisible((int)EnuCommandLayout.ShowEditList, false);                                
            }
            if (enable)
            {                
                switch (category)
                {                    
                    case 2: // Bemaßung
                    case 1: // Entwurf
                        SetCommandVisible((int)EnuCommandCAD.DeleteCAD, false);
                        SetCommandVisible((int)EnuCommandCAD.DeleteUserElements, false);
                        break;
                    case 11: // CAD                 
                        SetCommandVisible((int)EnuCommandCAD.DeleteCAD, true);
                        SetCommandVisible((int)EnuCommandCAD.DeleteUserElements, false);
                        break;
                    default:
                        SetCommandVisible((int)EnuCommandCAD.DeleteCAD, false);
                        SetDeleteUserElemsCommand(category);
                        break;
                }
            }

            if (category != 13 && category != 11 && category != 12) // Ribbon 2D K3Tec, keine CAD-Tabs
            {
                // Local helper that sets Enabled and publishes the change through DoUpdateCommand.
                Func<CmdUiElement, bool, bool> SetUiElemEnabled = delegate (CmdUiElement uiElem, bool isenabled)
                {
                    uiElem.Enabled = isenabled;
                    DoUpdateCommand(uiElem);
                    return true;
                };

                foreach (var tb in MainWindowProxy.Instance.ToolBars[category].Buttons)
                    tb.Enabled = enable;
                // The sashbar tab additionally enables the three DimensionReference commands, which are not among
                // its toolbar buttons.
                if (category == 6 /*Sprossen*/ & enable)
                {
                    SetUiElemEnabled(new CmdUiElement((int)EnuCommandSashbar.DimensionReference_Side), true);
                    SetUiElemEnabled(new CmdUiElement((int)EnuCommandSashbar.DimensionReference_SashClearance), true);
                    SetUiElemEnabled(new CmdUiElement((int)EnuCommandSashbar.DimensionReference_Frame), true);
                }               
            }
        }

        /// <summary>
        /// Runs the dimensioning interface command as not checkable and not checked.
        /// </summary>
        public void InitDimensioning()
        {
            Commands.ExecuteCommand((int)EnuCommandTelbetra3dInterface.Bemassung, false, false);
        }

        /// <summary>
        /// Decides whether the outside-view and reflect commands are visible. A global override
        /// shows both. If viewing from outside is not allowed, only reflect is shown. Otherwise
        /// both are shown only when the pgmversion value reads "2", and both are hidden for any
        /// other value.
        /// </summary>
        public void SetConstrViewInsideOutsideCommands()
        {
            if (Publicg.gbViewAsFromOutsideCommandAlwaysVisible)
            {
                Instance.SetCommandVisible((int)EnuCommandOverview.RecordedFromTheOutsideView, true);
                Instance.SetCommandVisible((int)EnuCommandOverview.ReflectPosition, true);
                return;
            }

            if (Publicg.gbAllowViewAsFromOutside == false)
            {
                Instance.SetCommandVisible((int)EnuCommandOverview.RecordedFromTheOutsideView, false);
                Instance.SetCommandVisible((int)EnuCommandOverview.ReflectPosition, true);
                return;
            }

            if (Public50.CSaftmerk.pgmversion.ToString() == "2")
            {
                Instance.SetCommandVisible((int)EnuCommandOverview.RecordedFromTheOutsideView, true);
                Instance.SetCommandVisible((int)EnuCommandOverview.ReflectPosition, true);
            }
            else
            {
                Instance.SetCommandVisible((int)EnuCommandOverview.RecordedFromTheOutsideView, false);
                Instance.SetCommandVisible((int)EnuCommandOverview.ReflectPosition, false);
            }
        }


        /// <summary>
        /// Publishes a visibility change. Enabled is forced to true only when pbSetEnabled is set
        /// and is never forced to false here.
        /// </summary>
        public void SetCommandVisible(int piCmdId, bool pbVisible, bool pbSetEnabled = false)
        {            
            var le = new CmdUiElement(piCmdId);
            le.Visible = pbVisible;
            if (pbSetEnabled) le.Enabled = true;
            DoUpdateCommand(le);
        }

        /// <summary>
        /// Recomputes ribbon visibility inside one batched GUI update. While the F1 list is open
        /// (work mode 2) it only marks the work for later and skips the full pass. Otherwise, after
        /// startup, showing all commands makes every button on toolbars 0 to 10 visible but
        /// disabled unless it belongs to the current tab. Clipping and full-screen commands end up
        /// hidden in every case.
        /// </summary>
        public void DoRibbonCommandVisibility(bool pbStartup)
        {
            using (new MultipleGuiUpdates())
            {
                int index = MainWindowProxy.Instance.TabControl.SelectedIndex;
                if (mainpanelactions != null)
                    mainpanelactions.SetRibbonOnlyActiveCommandsVisible(Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar);

                // Marks the full pass as pending so F1ListActivated can replay it once the list
                // closes.
                if (Public60.giWorkModus == 2) // F1 Liste ist offen
                    m_bRibbonCommandVisibilityStateChangedWhileF1Modus = true;

                if (!pbStartup && Public60.giWorkModus != 2) // F1 Liste ist NICHT offen
                {
                    if (!Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar)
                    {
                        for (int i = 0; i <= 10; i++)
                        {
                            foreach (var item in MainWindowProxy.Instance.ToolBars[i].Buttons)
                            {
                                item.Visible = true;
                                if (i != index) item.Enabled = false;
                            }
                        }                        
                    }
                    
                    // ComboBox "Kopplungsart" überführen
                    MainWindowProxy.Instance.ToolBars[1].ComboBoxes["comKoppeln"].Visible = false;                    
                    GuiCallbacks.Toolbar_Setzen(); // Methode Toolbar_Setzen muss aufgerufen werden wegen Aktivieren von cmdSchliessen 

                    // Accelerator keys are handed out again because visible commands may have
                    // changed.
                    if (mainpanelactions != null)
                        mainpanelactions.ProvideCurrentAcceleratorKeys();
                }

                // Hides the list Accept/Cancel commands only when no replay is pending; otherwise
                // the replay in F1ListActivated takes care of it.
                if (Public60.giWorkModus != 2 && !m_bRibbonCommandVisibilityStateChangedWhileF1Modus)
                    F1ListActivated(false); // Aktionsbutton nur anzeigen, sofern F1 Liste geschlossen ist
                SetCommandVisible((int)EnuCommandOverview.DefineClipping, false);
                SetCommandVisible((int)EnuCommandOverview.FullScreen, false);
            }
        }

        /// <summary>
        /// Accept/Cancel are visible only while the list is active and the user wants only enabled
        /// commands shown. On closing, a pending visibility pass is replayed with work mode 0 for
        /// the moment, so it is not skipped. The flag is cleared only after the replay, so the
        /// nested call does not call back into this method. Closing also ends any drag-drop mode.
        /// </summary>
        public void F1ListActivated(bool activated)
        {
            bool bvisible = false;
            if (Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar && activated) bvisible = true;
            if (!activated && m_bRibbonCommandVisibilityStateChangedWhileF1Modus)
            {
                short tempWorkModus = Public60.giWorkModus;
                Public60.giWorkModus = 0;
                DoRibbonCommandVisibility(false);
                Public60.giWorkModus = tempWorkModus;
                m_bRibbonCommandVisibilityStateChangedWhileF1Modus = false;
            }
            SetCommandVisible((int)EnuCommandList.Accept, bvisible);
            SetCommandVisible((int)EnuCommandList.Cancel, bvisible);
            if (!activated) StopDragDropModus();
        }

        /// <summary>
        /// After a Yes, and only while the CAD tab (11) is selected, clears the CAD canvas, marks
        /// the evaluation gone, switches to the overview, removes the stored "AU" data and flags
        /// the position as changed. No, or another tab, leaves everything as it is.
        /// </summary>
        public void DoDeleteCAD()
        {
            var canvas = this.canvas();
            if (canvas != null)
            {
                string err = GetResourceString("ERF_CAD_ASK_DELETE", "Zeichnung löschen ?");
                string cap = GetResourceString("CONSTRUCTION_CAPTION", "Konstruktion 4.0");
                if (MessageBox.Show(err, cap, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    if (MainWindowProxy.Instance.TabControl.SelectedIndex == 11)
                    {
                        canvas.ClearDrawingArea(true);
                        SetK3TecAuswertungExist(false);

                        // Switching away first means the CAD category, now disabled, is no longer
                        // the selected one.
                        DoSelectCategory(0); // Übersicht

                        ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListeForRead();
                        if (zdListe != null)
                            zdListe.Remove("AU");

                        Publicg.gtSchalter.bProgrammAenderung = true;
                    }
                    
                }
            }
        }

        /// <summary>
        /// After a Yes, removes added drawing elements from the selected tab. Design, dimensioning
        /// and CAD canvases are left untouched; other canvases are cleared and repainted, and on
        /// the overview the position text and sketch are also marked for recomputation. In every
        /// case the stored entry under the tab's code is removed.
        /// </summary>
        public void DoDeleteCADUserElems()
        {
            var canvas = this.canvas();
            if (canvas != null)
            {
                string err = GetResourceString("ERF_CAD_ASK_DELETE_USERELEMS", "Sollen alle hinzugefügten Zeichnungselemente gelöscht werden ?");
                string cap = GetResourceString("CONSTRUCTION_CAPTION", "Konstruktion 4.0");
                if (MessageBox.Show(err, cap, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    int index = MainWindowProxy.Instance.TabControl.SelectedIndex;
                    switch (index)
                    {
                        case 1: // Entwurf
                        case 2: // Bemaßung
                        case 11: // CAD          
                            break;
                        default:
                            if (index == 0) // Übersicht
                                SetAuftragsmerkmalPostextOderSkizzeNeuberechnen();
                            canvas.ClearDrawingArea(true);
                            SetCommandVisible((int)EnuCommandCAD.DeleteUserElements, false); // Command für K3Tec-Toolbar
                            RefreshMassbild();
                            Publicg.gtSchalter.bProgrammAenderung = true;
                            break;
                    }                    
                    ZeichnungsdatenListe zdListe = GetK3TecZeichnungsdatenListeForRead();
                    if (zdListe != null)
                        zdListe.Remove(GetKategorieKuerzel(index));
                }
            }
        }
        /// <summary>
        /// Central dispatcher for host commands. A running CAD command is cancelled first. The id
        /// is tested against the command enums in a fixed order and the first enum that defines it
        /// wins, so reordering the checks changes the result for overlapping ids. CAD (except the
        /// two delete commands), interface, 3D and 2D-view ids go to Commands.ExecuteCommand; the
        /// rest go to the category handlers. Exceptions are swallowed.
        /// </summary>
        public void DoCommand(int id, string name, bool checkable, bool ischecked)
        {
            try
            {
                Canvas.CancelActiveCadCommand();
                if (Enum.IsDefined(typeof(EnuCommandCAD), id)) // CAD Commands
                {
                    if (id == (int)EnuCommandCAD.DeleteCAD)
                    {
                        DoDeleteCAD();
                    }
                    else if (id == (int)EnuCommandCAD.DeleteUserElements)
                    {
                        DoDeleteCADUserElems();
                    }
                    else
                        Commands.ExecuteCommand(id, checkable, ischecked);
                }
                else if (Enum.IsDefined(typeof(EnuCommandTelbetra3dInterface), id)) // K3Tec commands
                {
                    Commands.ExecuteCommand(id, checkable, ischecked);
                }
                else if (Enum.IsDefined(typeof(EnuCommand3d), id)) // 3D commands
                {
                    Commands.ExecuteCommand(id, checkable, ischecked);
                }
                else if (Enum.IsDefined(typeof(EnuCommandDrawWnd), id)) // 2D-View commands
                {
                    Commands.ExecuteCommand(id, checkable, ischecked);
                }
                else if (Enum.IsDefined(typeof(EnuCommandProgram), id))
                {
                    DoProgramCommand((EnuCommandProgram)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandCategory), id))
                {
                    DoCategoryCommand((EnuCommandCategory)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandOverview), id))
                {
                    DoOverviewCommand((EnuCommandOverview)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandLayout), id))
                {
                    DoLayoutCommand((EnuCommandLayout)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandDimension), id))
                {
                    DoDimensionCommand((EnuCommandDimension)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandFitting), id))
                {
                    DoFittingCommand((EnuCommandFitting)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandSash), id))
                {
                    DoSashCommand((EnuCommandSash)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandFrame), id))
                {
                    DoFrameCommand((EnuCommandFrame)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandSashbar), id))
                {
                    DoSashbarCommand((EnuCommandSashbar)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandPanel), id))
                {
                    DoPanelCommand((EnuCommandPanel)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandAdditionalUnit), id))
                {
                    DoAdditionalUnitCommand((EnuCommandAdditionalUnit)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandTradeType), id))
                {
                    DoTradeTypeCommand((EnuCommandTradeType)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandConstructionRef), id))
                {
                    DoConstructionRefCommand((EnuCommandConstructionRef)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandOptions), id))
                {
                    DoOptionsCommand((EnuCommandOptions)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandStatusBar), id))
                {
                    DoStatusBarCommand((EnuCommandStatusBar)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandHelp), id))
                {
                    DoHelpCommand((EnuCommandHelp)id);
                }
                else if (Enum.IsDefined(typeof(EnuCommandList), id))
                {
                    DoListCommand((EnuCommandList)id);
                }
            }
            catch (System.Exception) { }
        }
        
        //BEGIN ACTION PERFORMING FUNCTIONS
        private void DoProgramCommand(EnuCommandProgram command)
        {
            // Init re-initializes the window's commands and CloseApp closes the window;
            // TerminateApp ends data entry without stopping the worker thread and then lets the
            // starter finish termination.
            switch (command)
            {
                case EnuCommandProgram.Init:
                    MainWindowProxy.Instance.InitCommands();
                    return;
                case EnuCommandProgram.CloseApp:
                    MainWindowProxy.Instance.DoClose(false);
                    return;
                case EnuCommandProgram.TerminateApp:
                    {
                        bool mbStopThread = false;
                        GuiCallbacks.ALLG_ErfassungEnde(mbStopThread);

						if (mainpanelstarter != null) mainpanelstarter.FinishTermination();
						return;
                    }
                // Save first checks bit value 32 of the status. When it is clear, an error entry
                // is recorded and evaluated instead of saving. Otherwise pending control
                // validation runs before the save. If the failure carries error number 380 the
                // save is tried once more; other errors are ignored.
                case EnuCommandProgram.Save:
                    try
                    {
                        if ((erfz25.Asc_C(Public50.CSaftmerk.gstatus) & 32) == 0)
                        {
                            short iNr = 0;
                            Erfz28.ALLG_FEHL_aufnehmen(2, 500, 0, string.Empty, 576, false);
                            erfz04.ALLG_FEHL_auswerten(ref iNr);
                            return;
                        }
                        VB6.ValidateControls(this);
                        GuiCallbacks.PositionSpeichern(true);
                    }
                    catch
                    {
                        if (Microsoft.VisualBasic.Information.Err().Number == 380)
                        {
                            GuiCallbacks.PositionSpeichern(true);
                        }
                    }
                    return;
            }
        }

        /// <summary>
        /// Connects the CAD commands the first time a CAD or 3D category is chosen, then shows the
        /// tab page for the category.
        /// </summary>
        private void DoCategoryCommand(EnuCommandCategory command)
        {
            // The CAD commands are connected the first time a CAD or 3D category is selected
            if (command == EnuCommandCategory.CADEditing || command == EnuCommandCategory.CADRibbon || command == EnuCommandCategory.K3Tec3D)
            {
                if (!m_bK3TecCommandsConnected)
                {
                    // connect CAD Comands
                    var iCommandList = Enum.GetValues(typeof(EnuCommandCAD));
                    // Each CAD command is connected to target cmdID - 8599 and sent to the view;
                    // 8600 would map to 1. The two delete commands stay unconnected because
                    // DoCommand handles them itself.
                    foreach (int cmdID in iCommandList)
                    {
                        var cmdList = cmdID - 8599;
                        if (cmdID != (int)EnuCommandCAD.DeleteCAD && cmdID != (int)EnuCommandCAD.DeleteUserElements)
                        {
                            Commands.Connect(cmdID, cmdList, Commands.EnuK3TecIFCmdDestination.SendToView);
                        }
                    }
                    m_bK3TecCommandsConnected = true;
                }

            }
            switch (command)
            {
                case EnuCommandCategory.Overview:
                    ChangeTabPage(conUebersicht);
                    return; // Overview
                case EnuCommandCategory.Design:
                    ChangeTabPage(conEntwurf);
                    return; // Layout
                case EnuCommandCategory.Measurement:
                    ChangeTabPage(conBemassung);
                    return; // Dimension
                case EnuCommandCategory.Fitting:
                    ChangeTabPage(conBeschlag);
                    return; // Fitting
                case EnuCommandCategory.Sash:
                    ChangeTabPage(conFluegel);
                    return; // Sash
                case EnuCommandCategory.Frame:
                    ChangeTabPage(conRahmen);
                    return; // Frame
                case EnuCommandCategory.SashBar:
                    ChangeTabPage(conSprossen);
                    return; // Sashbar
                case EnuCommandCategory.Panel:
                    ChangeTabPage(conFuellungen);
                    return; // Panel
                case EnuCommandCategory.AdditionalUnit:
                    ChangeTabPage(conAnbaute);
                    return; // Additional Unit
                case EnuCommandCategory.TradeType:
                    ChangeTabPage(conHandelstyp);
                    return; // TradeType
                case EnuCommandCategory.ConstructionReference:
                    ChangeTabPage(conKonstruktionsbezug);
                    return; // Construction Reference        
                case EnuCommandCategory.CADEditing:
                    ChangeTabPage(conK3tecCad);
                    return; // CAD                      
                case EnuCommandCategory.K3Tec3D:
                    // The 3D evaluation flag is raised only for the duration of the tab change.
                    Publicg.gb3DAuswertung = true;
                    ChangeTabPage(conK3tec3D);
                    Publicg.gb3DAuswertung = false;
                    return; // K3Tec 3D                    
                // The CAD ribbon category has no tab page of its own, so nothing is switched.
                case EnuCommandCategory.CADRibbon:
                    // nichts zu tun
                    return;
            }
        }

        /// <summary>
        /// Overview commands become selection codes for Uebersicht_Auswahl, where 0 means nothing
        /// is forwarded. RotateView first mirrors the user elements on the overview canvas.
        /// Position-sketch settings are handled here: a confirmed dialog marks the position
        /// changed, asks for recomputation and flags the sketch configuration for
        /// CheckForK3TecZeichnungsdatenChanges. A failing callback ends the program.
        /// </summary>
        private void DoOverviewCommand(EnuCommandOverview command)
        {
            int iReturnVal = 0;
            Canvas canvas = GetCanvas(0);
            
            switch (command)
            {
                case EnuCommandOverview.Information:
                    iReturnVal = 2;
                    break;
                case EnuCommandOverview.DefineClipping:
                    iReturnVal = 3;
                    break;
                case EnuCommandOverview.FullScreen:
                    iReturnVal = 5;
                    break;
                case EnuCommandOverview.RotateView:
                    // Works only when an overview canvas exists; the code 6 is forwarded either
                    // way.
                    if (canvas != null)
                        canvas.ReflectUserElements();
                    iReturnVal = 6;
                    break;
                case EnuCommandOverview.CadAnalysis:
                    iReturnVal = 8;
                    break;
                case EnuCommandOverview.CadDrawing:
                    iReturnVal = 9;
                    break;
                case EnuCommandOverview.ReflectPosition:
                    iReturnVal = 10;
                    break;
                case EnuCommandOverview.SingleTypeUsable:
                    iReturnVal = 11;
                    break;
                case EnuCommandOverview.CheckEControl:
                    iReturnVal = 12;
                    break;
                case EnuCommandOverview.Settings:
                    iReturnVal = 14;
                    break;
                case EnuCommandOverview.ViewAsFromOutside:
                    iReturnVal = 15;
                    break;
                case EnuCommandOverview.PartialProduction:
                    iReturnVal = 16;
                    break;
                case EnuCommandOverview.Import:
                    iReturnVal = 17;
                    break;
                case EnuCommandOverview.Export:
                    iReturnVal = 18;
                    break;
                case EnuCommandOverview.PositionSketchSettings:
                    if (canvas != null && canvas.ShowSketchSettingsDialog())
                    {
                        Publicg.gtSchalter.bProgrammAenderung = true;
                        SetAuftragsmerkmalPostextOderSkizzeNeuberechnen();
						m_bK3TecSketchCfgChanged = true;
					}
                    // No callback code, because the dialog has already done the work.
                    iReturnVal = 0;
                    break;
                default:
                    break;
            }
            
            try
            {
                if (iReturnVal != 0)
                    GuiCallbacks.Uebersicht_Auswahl(iReturnVal);
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }

        /// <summary>
        /// Layout commands become codes for Entwurf_Auswahl; numbers left out between codes belong
        /// to no command. The material button and the material combo share code 31. Unknown
        /// commands keep 0 and forward nothing, and a failing callback ends the program.
        /// </summary>
        private void DoLayoutCommand(EnuCommandLayout command)
        {
            int iReturnVal = 0;

            switch (command)
            {
                case EnuCommandLayout.NewLayout:
                    iReturnVal = 2; // ret = 2 ' Block: Neuerfassung
                    break;
                case EnuCommandLayout.SelectionList:
                    iReturnVal = 4; // ret = 4 ' Ansicht: CAD-Merkmal
                    break;
                case EnuCommandLayout.LoadLayout:
                    iReturnVal = 6; // ret = 6 ' Block: Gespeicherten Entwurf laden
                    break;
                case EnuCommandLayout.SaveLayout:
                    iReturnVal = 7; // ret = 7 ' Block: Entwurf speichern
                    break;
                case EnuCommandLayout.Undo:
                    iReturnVal = 9; // ret = 9 ' Block: Undo
                    break;
                case EnuCommandLayout.Rectangle:
                    iReturnVal = 11; // ret = 11 ' Block: Rechteck
                    break;
                case EnuCommandLayout.Line:
                    iReturnVal = 12; // ret = 12 ' Block: Linie
                    break;
                case EnuCommandLayout.Arc:
                    iReturnVal = 13; // ret = 13 ' Block: Bogen
                    break;
                case EnuCommandLayout.Circle:
                    iReturnVal = 14; // ret = 14 ' Block: Kreis
                    break;
                case EnuCommandLayout.BasketArc:
                    iReturnVal = 15; // ret = 15 ' Block: ParabelBogen
                    break;
                case EnuCommandLayout.Mullion:
                    iReturnVal = 17; // ret = 17 ' Block: Sprossen(vertikal)
                    break;
                case EnuCommandLayout.Transom:
                    iReturnVal = 18; // ret = 18 ' Block: Sprossen(horizontal)
                    break;
                case EnuCommandLayout.FalseMullionVertical:
                    iReturnVal = 19; // ret = 19 ' Block: Pfosten(vertikal)
                    break;
                case EnuCommandLayout.FalseMullionHorizontal:
                    iReturnVal = 20; // ret = 20 ' Block: Pfosten(horizontal)
                    break;
                case EnuCommandLayout.TwoDottedLine:
                    iReturnVal = 21; // ret = 21 ' Block: Fadenkreuz
                    break;
                case EnuCommandLayout.PositionInCorner:
                    iReturnVal = 22; // ret = 22 ' Block: Eingabezange am Rahmen
                    break;
                case EnuCommandLayout.DeleteInternalParts:
                    iReturnVal = 23; // ret = 23 ' Block: lösche Grafikelement
                    break;
                case EnuCommandLayout.Couple:
                    iReturnVal = 25; // ret = 25 ' Block: Kopplung
                    break;
                case EnuCommandLayout.CoupleAsDefault:
                    iReturnVal = 26; // ret = 26 ' Block: Kopplung
                    break;
                case EnuCommandLayout.TangentialChangeover:
                    iReturnVal = 28; // ret = 28 ' Block: Tangentenumschaltung
                    break;
                case EnuCommandLayout.Settings:
                    iReturnVal = 30; // ret = 30 ' Block: Optionen
                    break;
                case EnuCommandLayout.ChangeMaterial:
                case EnuCommandLayout.MaterialComboBox:
                    iReturnVal = 31; // ret = 31 ' Material
                    break;
                case EnuCommandLayout.DiscardAllModifications:
                    iReturnVal = 32; // ret = 32 ' Block: Alle Änderungen verwerfen
                    break;
                case EnuCommandLayout.ShowEditList:
                    iReturnVal = 33; // ret = 33
                    break;
                case EnuCommandLayout.FocusChange:
                    iReturnVal = 34; // ret = 34 ' TAB 
                    break;
                case EnuCommandLayout.CursorPositionToLeft:
                    iReturnVal = 35; // ret = 35 ' Cursor nach links positionieren
                    break;
                case EnuCommandLayout.CursorPositionToRight:
                    iReturnVal = 36; // ret = 36 ' Cursor nach rechts positionieren
                    break;
                case EnuCommandLayout.CursorPositionToUp:
                    iReturnVal = 37; // ret = 37 ' Cursor nach oben positionieren
                    break;
                case EnuCommandLayout.CursorPositionToDown:
                    iReturnVal = 38; // ret = 38 ' Cursor nach unten positionieren
                    break;
            }

            try
            {
                if (iReturnVal != 0)
                    GuiCallbacks.Entwurf_Auswahl(iReturnVal);
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }

        /// <summary>
        /// Dimensioning commands become codes for Bemassung_Auswahl under the same rules: 0
        /// forwards nothing and a callback error ends the program.
        /// </summary>
        private void DoDimensionCommand(EnuCommandDimension command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandDimension.AllNew:
                    iReturnVal = 2; // ret = 2 'Alle neu
                    break;
                case EnuCommandDimension.FrameOutside:
                    iReturnVal = 4; // ret = 4 'Blenden: Rahmenaußen
                    break;
                case EnuCommandDimension.RoughClearance:
                    iReturnVal = 5; // ret = 5 'Blenden: Rohbaulichtmaß
                    break;
                case EnuCommandDimension.Rough:
                    iReturnVal = 6; // ret = 6 'Blenden: Rohbau(-maß)
                    break;
                case EnuCommandDimension.ClearanceWithOverlap:
                    iReturnVal = 7; // ret = 7 'Blenden: Lichtmaß + Überlappung
                    break;
                case EnuCommandDimension.FrameAxisDivide:
                    iReturnVal = 9; // ret = 9 'Rahmenachsen
                    break;
                case EnuCommandDimension.FrameClearanceDivide:
                    iReturnVal = 10; // ret = 10 'Rahmenlichtmaß(beidseitig)
                    break;
                case EnuCommandDimension.SashClearanceDivide:
                    iReturnVal = 11; // ret = 11 'Flügellichtmaß
                    break;
                case EnuCommandDimension.SashBarDivide:
                    iReturnVal = 12; // ret = 12 'Sprosse
                    break;
                case EnuCommandDimension.FalsMullionDivide:
                    iReturnVal = 13; // ret = 13 'Pfosten
                    break;
                case EnuCommandDimension.SashOutsideDivide:
                    iReturnVal = 14; // ret = 14 'Flügelaußen
                    break;
                case EnuCommandDimension.DivideRemainingInputs:
                    iReturnVal = 16; // ret = 16 'Maßeingaben in den Rahmen schieben
                    break;
                case EnuCommandDimension.SuspendSamePartition:
                    iReturnVal = 17; // ret = 17 'Abgrenzungs-Modus bei der nächsten Maßeingabe für einmalige Eingabe verschieben
                    break;
                case EnuCommandDimension.RiseHeight:
                    iReturnVal = 19; // ret = 19 'Bogenstich
                    break;
                case EnuCommandDimension.Radius:
                    iReturnVal = 20; // ret = 20 'Radius
                    break;
                case EnuCommandDimension.ThirdArchPoint:
                    iReturnVal = 21; // ret = 21 'dritter Bogenpunkt
                    break;
                case EnuCommandDimension.SetOnAxis:
                    iReturnVal = 23; // ret = 23 'Wert auf Achse setzen
                    break;
                case EnuCommandDimension.DivideLevel:
                    iReturnVal = 24; // ret = 24 'Wert in den Rahmen schieben
                    break;
                case EnuCommandDimension.AimAtParallel:
                    iReturnVal = 26; // ret = 26 'parallel ausrichten
                    break;
                case EnuCommandDimension.ExtendSlantedMullion:
                    iReturnVal = 27; // ret = 27 'schräge Pfosten gebrochen Verlängerung des Teilungsmaßes
                    break;
                case EnuCommandDimension.DimReference:
                    iReturnVal = 28; // ret = 28 'Optionen: Bezug der Maßübergabe festlegen
                    break;
                case EnuCommandDimension.MeasurementEdgeSide:
                    iReturnVal = 29; // ret = 29 'Seite des Maßanfangspunktes festlegen
                    break;
                case EnuCommandDimension.MeasurementEdgeFrame:
                    iReturnVal = 30; // ret = 30 'Rahmenebene des Maßanfangspunktes festlegen
                    break;
                case EnuCommandDimension.PageUp:
                    iReturnVal = 31; // ret = 31 ' EnuCmd Bmp_PageUp
                    break;
                case EnuCommandDimension.PageDown:
                    iReturnVal = 32; // ret = 32 ' EnuCmd Bmp_PageDown
                    break;
                case EnuCommandDimension.Settings:
                    iReturnVal = 34; // ret = 34 ' EnuCmd Bmp_Settings
                    break;
                default:
                    break;
            }
            try
            {
                if (iReturnVal != 0)
                    GuiCallbacks.Bemassung_Auswahl(iReturnVal);
            }
            catch {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Fitting commands become codes for Beschlag_Auswahl, with 0 forwarding nothing.
        /// </summary>
        private void DoFittingCommand(EnuCommandFitting command)
        {            
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandFitting.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandFitting.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandFitting.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandFitting.F4List:
                    iReturnVal = 7; // ret = 7
                    break;
                case EnuCommandFitting.UpperZoomLevel:
                    iReturnVal = 9; // ret = 9 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandFitting.LowerZoomLevel:
                    iReturnVal = 10; // ret = 10 ' Block: nur den aktiven Flügel anzeigen
                    break;
                case EnuCommandFitting.FirstOpening:
                    iReturnVal = 12; // ret = 12 ' Block: Kippmitdarstellung
                    break;
                case EnuCommandFitting.StandardHandlePosition:
                    iReturnVal = 13; // ret = 13 ' Block: Standard-Griffposition
                    break;
                case EnuCommandFitting.CopyHandlePosition:
                    iReturnVal = 14; // ret = 14 ' Block: Griffpositionen übernehmen
                    break;
                case EnuCommandFitting.AdjustHandlePosition:
                    iReturnVal = 15; // ret = 15 ' Block: alle auf eine Stufe anpassen
                    break;
                case EnuCommandFitting.MasterDataFitting:
                    iReturnVal = 17; // ret = 17
                    break;
                case EnuCommandFitting.EditInputParameter:
                    iReturnVal = 18; // ret = 18
                    break;
                case EnuCommandFitting.Reload:
                    iReturnVal = 20; // ret = 20
                    break;
                case EnuCommandFitting.FocusChange:
                    iReturnVal = 21; // ret = 21 ' TAB 
                    break;
                default:
                    break;
            }
            try
            {
                if (iReturnVal != 0)
                    GuiCallbacks.Beschlag_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Sash commands become codes for Fluegel_Auswahl. The sash combo box has its own code
        /// (45), so a combo selection is forwarded like a button; DoSelChanged keeps the combo
        /// index in step.
        /// </summary>
        private void DoSashCommand(EnuCommandSash command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandSash.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandSash.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandSash.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandSash.DeleteSelection:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandSash.OpenAllLevels:
                    iReturnVal = 8; // ret = 8 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandSash.CloseAllLevels:
                    iReturnVal = 9; // ret = 9 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandSash.OpenSelectedLevels:
                    iReturnVal = 10; // ret = 10 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandSash.CloseSelectedLevels:
                    iReturnVal = 11; // ret = 11 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandSash.F4List:
                    iReturnVal = 13; // ret = 13
                    break;
                case EnuCommandSash.UpperZoomLevel:
                    iReturnVal = 15; // ret = 15 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandSash.LowerZoomLevel:
                    iReturnVal = 16; // ret = 16 ' Block: nur den aktiven Flügel anzeigen
                    break;
                case EnuCommandSash.SashSystem:
                    iReturnVal = 18; // ret = 18 ' Block: Flügelsystem verwalten                
                    break;
                case EnuCommandSash.ProfileWidthRemark:

                    iReturnVal = 19; // ret = 19 ' Block: Profilbreitenbemerkung            
                    break;
                case EnuCommandSash.AddProfiles:
                    iReturnVal = 20; // ret = 20 ' Block: Profilverwaltung für Flügel                
                    break;
                case EnuCommandSash.CornerConnectionProfile:
                    iReturnVal = 21; // ret = 21 ' Block: Eckausbildung Flügelprofil                
                    break;
                case EnuCommandSash.SashFIFFiller:
                    iReturnVal = 22; // ret = 22 ' Block: Flügelfüllung            
                    break;
                case EnuCommandSash.CornerSashFIFFiller:
                    iReturnVal = 23; // ret = 23 ' Block: Flügelfüllung Ecke          
                    break;
                case EnuCommandSash.FrameFiller:
                    iReturnVal = 24; // ret = 24 ' Block: Flügelfüllung            
                    break;
                case EnuCommandSash.CornerFrameFiller:
                    iReturnVal = 25; // ret = 25 ' Block: Flügelfüllung Ecke             
                    break;
                case EnuCommandSash.Segments:
                    iReturnVal = 26; // ret = 26 ' Block: Abschnitte            
                    break;
                case EnuCommandSash.FrameInsideWithFIF:
                    iReturnVal = 27; // ret = 27 ' Block: Rahmeninnenseite mit FIF              
                    break;
                case EnuCommandSash.FacePlateVariant:
                    iReturnVal = 28; // ret = 28 ' Block: Stulpausführung            
                    break;
                case EnuCommandSash.AddProfilesToProfil:
                    iReturnVal = 29; // ret = 29 ' Block: Profilverwaltung             
                    break;
                case EnuCommandSash.ConnectSashProfiles:
                    iReturnVal = 30; // ret = 30 ' Block: Verbindung Flügelprofile          
                    break;
                case EnuCommandSash.ReinforceSashProfiles:
                    iReturnVal = 31; // ret = 31 ' Block: Verstärkung Flügelprofile          
                    break;
                case EnuCommandSash.DivideSashFiller:
                    iReturnVal = 32; // ret = 32 ' Block: Teilung Flügelfüllung            
                    break;
                case EnuCommandSash.CopyClearanceEdge:
                    iReturnVal = 34; // ret = 34 ' Block: Lichtmaßkante übernehmen           
                    break;
                case EnuCommandSash.WasteRenainderWidth:
                    iReturnVal = 35; // ret = 35 ' Block: Verschnitt Rest in Breite          
                    break;
                case EnuCommandSash.FillerButtThrough:
                    iReturnVal = 37; // ret = 37 ' Block: Füllung durchstoßen           
                    break;
                case EnuCommandSash.OutsideAngledInsideRound:
                    iReturnVal = 38; // ret = 38 ' Block: Außen gefast Innen gerundet           
                    break;
                case EnuCommandSash.Settings:
                    iReturnVal = 40; // ret = 40 ' Block: Optionen                
                    break;
                case EnuCommandSash.CounterSashOutside:
                    iReturnVal = 42; // ret = 42 ' Block: Gegenanschlag außen von Überschlag umschalten           
                    break;
                case EnuCommandSash.CounterSashInside:
                    iReturnVal = 43; // ret = 43 ' Block: Gegenanschlag innen von Überschlag umschalten            
                    break;
                case EnuCommandSash.ChangeMaterial:
                    iReturnVal = 44; // ret = 44 ' Block: Änderung des Materials            
                    break;
                case EnuCommandSash.SashComboBox:
                    iReturnVal = 45; // ret = 45 ' Block: Flügelwahl              
                    break;
                case EnuCommandSash.FocusChange:
                    iReturnVal = 46; // ret = 46 ' TAB 
                    break;
                default:
                    break;
            }
            try
            {
                if (iReturnVal != 0)
                    GuiCallbacks.Fluegel_Auswahl(iReturnVal);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Frame commands become codes for Rahmen_Auswahl; the frame combo maps to 41.
        /// </summary>
        private void DoFrameCommand(EnuCommandFrame command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandFrame.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandFrame.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandFrame.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandFrame.DeleteSelection:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandFrame.OpenAllLevels:
                    iReturnVal = 8; // ret = 8 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandFrame.CloseAllLevels:
                    iReturnVal = 9; // ret = 9 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandFrame.OpenSelectedLevels:
                    iReturnVal = 10; // ret = 10 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandFrame.CloseSelectedLevels:
                    iReturnVal = 11; // ret = 11 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandFrame.F4List:
                    iReturnVal = 13; // ret = 13
                    break;
                case EnuCommandFrame.UpperZoomLevel:
                    iReturnVal = 15; // ret = 15 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandFrame.LowerZoomLevel:
                    iReturnVal = 16; // ret = 16 ' Block: nur den aktiven Flügel anzeigen
                    break;
                case EnuCommandFrame.ProfileWidthRemark:
                    iReturnVal = 18; // ret = 18 ' Block: Profilbreitenbemerkung
                    break;
                case EnuCommandFrame.AddProfiles:
                    iReturnVal = 19; // ret = 19 ' Block: Profilverwaltung
                    break;
                case EnuCommandFrame.CornerConnectionProfile:
                    iReturnVal = 20; // ret = 20 ' Block: Eckausbildung Rahmenprofil
                    break;
                case EnuCommandFrame.Attachments:
                    iReturnVal = 21; // ret = 21 ' Block: Anschläge
                    break;
                case EnuCommandFrame.CornerConnectionAttachments:
                    iReturnVal = 22; // ret = 22 ' Block: Eckausbildung Anschläge
                    break;
                case EnuCommandFrame.DivideAttachments:
                    iReturnVal = 23; // ret = 23 ' Block: Anschlag
                    break;
                case EnuCommandFrame.Segments:
                    iReturnVal = 24; // ret = 24 ' Block: Abschnitte
                    break;
                case EnuCommandFrame.DrainageSystem:
                    iReturnVal = 25; // ret = 25 ' Block: Wasserabfuhr
                    break;
                case EnuCommandFrame.DowelSystem:
                    iReturnVal = 26; // ret = 26 ' Block: Dübelung
                    break;
                case EnuCommandFrame.OutsideProfile:
                    iReturnVal = 27; // ret = 27 ' Block: Profil auf Rahmen außen setzen
                    break;
                case EnuCommandFrame.RebateGrooveWorking:
                    iReturnVal = 28; // ret = 28 ' Block: Falz-/-nut Bearbeitung
                    break;
                case EnuCommandFrame.DivideFrameProfiles:
                    iReturnVal = 29; // ret = 29 ' Block: Teilung der Rahmenprofile
                    break;
                case EnuCommandFrame.AddProfilesToProfil:
                    iReturnVal = 30; // ret = 30 ' Block: Profilverwaltung
                    break;
                case EnuCommandFrame.FrameSystem:
                    iReturnVal = 31; // ret = 31 ' Block: Rahmensystem verwalten
                    break;
                case EnuCommandFrame.ConnectFrameProfiles:
                    iReturnVal = 32; // ret = 32 ' Block: Verbindung Rahmenprofile
                    break;
                case EnuCommandFrame.ReinforceFrameProfiles:
                    iReturnVal = 33; // ret = 33 ' Block: Verstärkung Rahmenprofile
                    break;
                case EnuCommandFrame.AttachmentButtThrough:
                    iReturnVal = 35; // ret = 35 ' Block: Anschlag durchstoßend
                    break;
                case EnuCommandFrame.AddRebateGrooveWorking:
                    iReturnVal = 36; // ret = 36 ' Block: Falz-/-nut Bearbeitung hinzufügen
                    break;
                case EnuCommandFrame.OutsideAngledInsideRound:
                    iReturnVal = 37; // ret = 37 ' Block: Außen gefast Innen gerundet
                    break;
                case EnuCommandFrame.Settings:
                    iReturnVal = 39; // ret = 39 ' Block: Optionen
                    break;
                case EnuCommandFrame.ChangeMaterial:
                    iReturnVal = 40; // ret = 40 ' Block: Änderung des Materials
                    break;
                case EnuCommandFrame.FrameComboBox:
                    iReturnVal = 41; // ret = 41 ' Block: Rahmenwahl
                    break;
                case EnuCommandFrame.FocusChange:
                    iReturnVal = 42; // ret = 42 ' TAB 
                    break;
                default:
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Rahmen_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Sashbar commands become codes for Sprossen_Auswahl. Drop-down entries further down call
        /// the toolbar menu routine directly and leave the code at 0.
        /// </summary>
        private void DoSashbarCommand(EnuCommandSashbar command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandSashbar.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandSashbar.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandSashbar.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandSashbar.DeleteSelection:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandSashbar.OpenAllLevels:
                    iReturnVal = 8; // ret = 8 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandSashbar.CloseAllLevels:
                    iReturnVal = 9; // ret = 9 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandSashbar.OpenSelectedLevels:
                    iReturnVal = 10; // ret = 10 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandSashbar.CloseSelectedLevels:
                    iReturnVal = 11; // ret = 11 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandSashbar.F4List:
                    iReturnVal = 13; // ret = 13
                    break;
                case EnuCommandSashbar.UpperZoomLevel:
                    iReturnVal = 15; // ret = 15 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandSashbar.LowerZoomLevel:
                    iReturnVal = 16; // ret = 16 ' Block: nur den aktiven Flügel anzeigen
                    break;
                case EnuCommandSashbar.Combination:
                    iReturnVal = 18; // ret = 18 ' Block: Einlesen einer Kombination aus eigenem Ordner
                    break;
                case EnuCommandSashbar.HorizontalSingle:
                    iReturnVal = 19; // ret = 19
                    break;
                case EnuCommandSashbar.VerticalSingle:
                    iReturnVal = 20; // ret = 20
                    break;
                case EnuCommandSashbar.SlantedSingle:
                    iReturnVal = 21; // ret = 21 ' Block: Schräge Sprosse
                    break;
                case EnuCommandSashbar.ArchedSingle:
                    iReturnVal = 22; // ret = 22 ' Block: Bogen
                    break;
                case EnuCommandSashbar.Y_Sashbar:
                    iReturnVal = 23; // ret = 23 ' Block: Y-Sprosse
                    break;
                case EnuCommandSashbar.Figure:
                    iReturnVal = 24; // ret = 24
                    break;
                case EnuCommandSashbar.DeleteInput:
                    iReturnVal = 26; // ret = 26
                    break;
                case EnuCommandSashbar.Information:
                    iReturnVal = 27; // ret = 27
                    break;
                case EnuCommandSashbar.DeleteLastInput:
                    iReturnVal = 29; // ret = 29 ' Block: letzte Eingabe löschen
                    break;
                case EnuCommandSashbar.TakeOverClearanceEdge:
                    iReturnVal = 31; // ret = 31 ' Block: Lichtmaßkante übernehmen
                    break;
                case EnuCommandSashbar.TakeOverSamePositionOfCombinations:
                    iReturnVal = 32; // ret = 32 ' Block: Sprossenposition übernehmen
                    break;
                case EnuCommandSashbar.DimensionReference:
                    iReturnVal = 34; // ret = 34 ' Menü: Maßübergabe              
                    break;
                case EnuCommandSashbar.DimensionDirection:
                    iReturnVal = 35; // ret = 35 ' Menü: Richtung
                    break;
                case EnuCommandSashbar.SetConcentric:
                    iReturnVal = 36; // ret = 36 ' Block: konzentrische Sprosse        
                    break;
                case EnuCommandSashbar.TakeOverRise:
                    iReturnVal = 37; // ret = 37 ' Block: Bogenstich übernehmen
                    break;
                case EnuCommandSashbar.TangentialChangeover:
                    iReturnVal = 38; // ret = 38 ' Block: Tangentenumschaltung
                    break;
                case EnuCommandSashbar.Settings:
                    iReturnVal = 40; // ret = 40 ' Block: Optionen                
                    break;
                case EnuCommandSashbar.CounterSashOutside:
                    iReturnVal = 42; // ret = 42 ' Block: Gegenanschlag außen von Überschlag umschalten           
                    break;
                case EnuCommandSashbar.CounterSashInside:
                    iReturnVal = 43; // ret = 43 ' Block: Gegenanschlag innen von Überschlag umschalten         
                    break;
                case EnuCommandSashbar.FigureLoad:
                    iReturnVal = 44; // ret = 44 ' Block: EnuCmd Bmp_LoadFigur
                    break;
                case EnuCommandSashbar.FigureSave:
                    iReturnVal = 45; // ret = 45 ' Block: EnuCmd Bmp_SaveFigur
                    break;
                case EnuCommandSashbar.FigureAppend:
                    iReturnVal = 46; // ret = 46 ' Block: EnuCmd Bmp_SetFigur
                    break;
                case EnuCommandSashbar.FigureDelete:
                    iReturnVal = 47; // ret = 47 ' Block: EnuCmd Bmp_DelFigur
                    break;
                case EnuCommandSashbar.F6ChangeEditAdjList:
                    iReturnVal = 48; // ret = 48 ' Block: EnuCmd Bmp_F6Edit
                    break;
                case EnuCommandSashbar.MenuAdjustmentSteps:
                    iReturnVal = 49; // ret = 49 ' Block: EnuCmd Bmp_Staffel
                    break;
                case EnuCommandSashbar.CursorPositionToLeft:
                    iReturnVal = 50; // ret = 50 ' cursor nach links positionieren
                    break;
                case EnuCommandSashbar.CursorPositionToRight:
                    iReturnVal = 51; // ret = 51 ' cursor nach rechts positionieren
                    break;
                case EnuCommandSashbar.CursorPositionToUp:
                    iReturnVal = 52; // ret = 52 ' cursor nach oben positionieren
                    break;
                case EnuCommandSashbar.CursorPositionToDown:
                    iReturnVal = 53; // ret = 53 ' cursor nach unten positionieren
                    break;
                //Nun die DropDown Möglichkeiten
                case EnuCommandSashbar.DimensionReference_Side:
                    // Drop-down entries pass (menu, item) pairs: menu 1 for the four
                    // dimension-reference items, menu 2 for the twelve direction items.
                    // Sprossen_Auswahl is not called for them.
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(1, 1);
                    break;
                case EnuCommandSashbar.DimensionReference_SashClearance:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(1, 2);
                    break;
                case EnuCommandSashbar.DimensionReference_Frame:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(1, 3);
                    break;
                case EnuCommandSashbar.DimensionReference_InputField:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(1, 4);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Upper:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 1);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Right:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 2);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Lower:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 3);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Left:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 4);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Upper_relating_Left:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 5);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Lower_relating_Left:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 6);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Upper_relating_right:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 7);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Lower_relating_right:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 8);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Left_relating_lower:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 9);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Right_relating_lower:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 10);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Left_relating_upper:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 11);
                    break;
                case EnuCommandSashbar.DimensionDirection_From_Right_relating_upper:
                    GuiCallbacks.ESP_Toolbar_ButtonMenu(2, 12);
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Sprossen_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }       

        /// <summary>
        /// Panel commands become codes for Fuellung_Auswahl, with 0 forwarding nothing and callback
        /// errors ending the program.
        /// </summary>
        private void DoPanelCommand(EnuCommandPanel command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandPanel.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandPanel.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandPanel.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandPanel.DeleteSelection:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandPanel.OpenAllLevels:
                    iReturnVal = 8; // ret = 8 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandPanel.CloseAllLevels:
                    iReturnVal = 9; // ret = 9 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandPanel.OpenSelectedLevels:
                    iReturnVal = 10; // ret = 10 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandPanel.CloseSelectedLevels:
                    iReturnVal = 11; // ret = 11 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandPanel.F4List:
                    iReturnVal = 13; // ret = 13
                    break;
                case EnuCommandPanel.UpperZoomLevel:
                    iReturnVal = 15; // ret = 15 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandPanel.LowerZoomLevel:
                    iReturnVal = 16; // ret = 16 ' Block: nur den aktiven Flügel anzeigen
                    break;
                case EnuCommandPanel.StandardPane:
                    iReturnVal = 18; // ret = 18 ' Block: StandardFüllung
                    break;
                case EnuCommandPanel.MountingType:
                    iReturnVal = 19; // ret = 19 ' Block: Einbauart
                    break;
                case EnuCommandPanel.FirstSpecialPane:
                    iReturnVal = 20; // ret = 20 ' Block: SonderFüllung1
                    break;
                case EnuCommandPanel.SecondSpecialPane:
                    iReturnVal = 21; // ret = 21 ' Block: SonderFüllung2
                    break;
                case EnuCommandPanel.AirGap:
                    iReturnVal = 22; // ret = 22 ' Block: LuftGap
                    break;
                case EnuCommandPanel.Sketch:
                    iReturnVal = 23; // ret = 23 ' Block: Skizze
                    break;
                case EnuCommandPanel.Comments:
                    iReturnVal = 24; // ret = 24 ' Block: Hinweis
                    break;
                case EnuCommandPanel.Costs:
                    iReturnVal = 25; // ret = 25 ' Block: Kosten
                    break;
                case EnuCommandPanel.SashBarCost:
                    iReturnVal = 26; // ret = 26 ' Block: SprossKost
                    break;
                case EnuCommandPanel.SandwichArticle:
                    iReturnVal = 27; // ret = 27 ' Block: Sandwich
                    break;
                case EnuCommandPanel.FurtherInformations:
                    iReturnVal = 28; // ret = 28 ' Block: weitere Informationen
                    break;
                case EnuCommandPanel.CornerConnectionProfile:
                    iReturnVal = 29; // ret = 29 ' Block: Eckverbindung
                    break;
                case EnuCommandPanel.Edit:
                    iReturnVal = 31; // ret = 31 ' Block: FüllungsBezeich, netto, brutto und Wert
                    break;
                case EnuCommandPanel.StandardKindOfPane:
                    iReturnVal = 32; // ret = 32 ' Block: Füllungsart ändern "s"
                    break;
                case EnuCommandPanel.StandardSandwich:
                    iReturnVal = 33; // ret = 33 ' Block: Sandwichdicke ändern "s"
                    break;
                case EnuCommandPanel.MarkSamePanels:
                    iReturnVal = 35; // ret = 35 ' Block: felderweise F3
                    break;
                case EnuCommandPanel.Settings:
                    iReturnVal = 37; // ret = 37 ' Block: Optionen
                    break;
                case EnuCommandPanel.CounterSashOutside:
                    iReturnVal = 39; // ret = 39 ' Block: Gegenanschlag außen von Überschlag umschalten
                    break;
                case EnuCommandPanel.CounterSashInside:
                    iReturnVal = 40; // ret = 40 ' Block: Gegenanschlag innen von Überschlag umschalten
                    break;
                case EnuCommandPanel.FocusChange:
                    iReturnVal = 41; // ret = 41 ' TAB 
                    break;
                case EnuCommandPanel.Search:
                    iReturnVal = 42; // ret = 42 ' Füllungsbezeichnung
                    break;
                case EnuCommandPanel.Dpi:
                    iReturnVal = 43; // ret = 43 ' Glass Dpi
                    break;
                case EnuCommandPanel.Dormenia:
                    iReturnVal = 44; // ret = 44 ' Glass Dormenia
                    break;
                case EnuCommandPanel.Norvivex:
                    iReturnVal = 45; // ret = 45 ' Glass Norvivex
                    break;
                case EnuCommandPanel.Torvavik:
                    iReturnVal = 46; // ret = 46 ' Glass Torvavik presentation
                    break;
                default:
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Fuellung_Auswahl(iReturnVal);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Additional-unit commands become codes for Rolladen_Auswahl; the chooser combo itself
        /// maps to 2.
        /// </summary>
        private void DoAdditionalUnitCommand(EnuCommandAdditionalUnit command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandAdditionalUnit.ChooserComboBox:
                    iReturnVal = 2; // ret = 2 ' Block: ComboBox "Anbauteauswahl"
                    break;
                case EnuCommandAdditionalUnit.DiscardAllModifications:
                    iReturnVal = 4; // ret = 4 ' Block: Alle Änderungen verwerfen
                    break;
                case EnuCommandAdditionalUnit.CopyLine:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandAdditionalUnit.TakeOverLine:
                    iReturnVal = 7; // ret = 7
                    break;
                case EnuCommandAdditionalUnit.DeleteSelection:
                    iReturnVal = 8; // ret = 8 ' Block: Gruppe löschen
                    break;
                case EnuCommandAdditionalUnit.OpenAllLevels:
                    iReturnVal = 10; // ret = 10 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandAdditionalUnit.CloseAllLevels:
                    iReturnVal = 11; // ret = 11 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandAdditionalUnit.OpenSelectedLevels:
                    iReturnVal = 12; // ret = 12 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandAdditionalUnit.CloseSelectedLevels:
                    iReturnVal = 13; // ret = 13 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandAdditionalUnit.F4List:
                    iReturnVal = 15; // ret = 15
                    break;
                case EnuCommandAdditionalUnit.UpperZoomLevel:
                    iReturnVal = 17; // ret = 17 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandAdditionalUnit.LowerZoomLevel:
                    iReturnVal = 18; // ret = 18 ' Block: nur den aktiven Anbau anzeigen
                    break;
                case EnuCommandAdditionalUnit.SystemData:
                    iReturnVal = 20; // ret = 20 ' Block: Systemdaten erfassen
                    break;
                case EnuCommandAdditionalUnit.ConnectionTop:
                    iReturnVal = 21; // ret = 21 ' Block: oberen Anschluss wählen
                    break;
                case EnuCommandAdditionalUnit.ConnectionBottom:
                    iReturnVal = 22; // ret = 22 ' Block: unteren Anschluss wählen
                    break;
                case EnuCommandAdditionalUnit.BoxShutterFragmentation:
                    iReturnVal = 23; // ret = 23 ' Block: Fragmentierung wählen
                    break;
                case EnuCommandAdditionalUnit.ShutterGlides:
                    iReturnVal = 24; // ret = 24 ' Block: Rolladenschienen wählen
                    break;
                case EnuCommandAdditionalUnit.Appliance:
                    iReturnVal = 25; // ret = 25 ' Block: Gerät wählen
                    break;
                case EnuCommandAdditionalUnit.Box:
                    iReturnVal = 26; // ret = 26 ' Block: Kasten wählen
                    break;
                case EnuCommandAdditionalUnit.ShutterBlind:
                    iReturnVal = 27; // ret = 27 ' Block: Rollladenpanzer wählen
                    break;
                case EnuCommandAdditionalUnit.DimensionEntry:
                    iReturnVal = 28; // ret = 28 ' Block: Maßeingaben
                    break;
                case EnuCommandAdditionalUnit.AttachmentAdditionalProfile:
                    iReturnVal = 29; // ret = 29 ' Block: Anschlagaufdopplung wählen
                    break;
                case EnuCommandAdditionalUnit.EditJF:
                    iReturnVal = 30; // ret = 30 ' Block: TabPage-Edit anzeigen
                    break;
                case EnuCommandAdditionalUnit.ShutterInformation:
                    iReturnVal = 31; // ret = 31 ' Block: Detailfenster öffnen
                    break;
                case EnuCommandAdditionalUnit.AccumulateFromShutterSel:
                    iReturnVal = 33; // ret = 33
                    break;
                case EnuCommandAdditionalUnit.DetailSketch:
                    iReturnVal = 35; // ret = 35 ' Block: Detailskizze wählen
                    break;
                case EnuCommandAdditionalUnit.ChangeSketchShutterWidthHeight:
                    iReturnVal = 36; // ret = 36 ' Block: ändere die Skizzengröße mit dem Kasten 
                    break;
                case EnuCommandAdditionalUnit.EvaluateDefault:
                    iReturnVal = 37; // ret = 37 ' Block: Default mit der Istlänge
                    break;
                case EnuCommandAdditionalUnit.FocusChange:
                    iReturnVal = 40; // ret = 40 ' TAB 
                    break;
                default:
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Rolladen_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Trade-type commands become codes for Handel_Auswahl.
        /// </summary>
        private void DoTradeTypeCommand(EnuCommandTradeType command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandTradeType.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandTradeType.CopyLine:
                    iReturnVal = 4; // ret = 4
                    break;
                case EnuCommandTradeType.TakeOverLine:
                    iReturnVal = 5; // ret = 5
                    break;
                case EnuCommandTradeType.DeleteSelection:
                    iReturnVal = 6; // ret = 6
                    break;
                case EnuCommandTradeType.F4List:
                    iReturnVal = 8; // ret = 8
                    break;
                case EnuCommandTradeType.RefreshTypeList:
                    iReturnVal = 10; // ret = 10
                    break;
                case EnuCommandTradeType.FocusChange:
                    iReturnVal = 11; // ret = 11 ' TAB 
                    break;
                default:
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Handel_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Construction-reference commands become codes for Konbez_Auswahl; DoListCommand uses
        /// codes 15 and 16 of the same callback for list up and down.
        /// </summary>
        private void DoConstructionRefCommand(EnuCommandConstructionRef command)
        {
            int iReturnVal = 0;
            switch (command)
            {
                case EnuCommandConstructionRef.DiscardAllModifications:
                    iReturnVal = 2; // ret = 2
                    break;
                case EnuCommandConstructionRef.OpenAllLevels:
                    iReturnVal = 4; // ret = 4 ' Block: Klappen(alle Ebenen)
                    break;
                case EnuCommandConstructionRef.CloseAllLevels:
                    iReturnVal = 5; // ret = 5 ' Block: Schließen(alle Ebenen)
                    break;
                case EnuCommandConstructionRef.OpenSelectedLevels:
                    iReturnVal = 6; // ret = 6 ' Block: Klappen(sichtbare Ebenen)
                    break;
                case EnuCommandConstructionRef.CloseSelectedLevels:
                    iReturnVal = 7; // ret = 7 ' Block: Schließen(sichtbare Ebenen)
                    break;
                case EnuCommandConstructionRef.UpperZoomLevel:
                    iReturnVal = 9; // ret = 9 ' Block: gesamten Rahmen anzeigen
                    break;
                case EnuCommandConstructionRef.LowerZoomLevel:
                    iReturnVal = 10; // ret = 10 ' Block: nur die aktiven Elemente anzeigen
                    break;                              
                case EnuCommandConstructionRef.Mark:
                    iReturnVal = 12; // ret = 12 ' Block: Markieren
                    break;
                case EnuCommandConstructionRef.Default:
                    iReturnVal = 13; // ret = 13 ' Block: Default
                    break;
                case EnuCommandConstructionRef.FocusChange:
                    iReturnVal = 14; // ret = 14 ' TAB 
                    break;
                default:
                    break;
            }
            try{
                if (iReturnVal != 0)
                    GuiCallbacks.Konbez_Auswahl(iReturnVal);
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Handles option commands: some set a user setting directly, others forward a code to
        /// Menu_Optionen. Either way the position is saved afterwards, and an exception outside
        /// that save ends the program.
        /// </summary>
        private void DoOptionsCommand(EnuCommandOptions command)
        {
            int iReturnVal = 0;
            // Applied after each unit change: sets the check marks of options items 28 and 29 to
            // the inch/foot state, swaps the allowed input characters in slots 2, 10, 13 and 16,
            // notifies the callback layer, and sets the canvas output unit and repaints when a
            // canvas exists.
            DelegateMasseinheitChanged DoMasseinheitChanged = delegate (Canvas canvas)
            {
                if (Publicg.gtBenutzer.bMassAnzeigeInInch && Publicg.gtBenutzer.bInchWithFoot)
                {
                    MainWindowProxy.Instance.Options.SubItems[28].Checked = false;
                    MainWindowProxy.Instance.Options.SubItems[29].Checked = true;
                }
                else if (Publicg.gtBenutzer.bMassAnzeigeInInch && !Publicg.gtBenutzer.bInchWithFoot)
                {
                    MainWindowProxy.Instance.Options.SubItems[28].Checked = true;
                    MainWindowProxy.Instance.Options.SubItems[29].Checked = false;
                }
                else
                {
                    MainWindowProxy.Instance.Options.SubItems[28].Checked = false;
                    MainWindowProxy.Instance.Options.SubItems[29].Checked = false;
                }
                // Inch input additionally allows the characters ' / m and a space, so values with
                // feet and fractions can be typed.
                if (Publicg.gtBenutzer.bMassAnzeigeInInch)
                {
                    Public60.gsEingabeMenge[2] = "0123456789'.,/m ";
                    Public60.gsEingabeMenge[10] = "0123456789'.,/m- ";
                    Public60.gsEingabeMenge[13] = "0123456789'.,/m ";
                    Public60.gsEingabeMenge[16] = "0123456789'.,/m ";
                }
                else
                {
                    Public60.gsEingabeMenge[2] = "0123456789.,";
                    Public60.gsEingabeMenge[10] = "0123456789.,-";
                    Public60.gsEingabeMenge[13] = "0123456789.,/";
                    Public60.gsEingabeMenge[16] = "0123456789";
                }

                GuiCallbacks.Masseinheit_Changed();
                if (canvas != null)
                {
                    canvas.SetOutputUnitInch(Publicg.gtBenutzer.bMassAnzeigeInInch, Publicg.gtBenutzer.bInchWithFoot);
                    RefreshMassbild();
                }
            };
            try
            {
                switch (command)
                {
                    case EnuCommandOptions.ColorAdjustment:
                        iReturnVal = 1; // ret = 1 'Farbeinstellungen
                        break;
                    case EnuCommandOptions.AdditionalInfoForGraphic:
                        iReturnVal = 3; // ret = 3 'Zusatzinfo für Grafik
                        break;
                    case EnuCommandOptions.ColoredProfiles:
                        iReturnVal = 4; // ret = 4 'Farbige Profile
                        break;
                    case EnuCommandOptions.ProfileColorFromMasterData:
                        iReturnVal = 5; // ret = 5 'Profilfarben aus Stammdaten
                        break;
                    case EnuCommandOptions.DezimalPlaceInMeasure_0:
                        OptionNachkommastellen(0); // Nachkomma_0
                        break;
                    case EnuCommandOptions.DezimalPlaceInMeasure_1:
                        OptionNachkommastellen(1); // Nachkomma_1
                        break;
                    case EnuCommandOptions.DezimalPlaceInMeasure_2:
                        OptionNachkommastellen(2); // Nachkomma_2
                        break;
                    case EnuCommandOptions.MeasureFontFormat:
                        iReturnVal = 0; // Schriftart der Bemaßung
                        // Font dialog: accepted styles are copied back into the global text styles
                        // and the drawing is repainted; no callback code is sent.
                        var canvas = Instance != null ? Instance.canvas() : null;
                        if (canvas != null)
                        {
                            if (canvas.ShowTextstylesDialog())
                            {
                                DesignPanel.CanvasTakeTextstylesFromK3Tec(canvas);
                                RefreshMassbild();
                            }
                        }
                        break;
                    case EnuCommandOptions.SmallDimensionFont:
                        iReturnVal = 9; // ret = 9 'kleine Schrift bei Bemaßung
                        break;
                    // Click-distance sizes go through OptionKIPSize, which saves, notifies and
                    // repaints on its own.
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_2Pixel:
                        OptionKIPSize(2); // KIPSize_2
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_3Pixel:
                        OptionKIPSize(3); // KIPSize_3
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_4Pixel:
                        OptionKIPSize(4); // KIPSize_4
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_5Pixel:
                        OptionKIPSize(5); // KIPSize_5
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_6Pixel:
                        OptionKIPSize(6); // KIPSize_6
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_7Pixel:
                        OptionKIPSize(7); // KIPSize_7
                        break;
                    case EnuCommandOptions.SizeOfTelbetraClickOnPoint_8Pixel:
                        OptionKIPSize(8); // KIPSize_8
                        break;
                    // The three display-status choices set iAnzeigeStatus to 0, 1 or 2 and notify
                    // the callback layer.
                    case EnuCommandOptions.DSM_OnlyInAbandonTheItem:
                        Publicg.gtBenutzer.iAnzeigeStatus = 0;
                        GuiCallbacks.Optionen_AnzeigeStatus();
                        break;
                    case EnuCommandOptions.DSM_AbandonedTheInputArea:
                        Publicg.gtBenutzer.iAnzeigeStatus = 1;
                        GuiCallbacks.Optionen_AnzeigeStatus();
                        break;
                    case EnuCommandOptions.DSM_Immediatly:
                        Publicg.gtBenutzer.iAnzeigeStatus = 2;
                        GuiCallbacks.Optionen_AnzeigeStatus();
                        break;
                    case EnuCommandOptions.HotkeysNumberingInLayout:
                        iReturnVal = 14; // ret = 14 'HotKeys nach Nummern sortiert
                        break;
                    case EnuCommandOptions.StatusFittingsWhenReady:
                        iReturnVal = 15; // ret = 15 'BeschlagStatus setzen bei Standard
                        break;
                    case EnuCommandOptions.StatusWithChangeOfRebate:
                        iReturnVal = 16; // ret = 16 ' FalzUmkehrung setzen bei Standard
                        break;
                    case EnuCommandOptions.DisplayWithoutCorrectMeasures:
                        iReturnVal = 18; // ret = 18 'Darstellung ohne korrekte Maßabhängigkeiten
                        break;
                    case EnuCommandOptions.StandardViewAluminiumIsOutside:
                        iReturnVal = 20; // ret = 20
                        break;
                    case EnuCommandOptions.StandardViewTimberIsOutside:
                        iReturnVal = 21; // ret = 21
                        break;
                    case EnuCommandOptions.StandardViewPVCIsOutside:
                        iReturnVal = 22; // ret = 22
                        break;
                    case EnuCommandOptions.StandardViewTimberAluIsOutside:
                        iReturnVal = 23; // ret = 23
                        break;
                    case EnuCommandOptions.StandardViewAluminiumPlusIsOutside:
                        iReturnVal = 24; // ret = 24
                        break;
                    case EnuCommandOptions.RecordedFromTheOutsideView:
                        iReturnVal = 25; // ret = 25
                        break;
                    case EnuCommandOptions.PrintTextsInChooseLists:
                        iReturnVal = 27; // ret = 27 'Auflistung/Drucken
                        break;

                    // Cycles metric → inch → metric; from foot-inch it goes to inch.
                    case EnuCommandOptions.DimensionViewInInch:
                        {
                            iReturnVal = 0;
                            if (!Publicg.gtBenutzer.bMassAnzeigeInInch && !Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = true; Publicg.gtBenutzer.bInchWithFoot = false; }
                            else if (Publicg.gtBenutzer.bMassAnzeigeInInch && !Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = false; Publicg.gtBenutzer.bInchWithFoot = false; }
                            else if (Publicg.gtBenutzer.bMassAnzeigeInInch && Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = true; Publicg.gtBenutzer.bInchWithFoot = false; }
                            DoMasseinheitChanged.Invoke(this.canvas());
                            break;
                        }
                    // Cycles metric → foot-inch → metric; from inch it goes to foot-inch.
                    case EnuCommandOptions.DimensionViewInFootInch:
                        {
                            iReturnVal = 0;
                            if (!Publicg.gtBenutzer.bMassAnzeigeInInch && !Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = true; Publicg.gtBenutzer.bInchWithFoot = true; }
                            else if (Publicg.gtBenutzer.bMassAnzeigeInInch && !Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = true; Publicg.gtBenutzer.bInchWithFoot = true; }
                            else if (Publicg.gtBenutzer.bMassAnzeigeInInch && Publicg.gtBenutzer.bInchWithFoot)
                            { Publicg.gtBenutzer.bMassAnzeigeInInch = false; Publicg.gtBenutzer.bInchWithFoot = false; }
                            DoMasseinheitChanged.Invoke(this.canvas());
                            break;
                        }
                    case EnuCommandOptions.OnlyActiveCommandsVisible:
                        //Der Benutzer möchte nur die verfügbaren aktiven Ribbon Kommandos sehen oder alle Komandos sichtbar haben
                        iReturnVal = 0;
                        // Toggles the setting, mirrors it in options item 30, and reapplies ribbon
                        // visibility at once.
                        Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar = !Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar;
                        MainWindowProxy.Instance.Options.SubItems[30].Checked = Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar;
                        DoRibbonCommandVisibility(false);
                        break;
                    // Each CAD toolbar setting toggles a user flag, mirrors it in options items 32
                    // to 34, and shows or hides that side on the current canvas when one exists.
                    case EnuCommandOptions.CADTopToolbarVisible:
                        iReturnVal = 0;
                        Publicg.gtBenutzer.bCADToolbarSichtbarOben = !Publicg.gtBenutzer.bCADToolbarSichtbarOben;
                        MainWindowProxy.Instance.Options.SubItems[32].Checked = Publicg.gtBenutzer.bCADToolbarSichtbarOben;
                        if (this.canvas() != null)
                            this.canvas().SetCADComponentVisibility(Canvas.EnuCadComponent.Top, Publicg.gtBenutzer.bCADToolbarSichtbarOben);
                        break;
                    case EnuCommandOptions.CADLeftToolbarVisible:
                        iReturnVal = 0;
                        Publicg.gtBenutzer.bCADToolbarSichtbarLinks = !Publicg.gtBenutzer.bCADToolbarSichtbarLinks;
                        MainWindowProxy.Instance.Options.SubItems[33].Checked = Publicg.gtBenutzer.bCADToolbarSichtbarLinks;
                        if (this.canvas() != null)
                            this.canvas().SetCADComponentVisibility(Canvas.EnuCadComponent.Left, Publicg.gtBenutzer.bCADToolbarSichtbarLinks);
                        break;
                    case EnuCommandOptions.CADBottomToolbarVisible:
                        iReturnVal = 0;
                        Publicg.gtBenutzer.bCADToolbarSichtbarUnten = !Publicg.gtBenutzer.bCADToolbarSichtbarUnten;
                        MainWindowProxy.Instance.Options.SubItems[34].Checked = Publicg.gtBenutzer.bCADToolbarSichtbarUnten;
                        if (this.canvas() != null)
                            this.canvas().SetCADComponentVisibility(Canvas.EnuCadComponent.Bottom, Publicg.gtBenutzer.bCADToolbarSichtbarUnten);
                        break;
                    // These two toggles only change the user flag and options items 35 and 36;
                    // nothing is redrawn.
                    case EnuCommandOptions.CADSketchIntegrated:
                        iReturnVal = 0;
                        Publicg.gtBenutzer.bCADAuswertungIntegriert = !Publicg.gtBenutzer.bCADAuswertungIntegriert;
                        MainWindowProxy.Instance.Options.SubItems[35].Checked = Publicg.gtBenutzer.bCADAuswertungIntegriert;
                        break;
                    case EnuCommandOptions.CADClickFocus2Input:
                        iReturnVal = 0;
                        Publicg.gtBenutzer.bCADClickFocusInsEingabefeld = !Publicg.gtBenutzer.bCADClickFocusInsEingabefeld;
                        MainWindowProxy.Instance.Options.SubItems[36].Checked = Publicg.gtBenutzer.bCADClickFocusInsEingabefeld;
                        break;
                    // Reapplies the theme background colour to dockable panels 0 to 10.
                    case EnuCommandOptions.CustomiveView:
                        iReturnVal = 0;
                        for (int i = 0; i < 11; i++)
                            rahMain(i).SetPanelBackColorFromTheme(); 
                        break;
                }
                // A nonzero code is forwarded; the position is then saved in every case, with
                // errors from the save ignored.
                if (iReturnVal != 0)
                    GuiCallbacks.Menu_Optionen(iReturnVal);

                try{
                    GuiCallbacks.PositionSpeichern(true);
                }
                catch{
                }
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }       

        /// <summary>
        /// Status-bar clicks call their callbacks directly; constructive-safety and notes displays
        /// open only when errors or notes exist. Callback errors end the program.
        /// </summary>
        private void DoStatusBarCommand(EnuCommandStatusBar command)
        {
            try
            {
                switch (command)
                {
                    case EnuCommandStatusBar.ShortCutHelpWindow:
                        GuiCallbacks.Optionen_KurzHilfe();
                        break;
                    case EnuCommandStatusBar.CadAdditionalHelp:
                        GuiCallbacks.Optionen_KurzText();
                        break;
                    case EnuCommandStatusBar.ShowConstructionSafety:
                        if (Publicg.gtSpezDat.bErfErrVorhanden)
                        {
                            bool _b_not_used = false;
                            GuiCallbacks.KS_Anzeige(false, ref _b_not_used);
                        }
                        break;
                    case EnuCommandStatusBar.ShowNotes:
                        if (Public50.xiAnzHinw > 0)
                        {
                            bool _b_not_used = false;
                            GuiCallbacks.Hinweis_Anzeige(false, ref _b_not_used);
                        }
                        break;
                    case EnuCommandStatusBar.ShowContextHelp:
                        GuiCallbacks.OnlineHilfe(2); // Hilf.um_eStart_TAB
                        break;
                    case EnuCommandStatusBar.ShowMasterDataMessages:
                        GuiCallbacks.DATEI_Anzeige(0); // Hilf.um_eStart_DATEI
                        break;
                    case EnuCommandStatusBar.ShowStateMessages:
                        GuiCallbacks.Statusknopf_Klick();
                        break;
                    default:
                        break;
                }
            }
            catch {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        
        /// <summary>
        /// Help commands pick the help entry point 1, 2 or 3, or the shortcut help window.
        /// </summary>
        private void DoHelpCommand(EnuCommandHelp command)
        {
            try
            {
                switch (command)
                {
                    case EnuCommandHelp.ShortCutHelpWindow:
                        GuiCallbacks.Optionen_KurzHilfe();
                        break;
                    case EnuCommandHelp.Overview:
                        GuiCallbacks.OnlineHilfe(1); // Hilf.um_eStart_ALLGEMEIN_HILFE   
                        break;
                    case EnuCommandHelp.ShowContextHelp:
                        GuiCallbacks.OnlineHilfe(2); // Hilf.um_eStart_TAB
                        break;
                    case EnuCommandHelp.WindowsHelp:
                        GuiCallbacks.OnlineHilfe(3); // Hilf.um_eStart_Windows_HILFE
                        break;
                    default:
                        break;
                }
            }
            catch{
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Accept and Cancel go to whichever of modules 80 and 81 is initialized, 80 first, with
        /// different toolbar click codes. Up and Down always go to the construction-reference
        /// callback. The result tells HandleKeyDownReturnAndEscape whether the key was consumed;
        /// with neither module initialized, Accept and Cancel return false.
        /// </summary>
        private bool DoListCommand(EnuCommandList command)
        {
            bool handled = false;
            try
            {
                switch (command)
                {
                    case EnuCommandList.Accept:
                        if (Callbacks.Modul_Initialisiert(80)) // Index 80 = Paket
                        {
                            GuiCallbacks.F1IM_Toolbar_CLICK(7);
                            handled = true;
                        } else if (Callbacks.Modul_Initialisiert(81)) // Index 81 = Listenverarbeitung
                        {
                            GuiCallbacks.F1LV_Toolbar_CLICK(9);
                            handled = true;
                        }
                        break;
                    case EnuCommandList.Cancel:
                        if (Callbacks.Modul_Initialisiert(80))
                        {
                            GuiCallbacks.F1IM_Toolbar_CLICK(6);
                            handled = true;
                        }
                        else if (Callbacks.Modul_Initialisiert(81))
                        {
                            GuiCallbacks.F1LV_Toolbar_CLICK(8);
                            handled = true;
                        }
                        break;
                    case EnuCommandList.Up:
                        GuiCallbacks.Konbez_Auswahl(15);
                        handled = true;
                        break;
                    case EnuCommandList.Down:
                        GuiCallbacks.Konbez_Auswahl(16);
                        handled = true;
                        break;
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
            return handled;
        }

        /// <summary>
        /// Switches the "only enabled commands visible" mode off around the update and restores the
        /// user setting afterwards. Needs mainpanelactions to be set.
        /// </summary>
        public void SetListUpCommandEnabled(bool pbEnabled)
        {
            var le = new CmdUiElement((int)EnuCommandList.Up);
            le.Enabled = pbEnabled;
            mainpanelactions.SetRibbonOnlyActiveCommandsVisible(false);
            DoUpdateCommand(le);
            mainpanelactions.SetRibbonOnlyActiveCommandsVisible(Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar);
        }

        /// <summary>
        /// Same pattern as SetListUpCommandEnabled for the Down command.
        /// </summary>
        public void SetListDownCommandEnabled(bool pbEnabled)
        {
            var le = new CmdUiElement((int)EnuCommandList.Down);
            le.Enabled = pbEnabled;
            mainpanelactions.SetRibbonOnlyActiveCommandsVisible(false);
            DoUpdateCommand(le);
            mainpanelactions.SetRibbonOnlyActiveCommandsVisible(Publicg.gtBenutzer.bRibbonNurEnabledCommandsSichtbar);
        }

        //END ACTION PERFORMING FUNCTIONS

        #endregion
        /// <summary>
        /// Shows the main panel as a modal dialog.
        /// </summary>
        public void DoShowAsModalDialog()
        {
            //Cleaning set to default switch for Tab (fixes a crash when programm shows Entwurf and one enters 
            // SAVE from the optima menu, and then clicking on the "modal" Windows 3D Designer menu);
            if (DontDestroyMainPanelOnClose())
            {
                // Makes the next ChangeTabPage do its full setup even for the tab that is already
                // selected.
                m_bFirstTabChange = true;
            }
            // Nothing happens without a subscriber. After the handler returns, a panel that is
            // kept alive has all thirteen canvases cleared so it starts empty next time; an
            // exception stops the clearing at that page.
            if (ShowAsModalDialog != null) 
            {
                ShowAsModalDialog(this, new EventArgs());
                if (DontDestroyMainPanelOnClose() && MainWindowProxy.HasInstance)
                {
                    try
                    {
                        MainWindowProxy.Instance.TabControl.TabPages[0].Data.GetCanvas().ClearDrawingArea(true); // Übersicht
                        MainWindowProxy.Instance.TabControl.TabPages[1].Data.GetCanvas().ClearDrawingArea(true); // Entwurf
                        MainWindowProxy.Instance.TabControl.TabPages[2].Data.GetCanvas().ClearDrawingArea(true); // Bemaßung
                        MainWindowProxy.Instance.TabControl.TabPages[3].Data.GetCanvas().ClearDrawingArea(true); // Beschlag
                        MainWindowProxy.Instance.TabControl.TabPages[4].Data.GetCanvas().ClearDrawingArea(true); // Flügel
                        MainWindowProxy.Instance.TabControl.TabPages[5].Data.GetCanvas().ClearDrawingArea(true); // Rahmen
                        MainWindowProxy.Instance.TabControl.TabPages[6].Data.GetCanvas().ClearDrawingArea(true); // Sprossen
                        MainWindowProxy.Instance.TabControl.TabPages[7].Data.GetCanvas().ClearDrawingArea(true); // Füllungen
                        MainWindowProxy.Instance.TabControl.TabPages[8].Data.GetCanvas().ClearDrawingArea(true); // Anbauten
                        MainWindowProxy.Instance.TabControl.TabPages[9].Data.GetCanvas().ClearDrawingArea(true); // Handelstyp
                        MainWindowProxy.Instance.TabControl.TabPages[10].Data.GetCanvas().ClearDrawingArea(true); // Konstruktionsbezug
                        MainWindowProxy.Instance.TabControl.TabPages[11].Data.GetCanvas().ClearDrawingArea(true); // CAD               
                        MainWindowProxy.Instance.TabControl.TabPages[12].Data.GetCanvas().ClearDrawingArea(true); // K3Tec3D
                    }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Registers the host's command-update and status-bar callbacks with the 3D interface and
        /// hands the interface's language-text callback to the host. A null argument throws.
        /// </summary>
        public void SetMainPanelActionsInterface(IMainPanelActions interface_)
        {
            mainpanelactions = interface_;
            Telbetra.Telbetra3d.Interface.CommandUpdateCallbackSetter.Set(mainpanelactions.GetCommandUpdateCallback(), mainpanelactions.GetCommandUpdateOptionalPtr());
            Telbetra.Telbetra3d.Interface.StatusBarTextCallbackSetter.Set(mainpanelactions.GetStatusBarUpdateCallback(), mainpanelactions.GetStatusBarUpdateOptionalPtr());
            mainpanelactions.SetSprachtextCallback(Telbetra.Telbetra3d.Interface.SprachtextCallbackGetter.GetCB());
        }

		public void OnShowMainPanel()
		{
            // Calls the analysis form's AutoCloseS routine when the panel is shown.
            frmAnalysis.AutoCloseS();
        }

		public IMainPanelActions? GetMainPanelActionsInterface()
        {
            return mainpanelactions;
        }

        public K3Tec2KUI GetK3Tec2Kui()
        {
            return m_k3tec2kui;
        }

        /// <summary>
        /// Each raiser below builds its event arguments only when a handler is attached.
        /// </summary>
        public void DoUpdateCommand(CmdUiElement elem) {
            if (this.UpdateCommand != null)
                this.UpdateCommand(this, new UpdateCommandEventArgs(elem));
        }

        public void DoAddComboBoxText(int cmdID, string text)
        {
            if (this.AddText != null)
                this.AddText(this, new AddTextEventArgs(cmdID, text));
        }

        public void DoRemoveComboBoxText(int cmdID, string text, int idx)
        {
            if (this.RemoveText != null)
                this.RemoveText(this, new RemoveTextEventArgs(cmdID, text, idx));
        }

        public void DoSetComboBoxSelected(int cmdID, int idx)
        {
            if (this.SetCurSel != null)
                this.SetCurSel(this, new SetSelectedEventArgs(cmdID, idx));
        }

        
        
        /// <summary>
        /// Maps index 0 to 13 to the category enum; 13 is the CAD ribbon, which has no tab page.
        /// Any other value gives None.
        /// </summary>
        public EnuCommandCategory GetCommandCategoryFromIndex(int index) {
            EnuCommandCategory cat = EnuCommandCategory.None;
            switch (index) {
                case 0:
                    cat = EnuCommandCategory.Overview;
                    break;
                case 1:
                    cat = EnuCommandCategory.Design;
                    break;
                case 2:
                    cat = EnuCommandCategory.Measurement;
                    break;
                case 3:
                    cat = EnuCommandCategory.Fitting;
                    break;
                case 4:
                    cat = EnuCommandCategory.Sash;
                    break;
                case 5:
                    cat = EnuCommandCategory.Frame;
                    break;
                case 6:
                    cat = EnuCommandCategory.SashBar;
                    break;
                case 7:
                    cat = EnuCommandCategory.Panel;
                    break;
                case 8:
                    cat = EnuCommandCategory.AdditionalUnit;
                    break;
                case 9:
                    cat = EnuCommandCategory.TradeType;
                    break;
                case 10:
                    cat = EnuCommandCategory.ConstructionReference;
                    break;
                case 11:
                    cat = EnuCommandCategory.CADEditing;
                    break;
                case 12:
                    cat = EnuCommandCategory.K3Tec3D;
                    break;
                case 13:
                    cat = EnuCommandCategory.CADRibbon;
                    break;
            }
            return cat;
        }

        /// <summary>
        /// Last category sent to the host; it is updated only when SelectCategory has a subscriber.
        /// </summary>
        private static EnuCommandCategory s_SelectedCategory = EnuCommandCategory.None;

        public static EnuCommandCategory GetLastSelectedCategory()
        {
            return s_SelectedCategory;
        }

        /// <summary>
        /// Index to category, raise, then record; without subscribers nothing changes.
        /// </summary>
        public void DoSelectCategory(int index) {
            if (this.SelectCategory != null) {
                EnuCommandCategory cat = this.GetCommandCategoryFromIndex(index);
                this.SelectCategory(this, new SelectCategoryEventArgs(cat));
                s_SelectedCategory = cat;
            }
        }

        /// <summary>
        /// The CAD ribbon is enabled or disabled only when s_bWithCADRibbon is set. Every other
        /// index, including ones that map to None, is passed through unchanged.
        /// </summary>
        public void DoEnableCategory(int index, bool enable)
        {
            if (this.EnableCategory != null) {
                EnuCommandCategory cat = this.GetCommandCategoryFromIndex(index);
                switch (cat) {
                    case EnuCommandCategory.CADRibbon:
                        if (DesignPanel.s_bWithCADRibbon)
                            this.EnableCategory(this, new EnableCategoryEventArgs(EnuCommandCategory.CADRibbon, enable));
                        break;
                    case EnuCommandCategory.K3Tec3D:
                        this.EnableCategory(this, new EnableCategoryEventArgs(EnuCommandCategory.K3Tec3D, enable));
                        break;
                    case EnuCommandCategory.CADEditing:
                        this.EnableCategory(this, new EnableCategoryEventArgs(EnuCommandCategory.CADEditing, enable));
                        break;
                    default:
                        this.EnableCategory(this, new EnableCategoryEventArgs(cat, enable));
                        break;
                }
            }
        }


        public virtual void DoSetCategoryName(int index, String name) {
             if (this.SetCategoryName != null) {
                EnuCommandCategory cat = this.GetCommandCategoryFromIndex(index);
                SetCategoryName(this, new SetCategoryNameEventArgs(cat, name));
            }
        }


        public virtual void OnQATChanged() {
            if (QATChanged != null)
                QATChanged(this, new EventArgs());            
        }

        #region Status bar functions
        /// <summary>
        /// The host is only told that some child got focus; the control argument is not forwarded.
        /// </summary>
        public void ChildGotFocus(Control? control)  
        {
            if (mainpanelactions != null)
                mainpanelactions.DesignPanelChildGotFocus();
        }

        public void DoUpdateStatusBarText(string text) {
            if (this.UpdateStatusBarText != null)
                this.UpdateStatusBarText(this, new UpdateStatusBarTextEventArgs(text));
        }

        private void OnUpdateStatusBarImage(Enu_Statuszeile statusBarEntry, Enu_ImageNrProg imageNr) {
            if (this.UpdateStatusBarImage != null)
                this.UpdateStatusBarImage(this, new UpdateStatusBarImageEventArgs(statusBarEntry, imageNr));
        }

        public void DoUpdateStatusBarBildschirmNr(string bildschirmNr) {
            if (this.UpdateStatusBarBildschirmNr != null)
                this.UpdateStatusBarBildschirmNr(this, new UpdateStatusBarBildschirmNrEventArgs(bildschirmNr));
        }

        private void OnUpdateStatusBarTooltip(Enu_Statuszeile statuszeileEntry, string tooltipText)
        {
            if (this.UpdateStatusBarTooltip != null)
                this.UpdateStatusBarTooltip(this, new UpdateStatusBarTooltipEventArgs(statuszeileEntry, tooltipText));
        }
        #endregion

        #region Tab functions

        /// <summary>
        /// True until the first full tab change and set again by DoShowAsModalDialog, so the next
        /// change runs fully even for the same index.
        /// </summary>
        bool m_bFirstTabChange = true;

        /// <summary>
        /// Switches the visible tab page, but only on the first change or when the index differs.
        /// Steps in order: dockable pane, optional 3D evaluation, focus handling when leaving
        /// dimensioning, page swap, command enabling, CAD ribbon, tab selection and entry,
        /// disabling the old tab's commands, accelerators. Exceptions are swallowed and then
        /// m_bFirstTabChange keeps its value.
        /// </summary>
        void ChangeTabPage(TabPageData page) {
            try {
                var lastTabIndex = MainWindowProxy.Instance.TabControl.SelectedIndex;
                var newTabIndex = page.Index;
                // Reads bit value 8 of merkmal11, the bit that SetAuftragsmerkmalNeedQUSUpdate
                // sets.
                bool bAuswertungBereitsDa = (((erfz25.Asc_C(Public50.CSaftmerk.merkmal11) & 8/* 0x0008 Bit 3 '*** Änderung: Bit 3*/) == 8) ? 1 : 0) != 0;
                if (m_bFirstTabChange || lastTabIndex != newTabIndex) {
                    // Dockable Pane anzeigen oder Ausblenden      
                    if (newTabIndex == 11 || newTabIndex == 12) // CAD    
                        mainpanelactions.ShowDockablePane(false);
                    else
                        mainpanelactions.ShowDockablePane(true);

                    // Entering the 3D tab re-runs the CAD evaluation (CadAnalysis) when there is
                    // no 3D construction yet or when the flags ask for it. The guard flag stops
                    // that evaluation's own category switch from re-entering this block.
                    if (newTabIndex == 12 && !m_bInChangeTabPageTo3DAuswertung) // K3Tec3D
                    {
						if (!page.GetCanvas().Has3dConstruction() || bAuswertungBereitsDa || !Publicg.gtSchalter.b3DAuswertungBereitsDa) // Bei "Änderung" erneutes Auswerten aller CAD-TabPages
						{
							// While the guard is set, the CadAnalysis command and the re-selection
							// of category 12 cannot start this block again. The switches around it
							// make the evaluation update existing CAD pages and record that a 3D
							// evaluation now exists.
							m_bInChangeTabPageTo3DAuswertung = true;
							Publicg.gtSchalter.bCADAuswertungUpdateExisting = true;
							Publicg.gtSchalter.bAuswertungBereitsDa = false;
							Instance.DoCommand((int)EnuCommandOverview.CadAnalysis, EnuCommandOverview.CadAnalysis.ToString(), false, false);
							DoSelectCategory(12); // K3Tec3D
							Publicg.gtSchalter.bCADAuswertungUpdateExisting = false;
							Publicg.gtSchalter.b3DAuswertungBereitsDa = true;
							m_bInChangeTabPageTo3DAuswertung = false;
						}
                    }              

                    if (lastTabIndex == 2) {
                        // If we are deactivating the dimensioning tab, the focus moves on to the next control
                        var wnd = Telbetra.Framework.UI.Focus.GetFocusControl();
                        if (wnd != null && wnd.Parent != null && wnd.Parent.SelectNextControl(wnd, true, true, true, true)) {
                            wnd.Focus();
                            // after selecting the next window, we have to determine if the next window is a window in the dimensioning 
                            // tab... if not, we have to change the tab page again
                            if (!MainWindowProxy.Instance.TabControl.TabPages[newTabIndex].IsSelectable) {
                                // Returns before the page swap and before m_bFirstTabChange is
                                // cleared.
                                this.DoSelectCategory(2); // Bemaßung
                                return;
                            }
                        }
                    }

                    // Only one page is a child of the panel at a time.
                    if (m_SelectedPage != null)
                        this.Controls.Remove(m_SelectedPage);

                    m_SelectedPage = page;
                    this.Controls.Add(page);
                    // The new tab's commands are enabled before the old tab's are disabled; on a
                    // first change to the same index nothing is disabled.
                    this.EnableDisableCommands(newTabIndex, true);

					Canvas? canvas = MainWindowProxy.Instance.TabControl.TabPages[newTabIndex].Data.GetCanvas();
					if (canvas != null)
					{
						// The CAD ribbon category follows whether the new tab's canvas is a K3Tec
						// canvas.
						DoEnableCategory(13, canvas.IsK3Tec()); // CAD-Ribbon
					}

					Instance.LastFocusControl = null;

                    // Setting the index and then calling DoEnter runs the tab's own entry logic.
                    MainWindowProxy.Instance.TabControl.SelectedIndex = page.Index;
                    MainWindowProxy.Instance.TabControl.SelectedTab.DoEnter();

                    if (lastTabIndex != newTabIndex) {
                        this.EnableDisableCommands(lastTabIndex, false);
                        if (newTabIndex == 0) // Übersicht
                        {
                            // On the overview, clipping and full screen stay hidden and the
                            // outside-view commands are re-decided.
                            this.SetCommandVisible((int)EnuCommandOverview.DefineClipping, false);
                            this.SetCommandVisible((int)EnuCommandOverview.FullScreen, false);
                            this.SetConstrViewInsideOutsideCommands();
                        }
                    }
                    if (mainpanelactions != null)
                        mainpanelactions.ProvideCurrentAcceleratorKeys();
                }
                m_bFirstTabChange = false; 
            }
            catch
            {
            }
        }

        #endregion

        // Uses the selected tab to get the canvas
        public Canvas? canvas() {
            // On the CAD tab (11) the canvas is read from page 11 directly, otherwise from the
            // selected tab. Needs the main window.
            Canvas? canvas = null;
            if (MainWindowProxy.Instance.TabControl.SelectedIndex != 11) // CAD
                canvas = MainWindowProxy.Instance.TabControl.SelectedTab.Data.GetCanvas();
            else // Für CAD
                canvas = MainWindowProxy.Instance.TabControl.TabPages[11].Data.GetCanvas();
            return canvas;
        }

		/// <summary>
		/// False when there is no panel, no canvas, or a canvas that is not a K3Tec canvas.
		/// </summary>
		public static bool IsCanvasK3Tec()
		{
			Canvas? canvas = null;
			if (Instance != null)
			{
				canvas = Instance.canvas();
				if (canvas != null && canvas.IsK3Tec())
				{
					return true;
				}
			}
			return false;
		}

        #region helper methods

		/// <summary>
		/// On the CAD tab the overview canvas's drawing area is returned instead of the CAD one.
		/// </summary>
		public PictureBox? picMassbild()
		{
			Canvas? canvas = null;
			if (MainWindowProxy.Instance.TabControl.SelectedIndex != 11) // CAD
				canvas = MainWindowProxy.Instance.TabControl.SelectedTab.Data.GetCanvas();
			else
				canvas = MainWindowProxy.Instance.TabControl.TabPages[0].Data.GetCanvas(); // Übersicht
			return canvas.DrawingArea;
		}

		/// <summary>
		/// A picture box set by pushMassbild wins; otherwise the current canvas's K3Tec area or its
		/// classic drawing area. Returns null on any error.
		/// </summary>
		public System.Windows.Forms.Control? picMassbildPBoxOrK3Tec()
		{
			try
			{
				if (m_pushedMassbild != null) return m_pushedMassbild;
				var canvas = this.canvas();
				if (canvas != null)
				{
					return (canvas.IsK3Tec()) ? (Control)canvas.DrawingAreaK3Tec : (Control)canvas.DrawingArea;
				}
			}
			catch (System.Exception) { }
			return null;
		}

		/// <summary>
		/// Nesting depth of pushMassbild/popMassbild calls.
		/// </summary>
		private int m_iMassbildStack = 0;
		private System.Windows.Forms.Control? m_lastMassbildOrK3Tec = null;
		/// <summary>
		/// Values saved by the outermost push and restored by the matching pop.
		/// </summary>
		private bool m_bLastK3TecDarstellung = false;
		private PictureBox? m_lastMassbild = null;
		private PictureBox? m_pushedMassbild = null;

		/// <summary>
		/// Redirects drawing to the given picture box. Only the outermost push (depth 1) saves the
		/// globals and switches them, also turning K3Tec rendering off; nested pushes only count.
		/// For push, push, pop, pop the first push saves and the last pop restores.
		/// </summary>
		public void pushMassbild(PictureBox currentMassbild)
		{
			try
			{
				m_iMassbildStack++;
				if (m_iMassbildStack != 1) return;
				// Sichern der Instanzen, mit denen später neu gezeichnet werden soll
				m_lastMassbild = Public60.gpicMassbild;
				m_lastMassbildOrK3Tec = Public60.gpicMassbildPBoxOrK3Tec;
                m_bLastK3TecDarstellung = Publicg.gtDarstPar.bK3TecDarstellung;
				Public60.gpicMassbild = currentMassbild;
				m_pushedMassbild = currentMassbild;
				Public60.gpicMassbildPBoxOrK3Tec = currentMassbild;
                Publicg.gtDarstPar.bK3TecDarstellung = false;
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Restores the saved globals once the depth is back at 0, then clears the saved
		/// references.
		/// </summary>
		public void popMassbild()
		{
			try
			{
				m_iMassbildStack--;
				if (m_iMassbildStack != 0) return;
				Public60.gpicMassbild = m_lastMassbild;
				Public60.gpicMassbildPBoxOrK3Tec = m_lastMassbildOrK3Tec;
                Publicg.gtDarstPar.bK3TecDarstellung = m_bLastK3TecDarstellung;
                m_lastMassbild = null;
				m_lastMassbildOrK3Tec = null;
				m_pushedMassbild = null;
			}
			catch(System.Exception) { }
		}

		/// <summary>
		/// Repaints only a canvas that is ready to draw; K3Tec canvases go through Grafik_Paint,
		/// classic ones refresh their drawing area.
		/// </summary>
		public void RefreshMassbild()
		{
			try
			{
				var canvas = this.canvas();
				if (canvas != null && canvas.IsReadyToDraw())
				{
					if (canvas.IsK3Tec())
						GuiCallbacks.Grafik_Paint();
					else
						canvas.DrawingArea.Refresh();
				}
			}
			catch (System.Exception) { }
		}

		/// <summary>
		/// Cursor captured when drag-drop starts; null means there is nothing to restore.
		/// </summary>
		private Cursor? m_CursorBeforeDragDropModus = null;

        /// <summary>
        /// Saves the current cursor, shows the No cursor if asked, and starts the drag timer with
        /// drag active and drag-over not yet accepted. Needs Public60.gTimDrag from InitF1Daten;
        /// without it the exception is swallowed after the cursor was saved.
        /// </summary>
        public void StartDragDropModus(bool setToNoCursor)
		{
			try
			{
				m_CursorBeforeDragDropModus = Cursor.Current;
                if (setToNoCursor) this.Cursor = Cursors.No;
                Public60.gTimDrag.Enabled = true;
				Public60.gbDragDropAktiv = true;
				Public60.gbDragOverOk = false;
			}
			catch (Exception) { }
		}

		/// <summary>
		/// Stops the timer, clears the active flag, and restores the saved cursor on panel and
		/// canvas exactly once.
		/// </summary>
		public void StopDragDropModus()
		{
			try
			{
				Public60.gTimDrag.Enabled = false;
				Public60.gbDragDropAktiv = false;
                if (m_CursorBeforeDragDropModus != null)
                {
                    SetMouseIcon(m_CursorBeforeDragDropModus);
                    m_CursorBeforeDragDropModus = null;
                }
			}
			catch (Exception) { }
		}

		/// <summary>
		/// Sets the cursor on the panel and on the current canvas; errors are ignored.
		/// </summary>
		public void SetMouseIcon(Cursor cur)
		{
			try
			{
				this.Cursor = cur;
				canvas().SetCursor(cur);
			}
			catch (Exception) { }
		}

        public void SetDrawWidth(int width)
        {
            try
            {
                canvas().SetDrawWidth(width);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Falls back to width 1 when no canvas can be reached.
        /// </summary>
        public int DrawWidth
        {
            get {
                try
                {
                    return canvas().DrawWidth;
                }
                catch (Exception) { }
                return 1;
            }
            set { SetDrawWidth(value); }
        }


        /// <summary>
        /// Dash style kept here while the current canvas is a K3Tec canvas; classic canvases keep
        /// it on their drawing area. The getter returns Solid on errors.
        /// </summary>
        private DashStyle m_currentDrawStyle = DashStyle.Solid;
        public DashStyle MassbildDrawStyle
        { 
            get { try { var canvas = this.canvas(); return (canvas.IsK3Tec() ? m_currentDrawStyle : canvas.DrawingArea.DrawStyle); } catch (Exception) { } return DashStyle.Solid; }
            set { try { var canvas = this.canvas(); if (canvas.IsK3Tec()) m_currentDrawStyle = value; else canvas.DrawingArea.DrawStyle = value;  } catch (Exception) { } } 
        }

        /// <summary>
        /// Unlike the MassbildDrawStyle setter, this does nothing for K3Tec canvases and leaves
        /// m_currentDrawStyle as it is.
        /// </summary>
        public void SetDrawStyle(DashStyle style)
        {
            try
            {
                var canvas = this.canvas();
                if (canvas.IsK3Tec())
                    return;
                canvas.DrawingArea.DrawStyle = style;            
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Focuses the canvas, stores focus code 1 in giAktFokus and notifies the host.
        /// </summary>
        public void SetFocusMassbild()
		{
			try
			{
				this.canvas().SetFocus();
				Public60.giAktFokus = 1;
                this.ChildGotFocus(null);
            }
			catch (Exception) { }
		}

		/// <summary>
		/// K3Tec canvases always report the arrow cursor; errors also give the arrow.
		/// </summary>
		public Cursor GetMouseIcon()
		{
			try
			{
				var canvas = this.canvas();
				if (canvas.IsK3Tec())
					return System.Windows.Forms.Cursors.Arrow;

				return canvas.DrawingArea.MouseIcon;
			}
			catch (Exception) { }
			return Cursors.Arrow;
		}

        /// <summary>
        /// Converts pixels to drawing length. On a K3Tec canvas the pixel count passes unchanged
        /// when giProgrammTeil is 100 and is converted by the canvas otherwise. Classic canvases
        /// use the drawing area's inverse length with the value cast to short.
        /// </summary>
        public float GetGrafikLaenge(int piPixelIn)
        {
            float rtnValue = 1;
            var canvas = this.canvas();
            if (canvas.IsK3Tec())
            {
                var programmTeil = Public60.giProgrammTeil;
                rtnValue = (programmTeil == 100) ? (float)piPixelIn : (float)canvas.GetLaenge_echtkoord(piPixelIn);
            }
            else
            {
                rtnValue = picMassbild().GetLength_Inverse_Float((short)piPixelIn);
            }
            return rtnValue;
        }
        
		/// <summary>
		/// The pixel value comes back unchanged for K3Tec canvases or when there is no drawing
		/// area.
		/// </summary>
		public float MassbildGetLength_Inverse_Float(short piPixelIn)
		{
			float rtnValue = piPixelIn;
			var canvas = this.canvas();
			if (!canvas.IsK3Tec() && canvas.DrawingArea != null)
			{
				rtnValue = (float)canvas.DrawingArea.GetLength_Inverse_Float(piPixelIn);
			}
			return rtnValue;
		}

		public float MassbildGetLength_Inverse_Float(float pePixelIn)
		{
			float rtnValue = pePixelIn;
			var canvas = this.canvas();
			if (!canvas.IsK3Tec() && canvas.DrawingArea != null)
			{
				rtnValue = (float)canvas.DrawingArea.GetLength_Inverse_Float(pePixelIn);
			}
			return rtnValue;
		}		

		/// <summary>
		/// Classic canvases clear their drawing area; K3Tec canvases invalidate their drawing
		/// instead.
		/// </summary>
		public void MassbildClear()
        {
			var canvas = this.canvas();
			if (!canvas.IsK3Tec() && canvas.DrawingArea != null)
			{
				canvas.DrawingArea.Clear();
			}
			else
			{
			    if (canvas.DrawingAreaK3Tec != null) canvas.DrawingAreaK3Tec.InvalidateZeichnung();
			}
		}


		/// <summary>
		/// Approximates text width as style height times character count, so height 5 and "1250"
		/// give 20. Returns 80 if that fails, for example on null text.
		/// </summary>
		public double TextWidthK3Tec(string text, ref DarstParamK3TecTextStyle textStyle)
		{
			try
			{
				return textStyle.dHoehe * ((double)text.Length);
			}
			catch (Exception) { }
			return 80;
		}

		/// <summary>
		/// Text height is simply the style height; 20 on error.
		/// </summary>
		public double TextHeightK3Tec(string text, DarstParamK3TecTextStyle textStyle)
		{
			try
			{
				return ((double)textStyle.dHoehe);
			}
			catch (Exception) { }
			return 20;
		}

		/// <summary>
		/// Measures the text in the dialog font. K3Tec canvases use the pixel width as is, classic
		/// canvases convert it to drawing units; 80 is the fallback on errors.
		/// </summary>
		public int TextWidth(string text)
		{
			try
			{
				var size = TextRenderer.MeasureText(text, System.Drawing.SystemFonts.DialogFont);
				var canvas = this.canvas();
				if (canvas.IsK3Tec())
				{
					return size.Width;
				} 
				else
				{
					return canvas.DrawingArea.GetLength_Inverse((short)size.Width);
				}
			}
			catch (Exception) { }
			return 80;
		}

		/// <summary>
		/// Same as TextWidth for the height, with 18 as fallback.
		/// </summary>
		public int TextHeight(string text)
		{
			try
			{
				var size = TextRenderer.MeasureText(text, System.Drawing.SystemFonts.DialogFont);
				var canvas = this.canvas();
				if (canvas.IsK3Tec())
				{
					return size.Height;
				}
				else
				{
					return canvas.DrawingArea.GetLength_Inverse((short)size.Height);
				}
			}
			catch (Exception) { }
			return 18;
		}

		/// <summary>
		/// Registers the five global text styles on the canvas by name, font, height and
		/// fixed-height flag; CanvasTakeTextstylesFromK3Tec reads them back by the same names.
		/// </summary>
		public static void CanvasTakeTextstyles(Canvas canvas_in)
		{
			try
			{
				if (canvas_in != null)
				{
					canvas_in.AddTextStyle(Publicg.gtDarstPar.tTextStyleNummern.sName, Publicg.gtDarstPar.tTextStyleNummern.sFont, Publicg.gtDarstPar.tTextStyleNummern.dHoehe, Publicg.gtDarstPar.tTextStyleNummern.bHoeheIstFest);
					canvas_in.AddTextStyle(Publicg.gtDarstPar.tTextStyleProfilNamen.sName, Publicg.gtDarstPar.tTextStyleProfilNamen.sFont, Publicg.gtDarstPar.tTextStyleProfilNamen.dHoehe, Publicg.gtDarstPar.tTextStyleProfilNamen.bHoeheIstFest);
					canvas_in.AddTextStyle(Publicg.gtDarstPar.tTextStyleMasse.sName, Publicg.gtDarstPar.tTextStyleMasse.sFont, Publicg.gtDarstPar.tTextStyleMasse.dHoehe, Publicg.gtDarstPar.tTextStyleMasse.bHoeheIstFest);
					canvas_in.AddTextStyle(Publicg.gtDarstPar.tTextStyleSonstiges.sName, Publicg.gtDarstPar.tTextStyleSonstiges.sFont, Publicg.gtDarstPar.tTextStyleSonstiges.dHoehe, Publicg.gtDarstPar.tTextStyleSonstiges.bHoeheIstFest);
					canvas_in.AddTextStyle(Publicg.gtDarstPar.tTextStyleEntwurf.sName, Publicg.gtDarstPar.tTextStyleEntwurf.sFont, Publicg.gtDarstPar.tTextStyleEntwurf.dHoehe, Publicg.gtDarstPar.tTextStyleEntwurf.bHoeheIstFest);
				}
			}
			catch (System.Exception) { }
		}
	
		/// <summary>
		/// Reads font, height and fixed flag of each of the five styles back from the canvas by
		/// style name. Each style is copied into a local, filled through the ref delegate, and
		/// assigned back to the global.
		/// </summary>
		public static void CanvasTakeTextstylesFromK3Tec(Canvas canvas_in)
		{
			try
			{
                DelegateTakeTextStyleData FillTxtStyle = delegate (Canvas canvas, ref DarstParamK3TecTextStyle txtstyle)
				{
					string sFont = string.Empty;
					double dHoehe = 0;
					bool bHoeheIstFest = false;
					canvas.GetTextStyleData(txtstyle.sName, ref sFont, ref dHoehe, ref bHoeheIstFest);
					txtstyle.sFont = sFont;
					txtstyle.dHoehe = dHoehe;
					txtstyle.bHoeheIstFest = bHoeheIstFest;
				};
                if (canvas_in != null)
                {
                    DarstParamK3TecTextStyle tEntw = Publicg.gtDarstPar.tTextStyleNummern;
                    FillTxtStyle(canvas_in, ref tEntw);
                    Publicg.gtDarstPar.tTextStyleNummern = tEntw;
                    tEntw = Publicg.gtDarstPar.tTextStyleProfilNamen;
                    FillTxtStyle(canvas_in, ref tEntw);
                    Publicg.gtDarstPar.tTextStyleProfilNamen = tEntw;
                    tEntw = Publicg.gtDarstPar.tTextStyleMasse;
                    FillTxtStyle(canvas_in, ref tEntw);
                    Publicg.gtDarstPar.tTextStyleMasse = tEntw;
                    tEntw = Publicg.gtDarstPar.tTextStyleSonstiges;
                    FillTxtStyle(canvas_in, ref tEntw);
                    Publicg.gtDarstPar.tTextStyleSonstiges = tEntw;
                    tEntw = Publicg.gtDarstPar.tTextStyleEntwurf;
                    FillTxtStyle(canvas_in, ref tEntw);
                    Publicg.gtDarstPar.tTextStyleEntwurf = tEntw;

                }
            }
			catch (System.Exception) { }
		}

		/// <summary>
		/// Writes the five styles to an ini file in the data path, section Textstyles, keys
		/// Numbers, ProfileNames, Dimensions, Layout and Other. Each value is "font;height;fixed"
		/// with invariant-culture numbers, such as "Simplex;30;False", and the height written is
		/// dHoeheOrig. Errors are ignored.
		/// </summary>
		public static void WriteUserDataK3tec()
		{
			try
			{
				DelegateTextStyleDataToString DataToString = delegate (DarstParamK3TecTextStyle txtstyle)
				{
					return txtstyle.sFont + ";" + txtstyle.dHoeheOrig.ToString(System.Globalization.CultureInfo.InvariantCulture) + ";" + txtstyle.bHoeheIstFest.ToString();
				};
				// The file name contains the trimmed editor value, so each editor gets a file of
				// their own.
				string sPathFromUserData = Path.Combine(SystemSettings.Instance.DataPath, $"user_Erf_K3Tec_{(Public50.CSaftmerk.bearbeiter.ToString().Trim())}.ini");
				Kernel32.WritePrivateProfileString("Textstyles", "Numbers", DataToString(Publicg.gtDarstPar.tTextStyleNummern), sPathFromUserData);
				Kernel32.WritePrivateProfileString("Textstyles", "ProfileNames", DataToString(Publicg.gtDarstPar.tTextStyleProfilNamen), sPathFromUserData);
				Kernel32.WritePrivateProfileString("Textstyles", "Dimensions", DataToString(Publicg.gtDarstPar.tTextStyleMasse), sPathFromUserData);
				Kernel32.WritePrivateProfileString("Textstyles", "Layout", DataToString(Publicg.gtDarstPar.tTextStyleEntwurf), sPathFromUserData);
				Kernel32.WritePrivateProfileString("Textstyles", "Other", DataToString(Publicg.gtDarstPar.tTextStyleSonstiges), sPathFromUserData);
			}
			catch (Exception) { }
		}

		/// <summary>
		/// Reads the same keys back if the file exists, into dHoehe rather than dHoeheOrig. A
		/// missing key yields the default "-", which splits into one part and is ignored; only
		/// values with exactly three parts are used. The font is taken even if the rest fails, and
		/// a height that fails to parse also skips the flag.
		/// </summary>
		public static void ReadUserDataK3tec()
		{
			try
			{
				DelegateTextStyleDataFromIniFile TextStyleDataFromIniFile = delegate (ref DarstParamK3TecTextStyle txtstyle_out, string keyname, string path)
				{
					StringBuilder sbData = new StringBuilder(512);
					if (Kernel32.GetPrivateProfileString("Textstyles", keyname, "-", sbData, sbData.Capacity, path) > 0)
					{
						string[] resuls = sbData.ToString().Split(new char[] { ';' });
						if (resuls.Length == 3)
						{
							txtstyle_out.sFont = resuls[0];
                            try
                            {
                                txtstyle_out.dHoehe = Double.Parse(resuls[1], System.Globalization.CultureInfo.InvariantCulture);
                                txtstyle_out.bHoeheIstFest = Boolean.Parse(resuls[2]);
                            }
                            catch (System.Exception) { }
                        }
                    }
                };
                string sPathFromUserData = Path.Combine(SystemSettings.Instance.DataPath, $"user_Erf_K3Tec_{(Public50.CSaftmerk.bearbeiter.ToString().Trim())}.ini");
				if (File.Exists(sPathFromUserData))
				{
					DarstParamK3TecTextStyle tEntw = Publicg.gtDarstPar.tTextStyleNummern;
					TextStyleDataFromIniFile(ref tEntw, "Numbers", sPathFromUserData);
					Publicg.gtDarstPar.tTextStyleNummern = tEntw;
					tEntw = Publicg.gtDarstPar.tTextStyleProfilNamen;
					TextStyleDataFromIniFile(ref tEntw, "ProfileNames", sPathFromUserData);
					Publicg.gtDarstPar.tTextStyleProfilNamen = tEntw;
					tEntw = Publicg.gtDarstPar.tTextStyleMasse;
					TextStyleDataFromIniFile(ref tEntw, "Dimensions", sPathFromUserData);
					Publicg.gtDarstPar.tTextStyleMasse = tEntw;
					tEntw = Publicg.gtDarstPar.tTextStyleEntwurf;
					TextStyleDataFromIniFile(ref tEntw, "Layout", sPathFromUserData);
					Publicg.gtDarstPar.tTextStyleEntwurf = tEntw;
					tEntw = Publicg.gtDarstPar.tTextStyleSonstiges;
					TextStyleDataFromIniFile(ref tEntw, "Other", sPathFromUserData);
					Publicg.gtDarstPar.tTextStyleSonstiges = tEntw;
				}
			}
			catch (Exception) { }
		}

		/// <summary>
		/// Switches to the CAD tab through DoSelectCategory if it is not already selected, then
		/// returns the CAD page's canvas.
		/// </summary>
		public CanvasK3Tec picK3Tec()
		{
			if (MainWindowProxy.Instance.TabControl.SelectedIndex != 11) DoSelectCategory(11);
			return conK3tecCad.Canvas;
		}

		private delegate void DelegateMasseinheitChanged(Canvas canvas);
		/// <summary>
		/// Named delegate types are used because these helpers take ref parameters, which Func and
		/// Action cannot declare.
		/// </summary>
		private delegate void DelegateTextStyleDataFromIniFile(ref DarstParamK3TecTextStyle txtstyle_out, string keyname, string path);
		private delegate void DelegateTakeTextStyleData(Canvas canvas, ref DarstParamK3TecTextStyle txtstyle);
		private delegate string DelegateTextStyleDataToString(DarstParamK3TecTextStyle txtstyle);

        #endregion

		/// <summary>
		/// Returns dockable panel 0 to 10 as a container control; other indices, or a panel that
		/// cannot be fetched or cast, give null.
		/// </summary>
		public System.Windows.Forms.ContainerControl rahMain(int index)
		{
			System.Windows.Forms.ContainerControl? control = null;
			if (index >= 0 && index < 11)
			{
				try 
				{
                    control = (ContainerControl)DockablePanelProxy.Instance.GetPanel(index); 
                }
				catch (System.Exception) { }
			}
			return control;
		}

		/// <summary>
		/// Errors such as a missing canvas are ignored.
		/// </summary>
		public void ShowHelpBar(bool show)
		{
			try
			{
                this.canvas().ShowHelp = show;
            }
			catch (System.Exception) { }
		}
      
        public HelpBox picHilfe
        {
            get { return this.rahHilfe; }
        }

        /// <summary>
        /// On the CAD and 3D tabs the overview canvas's help bar is used.
        /// </summary>
        public HelpBox rahHilfe
        {
            get
            {
                Canvas? canvas = null;
                var index = MainWindowProxy.Instance.TabControl.SelectedIndex;
                if (index != 11 && index != 12) // kein CAD, kein K3Tec3D
                    canvas = MainWindowProxy.Instance.TabControl.SelectedTab.Data.GetCanvas();
                else
                    canvas = MainWindowProxy.Instance.TabControl.TabPages[0].Data.GetCanvas(); // Übersicht
                return canvas.HelpBar;
            }
        }

        /// <summary>
        /// No range check; an invalid index throws.
        /// </summary>
        public TabPageProxy cmdMain(int index)
		{
			return MainWindowProxy.Instance.TabControl.TabPages[index];
		}

		/// <summary>
		/// Only tabs 1 to 9 provide a splitter here; 0, 10 and every other index return null.
		/// </summary>
		public System.Windows.Forms.SplitContainer SplitterSetzen(int index)
		{
			SplitContainer? splitter = null;
			switch (index)
			{
				case 1: splitter = MainWindowProxy.Instance.TabControl.TabPages[1].Data.GetSplitter(); break;
				case 2: splitter = MainWindowProxy.Instance.TabControl.TabPages[2].Data.GetSplitter(); break;
				case 3: splitter = MainWindowProxy.Instance.TabControl.TabPages[3].Data.GetSplitter(); break;
				case 4: splitter = MainWindowProxy.Instance.TabControl.TabPages[4].Data.GetSplitter(); break;
				case 5: splitter = MainWindowProxy.Instance.TabControl.TabPages[5].Data.GetSplitter(); break;
				case 6: splitter = MainWindowProxy.Instance.TabControl.TabPages[6].Data.GetSplitter(); break;
				case 7: splitter = MainWindowProxy.Instance.TabControl.TabPages[7].Data.GetSplitter(); break;
				case 8: splitter = MainWindowProxy.Instance.TabControl.TabPages[8].Data.GetSplitter(); break;
				case 9: splitter = MainWindowProxy.Instance.TabControl.TabPages[9].Data.GetSplitter(); break;
				case 0: default: break;
			}
			return splitter;
		}
    }
}
