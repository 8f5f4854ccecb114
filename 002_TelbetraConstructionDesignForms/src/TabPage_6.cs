/*
 * Connects the shared Sprossen dock panel to a tab page that holds a drawing canvas, and turns
 * user actions on that panel into calls on GuiCallbacks. The constructor builds the canvas through
 * InitializeComponent, which also attaches the Load handler. Initialize then hooks the canvas
 * drawing area and help bar to the static EventHandlers. Load hooks the panel's list view,
 * buttons, option buttons, check boxes and list header, and a recursive walk attaches the edit and
 * F1 handlers by control name. The page owns none of the panel controls: each property re-reads
 * DockablePanelProxy.Instance.Sprossen, most handlers forward only once
 * Callbacks.Modul_Initialisiert reports the SPROSSEN module ready, and Dispose removes the same
 * subscriptions before the base class is disposed.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using static Telbetra.Construction.Publicg;
using Telbetra.Framework;
using Telbetra.Construction.Design.Forms.DockablePanel;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Tab page number 6, passed to TabPageData through base(6). Its only direct child is the
    /// Canvas; every other input it reacts to belongs to the shared Sprossen panel and is reached
    /// through the proxy properties below.
    /// </summary>
    public class TabPage_6 : TabPageData
    {
        /// <summary>
        /// Time of the last forwarded list-header click, in seconds since midnight as read from
        /// DateAndTime.Timer. It starts at 0 and is handed to KlickPauseVorbei before a new click
        /// is accepted.
        /// </summary>
        float meKlickZeit;

        /// <summary>
        /// Designer container. Dispose releases it only when disposing is true and the container is
        /// not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Drawing canvas created in InitializeComponent, either with a K3Tec or a VB drawing area.
        /// It is the page's only direct child control and the value GetCanvas returns.
        /// </summary>
        public Controls.Canvas Canvas;

        /// <summary>
        /// InitializeComponent must run first because Canvas is null until it has been called, and
        /// both the K3Tec check and the later hooks read it. The values set afterwards replace the
        /// name and size that InitializeComponent assigned. The page ends up named conSprossen and
        /// docked to fill its parent, with a nominal 1002 by 618 size that the Fill docking
        /// overrides once the page has a parent.
        /// </summary>
        public TabPage_6()
            : base(6)
        {
            this.InitializeComponent();
            // Evaluated on the Canvas that InitializeComponent has just created, so this check
            // must stay after that call.
            if (Canvas.IsK3Tec())
                this.AddK3TecStyles();
            // SuspendLayout and ResumeLayout(false) keep the dock, location and size changes from
            // each starting its own layout pass. The false argument leaves the pending layout for
            // later instead of running it immediately.
            this.SuspendLayout();
            // 
            // conSprossen
            // 
            this.Dock = DockStyle.Fill;
            this.Location = new Point(3, 3);
            this.Name = "conSprossen";
            this.Size = new Size(1002, 618);
            this.TabIndex = 0;
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Runtime setup that is skipped while DesignMode is true. It assigns the shared image list
        /// to the list header and the list view, and sets the arrow images on the Ecke and Lage
        /// buttons. It also attaches the help-bar and drawing-area events of the canvas to the
        /// static EventHandlers. Dispose removes exactly these subscriptions, so any handler added
        /// here needs a matching removal there.
        /// </summary>
        public override void Initialize()
        {
            if (this.DesignMode == false)
            {
                // The image list is assigned before the ImageSetzen calls, which pair header
                // entries 1, 2, 3, 4 and 6 with positions in that list.
                this.lkSprossen.Imageliste = DesignPanel.imlProg;
                this.lkSprossen.ImageSetzen((short)1, 40);
                this.lkSprossen.ImageSetzen((short)2, 41);
                this.lkSprossen.ImageSetzen((short)3, 42);
                this.lkSprossen.ImageSetzen((short)4, 43);
                this.lkSprossen.ImageSetzen((short)6, 32);
                // The tooltip text source is set, and TagAuswerten runs last, after the images and
                // the delegate are in place.
                this.lkSprossen.ToolTipDelegate = Public60.gdelTextHolen;
                this.lkSprossen.TagAuswerten();

                // Help-bar focus and paint events go to the shared EventHandlers, not to methods
                // of this page.
                this.Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
                this.Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;

                // DrawingArea can be null, and then all ten drawing-area hooks are skipped.
                // Dispose applies the same test when it unhooks them.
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
                // The arrow bitmaps are looked up by name from the shared ImageProvider and cast
                // to Image for the two Ecke and two Lage buttons.
                this.cmdSprossenEcke0.Image = (Image)Shared.ImageProvider.Instance.GetBitmap("Up");
                this.cmdSprossenEcke1.Image = (Image)Shared.ImageProvider.Instance.GetBitmap("Down");
                this.cmdSprossenLage0.Image = (Image)Shared.ImageProvider.Instance.GetBitmap("Left");
                this.cmdSprossenLage1.Image = (Image)Shared.ImageProvider.Instance.GetBitmap("Right");

                // Mouse movement over the page itself is also routed to
                // EventHandlers.EventPropertiesMouseMove. Dispose removes this hook as well.
                this.MouseMove += EventHandlers.EventPropertiesMouseMove;
                this.livSprossen.SmallImageList = DesignPanel.imlProg;
            }
        }
        /// <summary>
        /// Each control property reads DockablePanelProxy.Instance.Sprossen on every access. The
        /// page keeps no reference of its own and always reaches whichever panel instance the proxy
        /// currently holds.
        /// </summary>
        public Controls.ListenKopf lkSprossen => DockablePanelProxy.Instance.Sprossen.lkSprossen;
        public Button cmdSprossenEcke0 => DockablePanelProxy.Instance.Sprossen.cmdSprossenEcke0;
        public Button cmdSprossenEcke1 => DockablePanelProxy.Instance.Sprossen.cmdSprossenEcke1;
        public Button cmdSprossenLage0 => DockablePanelProxy.Instance.Sprossen.cmdSprossenLage0;
        public Button cmdSprossenLage1 => DockablePanelProxy.Instance.Sprossen.cmdSprossenLage1;
        public Controls.ListView livSprossen => DockablePanelProxy.Instance.Sprossen.livSprossen;
        /// <summary>
        /// Twenty F1 buttons, numbered 0 to 19. cmdF1Sprossen(int) maps an index onto them, and
        /// ProcessControls attaches one shared click handler to each of them by name prefix.
        /// </summary>
        public Button cmdF1Sprossen0 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen0;
        public Button cmdF1Sprossen1 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen1;
        public Button cmdF1Sprossen2 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen2;
        public Button cmdF1Sprossen3 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen3;
        public Button cmdF1Sprossen4 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen4;
        public Button cmdF1Sprossen5 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen5;
        public Button cmdF1Sprossen6 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen6;
        public Button cmdF1Sprossen7 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen7;
        public Button cmdF1Sprossen8 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen8;
        public Button cmdF1Sprossen9 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen9;
        public Button cmdF1Sprossen10 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen10;
        public Button cmdF1Sprossen11 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen11;
        public Button cmdF1Sprossen12 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen12;
        public Button cmdF1Sprossen13 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen13;
        public Button cmdF1Sprossen14 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen14;
        public Button cmdF1Sprossen15 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen15;
        public Button cmdF1Sprossen16 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen16;
        public Button cmdF1Sprossen17 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen17;
        public Button cmdF1Sprossen18 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen18;
        public Button cmdF1Sprossen19 => DockablePanelProxy.Instance.Sprossen.cmdF1Sprossen19;
        /// <summary>
        /// Twenty edit fields, numbered 0 to 19. ediSprossen(int) maps an index onto them, and
        /// ProcessControls attaches the six ediSprossen handlers to each of them by name prefix.
        /// </summary>
        public TextBox ediSprossen0 => DockablePanelProxy.Instance.Sprossen.ediSprossen0;
        public TextBox ediSprossen1 => DockablePanelProxy.Instance.Sprossen.ediSprossen1;
        public TextBox ediSprossen2 => DockablePanelProxy.Instance.Sprossen.ediSprossen2;
        public TextBox ediSprossen3 => DockablePanelProxy.Instance.Sprossen.ediSprossen3;
        public TextBox ediSprossen4 => DockablePanelProxy.Instance.Sprossen.ediSprossen4;
        public TextBox ediSprossen5 => DockablePanelProxy.Instance.Sprossen.ediSprossen5;
        public TextBox ediSprossen6 => DockablePanelProxy.Instance.Sprossen.ediSprossen6;
        public TextBox ediSprossen7 => DockablePanelProxy.Instance.Sprossen.ediSprossen7;
        public TextBox ediSprossen8 => DockablePanelProxy.Instance.Sprossen.ediSprossen8;
        public TextBox ediSprossen9 => DockablePanelProxy.Instance.Sprossen.ediSprossen9;
        public TextBox ediSprossen10 => DockablePanelProxy.Instance.Sprossen.ediSprossen10;
        public TextBox ediSprossen11 => DockablePanelProxy.Instance.Sprossen.ediSprossen11;
        public TextBox ediSprossen12 => DockablePanelProxy.Instance.Sprossen.ediSprossen12;
        public TextBox ediSprossen13 => DockablePanelProxy.Instance.Sprossen.ediSprossen13;
        public TextBox ediSprossen14 => DockablePanelProxy.Instance.Sprossen.ediSprossen14;
        public TextBox ediSprossen15 => DockablePanelProxy.Instance.Sprossen.ediSprossen15;
        public TextBox ediSprossen16 => DockablePanelProxy.Instance.Sprossen.ediSprossen16;
        public TextBox ediSprossen17 => DockablePanelProxy.Instance.Sprossen.ediSprossen17;
        public TextBox ediSprossen18 => DockablePanelProxy.Instance.Sprossen.ediSprossen18;
        public TextBox ediSprossen19 => DockablePanelProxy.Instance.Sprossen.ediSprossen19;
        /// <summary>
        /// Two Ok buttons that share cmdSprossenOk_Click. The index of the pressed button decides
        /// which callback runs.
        /// </summary>
        public Button cmdSprossenOk0 => DockablePanelProxy.Instance.Sprossen.cmdSprossenOk0;
        public Button cmdSprossenOk1 => DockablePanelProxy.Instance.Sprossen.cmdSprossenOk1;
        /// <summary>
        /// Eight Einzel options and, below, four Y options. Load and Dispose loop over exactly
        /// these index ranges, 0 to 7 and 0 to 3.
        /// </summary>
        public RadioButton optSprossenEinzel0 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel0;
        public RadioButton optSprossenEinzel1 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel1;
        public RadioButton optSprossenEinzel2 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel2;
        public RadioButton optSprossenEinzel3 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel3;
        public RadioButton optSprossenEinzel4 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel4;
        public RadioButton optSprossenEinzel5 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel5;
        public RadioButton optSprossenEinzel6 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel6;
        public RadioButton optSprossenEinzel7 => DockablePanelProxy.Instance.Sprossen.optSprossenEinzel7;
        public RadioButton optSprossenY0 => DockablePanelProxy.Instance.Sprossen.optSprossenY0;
        public RadioButton optSprossenY1 => DockablePanelProxy.Instance.Sprossen.optSprossenY1;
        public RadioButton optSprossenY2 => DockablePanelProxy.Instance.Sprossen.optSprossenY2;
        public RadioButton optSprossenY3 => DockablePanelProxy.Instance.Sprossen.optSprossenY3;
        /// <summary>
        /// Two pictures, reached by index through imgSprossen(int), which returns null for any
        /// index other than 0 or 1.
        /// </summary>
        public Controls.PictureBox imgSprossen0 => DockablePanelProxy.Instance.Sprossen.imgSprossen0;
        public Controls.PictureBox imgSprossen1 => DockablePanelProxy.Instance.Sprossen.imgSprossen1;
        /// <summary>
        /// Four check boxes, numbered 0 to 3. Load wires all of them to
        /// chkSprossen_CheckStateChanged.
        /// </summary>
        public CheckBox chkSprossen0 => DockablePanelProxy.Instance.Sprossen.chkSprossen0;
        public CheckBox chkSprossen1 => DockablePanelProxy.Instance.Sprossen.chkSprossen1;
        public CheckBox chkSprossen2 => DockablePanelProxy.Instance.Sprossen.chkSprossen2;
        public CheckBox chkSprossen3 => DockablePanelProxy.Instance.Sprossen.chkSprossen3;
        /// <summary>
        /// Fourteen labels, numbered 0 to 13, reached through lblSprossen(int). The two Kombi
        /// labels below have their own accessor.
        /// </summary>
        public Label lblSprossen0 => DockablePanelProxy.Instance.Sprossen.lblSprossen0;
        public Label lblSprossen1 => DockablePanelProxy.Instance.Sprossen.lblSprossen1;
        public Label lblSprossen2 => DockablePanelProxy.Instance.Sprossen.lblSprossen2;
        public Label lblSprossen3 => DockablePanelProxy.Instance.Sprossen.lblSprossen3;
        public Label lblSprossen4 => DockablePanelProxy.Instance.Sprossen.lblSprossen4;
        public Label lblSprossen5 => DockablePanelProxy.Instance.Sprossen.lblSprossen5;
        public Label lblSprossen6 => DockablePanelProxy.Instance.Sprossen.lblSprossen6;
        public Label lblSprossen7 => DockablePanelProxy.Instance.Sprossen.lblSprossen7;
        public Label lblSprossen8 => DockablePanelProxy.Instance.Sprossen.lblSprossen8;
        public Label lblSprossen9 => DockablePanelProxy.Instance.Sprossen.lblSprossen9;
        public Label lblSprossen10 => DockablePanelProxy.Instance.Sprossen.lblSprossen10;
        public Label lblSprossen11 => DockablePanelProxy.Instance.Sprossen.lblSprossen11;
        public Label lblSprossen12 => DockablePanelProxy.Instance.Sprossen.lblSprossen12;
        public Label lblSprossen13 => DockablePanelProxy.Instance.Sprossen.lblSprossen13;
        public Label lblSprossenKombi0 => DockablePanelProxy.Instance.Sprossen.lblSprossenKombi0;
        public Label lblSprossenKombi1 => DockablePanelProxy.Instance.Sprossen.lblSprossenKombi1;
        public GroupBox rahSprossenEcke => DockablePanelProxy.Instance.Sprossen.rahSprossenEcke;
        public GroupBox rahSprossenLage => DockablePanelProxy.Instance.Sprossen.rahSprossenLage;
        public GroupBox rahSprossenY => DockablePanelProxy.Instance.Sprossen.rahSprossenY;
        public GroupBox rahSprossenEinzel => DockablePanelProxy.Instance.Sprossen.rahSprossenEinzel;
        public GroupBox shpSprosse => DockablePanelProxy.Instance.Sprossen.shpSprosse;
        public GroupBox rahGebildeAktion => DockablePanelProxy.Instance.Sprossen.rahGebildeAktion;
        public Label lblSprossenSitzEckeMeldung => DockablePanelProxy.Instance.Sprossen.lblSprossenSitzEckeMeldung;
        public Label lblSprossenEinzel => DockablePanelProxy.Instance.Sprossen.lblSprossenEinzel;
        public Label lbGebildeInfo => DockablePanelProxy.Instance.Sprossen.lbGebildeInfo;
        /// <summary>
        /// Three options with separate handlers. These handlers pass the fixed indices 0, 1 and 2
        /// to ESP_OptGebildeAktion_Klick.
        /// </summary>
        public RadioButton optGebLinie => DockablePanelProxy.Instance.Sprossen.optGebLinie;
        public RadioButton optGebBogen => DockablePanelProxy.Instance.Sprossen.optGebBogen;
        public RadioButton optGebKorbbogen => DockablePanelProxy.Instance.Sprossen.optGebKorbbogen;
        public Controls.PictureBox imgPicSprosse => DockablePanelProxy.Instance.Sprossen.imgPicSprosse;
        public Controls.PictureBox imgSprossenVerbund => DockablePanelProxy.Instance.Sprossen.imgSprossenVerbund;
        /// <summary>
        /// Picture whose Paint event is forwarded to ESP_Paint_PicSprossen once Load has run.
        /// </summary>
        public Controls.PictureBox picSprossen => DockablePanelProxy.Instance.Sprossen.picSprossen;

        /// <summary>
        /// Returns the Canvas field built in InitializeComponent. The constructor calls
        /// InitializeComponent first, so the field is set before any outside caller can reach this
        /// method.
        /// </summary>
        public override Controls.Canvas GetCanvas()
        {
            return this.Canvas;
        }
        #region Code aus Files_Controls_1_Form_1 (DesignBasis - Controls)
        #region Steuerelementefelder - Edit-Felder
        /// <summary>
        /// Runs once, because the IsDisposed test skips any later call. Handlers are removed in the
        /// same groups in which they were added: the canvas events and the page mouse move from
        /// Initialize, then the recursively attached edit and F1 handlers, then the panel
        /// subscriptions from Load. Removing a delegate that was never attached, for example in
        /// design mode, has no effect on a standard event. Any exception while unhooking is
        /// discarded by the empty catch, and the finally block still calls base.Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (this.IsDisposed == false)
            {
                try
                {
                    //-----Eventhandler
                    //.....picHilfe-Field
                    this.Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
                    this.Canvas.HelpBar.Paint -= EventHandlers.picHilfe_Paint;
                    //.....picMassbild-Field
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
                    //-----Controls
                    if (disposing && (components != null))
                    {
                        // Only the designer container is released here; this page does not dispose
                        // the shared panel controls.
                        components.Dispose();
                    }
                    //-----Shared panel
                    this.UnprocessControls(DockablePanel.DockablePanelProxy.Instance.Sprossen.Controls);
                    // These removals mirror the subscriptions made in TabPage_6_Load. A handler
                    // added there without a removal here stays attached to the shared panel and
                    // keeps a reference to this page.
                    livSprossen.ColumnClick -= livSprossen_ColumnClick;
                    livSprossen.DoubleClick -= livSprossen_DoubleClick;
                    livSprossen.Enter -= livSprossen_Enter;
                    livSprossen.KeyDown -= livSprossen_KeyDown;
                    livSprossen.KeyUp -= livSprossen_KeyUp;
                    livSprossen.Leave -= livSprossen_Leave;
                    livSprossen.MouseUp -= livSprossen_MouseUp;
                    livSprossen.Validating -= livSprossen_Validating;
                    picSprossen.Paint -= picSprossen_Paint;
                    // The indexed accessors are used so that the same buttons and index ranges as
                    // in Load are unhooked.
                    cmdSprossenOk(0).Click -= cmdSprossenOk_Click;
                    cmdSprossenOk(1).Click -= cmdSprossenOk_Click;
                    cmdSprossenEcke(0).Click -= cmdSprossenEcke_Click;
                    cmdSprossenEcke(1).Click -= cmdSprossenEcke_Click;
                    cmdSprossenLage(0).Click -= cmdSprossenLage_Click;
                    cmdSprossenLage(1).Click -= cmdSprossenLage_Click;
                    optGebLinie.CheckedChanged -= optGebLinie_CheckedChanged;
                    optGebBogen.CheckedChanged -= optGebBogen_CheckedChanged;
                    optGebKorbbogen.CheckedChanged -= optGebKorbbogen_CheckedChanged;
                    // One loop over indices 0 to 3 covers both the four check boxes and the four Y
                    // options with their three events.
                    for (short i = 0; i <= 3; i++)
                    {
                        chkSprossen(i).CheckStateChanged -= this.chkSprossen_CheckStateChanged;
                        optSprossenY(i).CheckedChanged -= optSprossenY_CheckedChanged;
                        optSprossenY(i).Enter -= optSprossenY_Enter;
                        optSprossenY(i).KeyDown -= optSprossenY_KeyDown;
                    }
                    // Indices 0 to 7 cover the eight Einzel options, matching the loop in Load.
                    for (short i = 0; i <= 7; i++)
                    {
                        this.optSprossenEinzel(i).CheckedChanged -= this.optSprossenEinzel_CheckedChanged;
                    }
                    lkSprossen.Click -= lkSprossen_Click;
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

        /// <summary>
        /// Maps 0 to 19 onto the matching F1 button. Any other index, such as -1 or 20, leaves
        /// result at null, so a caller outside that range receives null.
        /// </summary>
        public Button cmdF1Sprossen(int index)
        {
            Button result = null;
            switch (index)
            {
                case 0:
                    result = cmdF1Sprossen0;
                    break;
                case 1:
                    result = cmdF1Sprossen1;
                    break;
                case 2:
                    result = cmdF1Sprossen2;
                    break;
                case 3:
                    result = cmdF1Sprossen3;
                    break;
                case 4:
                    result = cmdF1Sprossen4;
                    break;
                case 5:
                    result = cmdF1Sprossen5;
                    break;
                case 6:
                    result = cmdF1Sprossen6;
                    break;
                case 7:
                    result = cmdF1Sprossen7;
                    break;
                case 8:
                    result = cmdF1Sprossen8;
                    break;
                case 9:
                    result = cmdF1Sprossen9;
                    break;
                case 10:
                    result = cmdF1Sprossen10;
                    break;
                case 11:
                    result = cmdF1Sprossen11;
                    break;
                case 12:
                    result = cmdF1Sprossen12;
                    break;
                case 13:
                    result = cmdF1Sprossen13;
                    break;
                case 14:
                    result = cmdF1Sprossen14;
                    break;
                case 15:
                    result = cmdF1Sprossen15;
                    break;
                case 16:
                    result = cmdF1Sprossen16;
                    break;
                case 17:
                    result = cmdF1Sprossen17;
                    break;
                case 18:
                    result = cmdF1Sprossen18;
                    break;
                case 19:
                    result = cmdF1Sprossen19;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns the Ecke button for index 0 or 1 and null for every other index.
        /// </summary>
        public Button cmdSprossenEcke(int index)
        {
            Button result = null;
            switch (index)
            {
                case 0:
                    result = cmdSprossenEcke0;
                    break;
                case 1:
                    result = cmdSprossenEcke1;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns the Lage button for index 0 or 1 and null for every other index.
        /// </summary>
        public Button cmdSprossenLage(int index)
        {
            Button result = null;
            switch (index)
            {
                case 0:
                    result = cmdSprossenLage0;
                    break;
                case 1:
                    result = cmdSprossenLage1;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Maps 0 to 7 onto the Einzel options. Any other index returns null, so the loops in Load
        /// and Dispose must stay within 0 to 7.
        /// </summary>
        public RadioButton optSprossenEinzel(int index)
        {
            RadioButton result = null;
            switch (index)
            {
                case 0:
                    result = optSprossenEinzel0;
                    break;
                case 1:
                    result = optSprossenEinzel1;
                    break;
                case 2:
                    result = optSprossenEinzel2;
                    break;
                case 3:
                    result = optSprossenEinzel3;
                    break;
                case 4:
                    result = optSprossenEinzel4;
                    break;
                case 5:
                    result = optSprossenEinzel5;
                    break;
                case 6:
                    result = optSprossenEinzel6;
                    break;
                case 7:
                    result = optSprossenEinzel7;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Maps 0 to 3 onto the check boxes and returns null otherwise.
        /// chkSprossen_CheckStateChanged also uses it to read the state of the box that raised the
        /// event.
        /// </summary>
        public CheckBox chkSprossen(int index)
        {
            CheckBox result = null;
            switch (index)
            {
                case 0:
                    result = chkSprossen0;
                    break;
                case 1:
                    result = chkSprossen1;
                    break;
                case 2:
                    result = chkSprossen2;
                    break;
                case 3:
                    result = chkSprossen3;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Maps 0 to 3 onto the Y options and returns null otherwise, matching the 0 to 3 loops in
        /// Load and Dispose.
        /// </summary>
        public RadioButton optSprossenY(int index)
        {
            RadioButton result = null;
            switch (index)
            {
                case 0:
                    result = optSprossenY0;
                    break;
                case 1:
                    result = optSprossenY1;
                    break;
                case 2:
                    result = optSprossenY2;
                    break;
                case 3:
                    result = optSprossenY3;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns Ok button 0 or 1 and null for every other index.
        /// </summary>
        public Button cmdSprossenOk(int index)
        {
            Button result = null;
            switch (index)
            {
                case 0:
                    result = cmdSprossenOk0;
                    break;
                case 1:
                    result = cmdSprossenOk1;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns picture 0 or 1 and null for every other index.
        /// </summary>
        public Controls.PictureBox imgSprossen(int index)
        {
            Controls.PictureBox result = null;
            switch (index)
            {
                case 0:
                    result = imgSprossen0;
                    break;
                case 1:
                    result = imgSprossen1;
                    break;
            }
            return result;
        }
        /// <summary>
        /// Unlike the button and option accessors, an index outside 0 to 19 falls back to
        /// ediSprossen0 instead of null. For example, ediSprossen(25) yields field 0.
        /// ediSprossen_KeyUp looks up the field it checks through this accessor.
        /// </summary>
        public TextBox ediSprossen(int index)
        {
            TextBox result = null;
            switch (index)
            {
                case 0:
                    result = ediSprossen0;
                    break;
                case 1:
                    result = ediSprossen1;
                    break;
                case 2:
                    result = ediSprossen2;
                    break;
                case 3:
                    result = ediSprossen3;
                    break;
                case 4:
                    result = ediSprossen4;
                    break;
                case 5:
                    result = ediSprossen5;
                    break;
                case 6:
                    result = ediSprossen6;
                    break;
                case 7:
                    result = ediSprossen7;
                    break;
                case 8:
                    result = ediSprossen8;
                    break;
                case 9:
                    result = ediSprossen9;
                    break;
                case 10:
                    result = ediSprossen10;
                    break;
                case 11:
                    result = ediSprossen11;
                    break;
                case 12:
                    result = ediSprossen12;
                    break;
                case 13:
                    result = ediSprossen13;
                    break;
                case 14:
                    result = ediSprossen14;
                    break;
                case 15:
                    result = ediSprossen15;
                    break;
                case 16:
                    result = ediSprossen16;
                    break;
                case 17:
                    result = ediSprossen17;
                    break;
                case 18:
                    result = ediSprossen18;
                    break;
                case 19:
                    result = ediSprossen19;
                    break;
                default:
                    result = ediSprossen0;
                    break;
            }
            return result;
        }
        #endregion
        #region Steuerelementefelder - Label
        /// <summary>
        /// An index outside 0 to 13 falls back to lblSprossen0. For example, lblSprossen(14) and
        /// lblSprossen(-1) both return label 0.
        /// </summary>
        public Label lblSprossen(int index)
        {
            Label result = null;
            switch (index)
            {
                case 0:
                    result = lblSprossen0;
                    break;
                case 1:
                    result = lblSprossen1;
                    break;
                case 2:
                    result = lblSprossen2;
                    break;
                case 3:
                    result = lblSprossen3;
                    break;
                case 4:
                    result = lblSprossen4;
                    break;
                case 5:
                    result = lblSprossen5;
                    break;
                case 6:
                    result = lblSprossen6;
                    break;
                case 7:
                    result = lblSprossen7;
                    break;
                case 8:
                    result = lblSprossen8;
                    break;
                case 9:
                    result = lblSprossen9;
                    break;
                case 10:
                    result = lblSprossen10;
                    break;
                case 11:
                    result = lblSprossen11;
                    break;
                case 12:
                    result = lblSprossen12;
                    break;
                case 13:
                    result = lblSprossen13;
                    break;
                default:
                    result = lblSprossen0;
                    break;
            }
            return result;
        }
        /// <summary>
        /// Index 0 or 1 picks the matching Kombi label, and every other index returns
        /// lblSprossenKombi0.
        /// </summary>
        public Label lblSprossenKombi(int index)
        {
            Label result = null;
            switch (index)
            {
                case 0:
                    result = lblSprossenKombi0;
                    break;
                case 1:
                    result = lblSprossenKombi1;
                    break;
                default:
                    result = lblSprossenKombi0;
                    break;
            }
            return result;
        }
        #endregion
        #endregion

        #region Ereignisprozeduren

        #region TextBox
        /// <summary>
        /// Attached to each ediSprossen field by ProcessControls. Once the SPROSSEN module is
        /// initialised, it passes the sender's index by reference to ESP_Edit_Change. A value the
        /// callback writes back into Index is not read afterwards.
        /// </summary>
        private void ediSprossen_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                // The same module check gates almost every handler below. Before initialisation,
                // events are dropped silently, and any exception is routed to
                // ALLG_ProgrammEndeBeiFehler.
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_Change(ref Index);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reports the field that gained focus to ESP_Edit_GotFokus by its index.
        /// </summary>
        private void ediSprossen_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_GotFokus(ref Index);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Converts the key to its integer Keys value, and the modifier state through
        /// DesignPanel.Zusatztaste, then forwards both by reference. The field index is not passed,
        /// and values the callback writes back into KeyCode or Shift are not applied to eventArgs.
        /// </summary>
        private void ediSprossen_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_KeyDown(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Lets ESP_Edit_KeyPress inspect and replace the typed character. The character's code is
        /// passed by reference, and the result decides what the text box receives.
        /// </summary>
        private void ediSprossen_KeyPress(System.Object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyChar);
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_KeyPress(ref KeyCode);
                }
                // Only results up to 255 are written back as a character. A larger value leaves
                // the original KeyChar in place.
                if (KeyCode <= 255)
                {
                    eventArgs.KeyChar = Strings.Chr(KeyCode);
                }
                // A result of 0 marks the key as handled, so the text box does not insert it. For
                // example, if the callback turns 97 into 0, KeyChar becomes the null character and
                // Handled is true. If it leaves 97, KeyChar stays 'a'.
                if (KeyCode == 0)
                {
                    eventArgs.Handled = true;
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reuses ESP_Edit_KeyDown on key release with Shift set to -1, then runs
        /// DesignPanel.EingabeAnzahlPruefung on the field found by the sender's index. Both steps
        /// happen only while the module is initialised, and in that order.
        /// </summary>
        private void ediSprossen_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = -1;
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_KeyDown(ref Shift, ref KeyCode);
                    DesignPanel.EingabeAnzahlPruefung(this.ediSprossen(Index));
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Cancel is copied into a local so it can be passed by reference, and the callback's
        /// result is written back to eventArgs. A true value keeps focus in the field, which is
        /// standard Validating behaviour. When the module is not initialised, eventArgs.Cancel is
        /// left unchanged.
        /// </summary>
        private void ediSprossen_Validating(System.Object eventSender, CancelEventArgs eventArgs)
        {
            bool Cancel = eventArgs.Cancel;
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Edit_Validate(ref Cancel);
                    eventArgs.Cancel = Cancel;
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region Button
        /// <summary>
        /// Shared by every F1 button that ProcessControls attached to. The sender's index tells
        /// ESP_cmdF1 which button was pressed.
        /// </summary>
        private void cmdF1Sprossen_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();

            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_cmdF1(Index);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Both Ok buttons share this handler, and the index picks the action. Index 0 calls
        /// ESP_cmdOk(false, 0, 0), and any other index calls ESP_cmdOk_Gebilde; Load attaches the
        /// handler only to buttons 0 and 1.
        /// </summary>
        private void cmdSprossenOk_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    if (Index == 0)
                    {
                        GuiCallbacks.ESP_cmdOk(false, 0, 0);
                    }
                    else
                    {
                        GuiCallbacks.ESP_cmdOk_Gebilde();
                    }
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Only F2 leads to ESP_OptSchritt_Menu; this handler ignores every other key.
        /// </summary>
        private void cmdSprossenOk_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Index = eventSender.GetIndex();

            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    if (KeyCode == (int)Keys.F2)
                    {
                        GuiCallbacks.ESP_OptSchritt_Menu();
                    }
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Forwards movement over an Ok button to ESP_cmdOk_MouseMove without coordinates or index.
        /// </summary>
        private void cmdSprossenOk_MouseMove(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_cmdOk_MouseMove();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region RadioButton
        /// <summary>
        /// CheckedChanged fires both on the option being cleared and on the one being selected, so
        /// the Checked test lets only the newly selected option through. For example, switching
        /// from Y1 to Y2 raises the event twice, and only Y2 reaches ESP_OptY_Click with index 2.
        /// </summary>
        private void optSprossenY_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            if (((RadioButton)eventSender).Checked)
            {
                short Index = eventSender.GetIndex();
                try
                {
                    if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                    {
                        GuiCallbacks.ESP_OptY_Click(ref Index);
                    }
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Sets the shared marker Public60.giAktFokus to 5 whenever any Y option gains focus.
        /// Unlike the neighbouring handlers, it does not check whether the module is initialised.
        /// </summary>
        private void optSprossenY_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                Public60.giAktFokus = 5;
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Forwards the key code and the modifier state from DesignPanel.Zusatztaste to
        /// ESP_OptY_KeyDown by reference, in the order Shift then KeyCode.
        /// </summary>
        private void optSprossenY_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_OptY_KeyDown(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region CheckBox
        /// <summary>
        /// Reports the box index and its state as a short: Unchecked is 0, Checked is 1 and
        /// Indeterminate is 2. For example, ticking box 2 sends ESP_Chk_Klick(2, 1). While
        /// gtSchalter.bBemCheckAus is true, state changes are not forwarded.
        /// </summary>
        private void chkSprossen_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                // The & operator evaluates both operands, so Modul_Initialisiert is called even
                // while bBemCheckAus is set. Forwarding still requires the module to be ready and
                // the flag to be false.
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN) & gtSchalter.bBemCheckAus == false)
                {
                    GuiCallbacks.ESP_Chk_Klick(Index, Convert.ToInt16(chkSprossen(Index).CheckState));
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region OptionButton
        /// <summary>
        /// Only the newly checked Einzel option forwards its index to ESP_OptSchritt_Click. Like
        /// the check boxes, it stays silent while gtSchalter.bBemCheckAus is true.
        /// </summary>
        private void optSprossenEinzel_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            if (((RadioButton)eventSender).Checked)
            {
                short Index = eventSender.GetIndex();
                try
                {
                    if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN) & gtSchalter.bBemCheckAus == false)
                    {
                        GuiCallbacks.ESP_OptSchritt_Click(ref Index);
                    }
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Calls ESP_Weiterleitung_Grafik when an Einzel option gains focus. The option's index is
        /// read but not passed on.
        /// </summary>
        private void optSprossenEinzel_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Weiterleitung_Grafik();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// The three Gebilde options share ESP_OptGebildeAktion_Klick and differ only in a fixed
        /// index: 0 here, 1 for optGebBogen and 2 for optGebKorbbogen. Only the option that becomes
        /// checked forwards.
        /// </summary>
        private void optGebLinie_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            if (((RadioButton)eventSender).Checked)
            {
                try
                {
                    short Index = 0;
                    // The && operator tests bBemCheckAus first, so Modul_Initialisiert is not
                    // called at all while that flag is set.
                    if (!(gtSchalter.bBemCheckAus) && Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                    {
                        GuiCallbacks.ESP_OptGebildeAktion_Klick(ref Index);
                    }
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Same pattern as optGebLinie, sending index 1.
        /// </summary>
        private void optGebBogen_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            if (((RadioButton)eventSender).Checked)
            {
                try
                {
                    short Index = 1;
                    if (!(gtSchalter.bBemCheckAus) && Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                    {
                        GuiCallbacks.ESP_OptGebildeAktion_Klick(ref Index);
                    }
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Same pattern as optGebLinie, sending index 2.
        /// </summary>
        private void optGebKorbbogen_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            if (((RadioButton)eventSender).Checked)
            {
                try
                {
                    short Index = 2;
                    if (!(gtSchalter.bBemCheckAus) && Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                    {
                        GuiCallbacks.ESP_OptGebildeAktion_Klick(ref Index);
                    }
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }
        #endregion

        #region Picture
        #region picSprossen
        /// <summary>
        /// Takes no event arguments. When called, it forwards to ESP_SitzEcke_GotFokus under the
        /// usual module check.
        /// </summary>
        private void picSprossen_GotFocus()
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_SitzEcke_GotFokus();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Receives the key code and modifier by reference and hands them to ESP_SitzEcke_KeyDown
        /// as Shift then KeyCode. Because both are ref parameters, changes the callback makes flow
        /// back to the caller.
        /// </summary>
        private void picSprossen_KeyDown(ref int KeyCode, ref short Shift)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_SitzEcke_KeyDown(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Counterpart of picSprossen_GotFocus; it forwards to ESP_SitzEcke_LostFokus.
        /// </summary>
        private void picSprossen_LostFocus()
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_SitzEcke_LostFokus();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Repaints through ESP_Paint_PicSprossen. The Graphics object from eventArgs is not passed
        /// to the callback.
        /// </summary>
        private void picSprossen_Paint(System.Object eventSender, System.Windows.Forms.PaintEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_Paint_PicSprossen();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion
        #endregion

        #region ListenKopf
        private void lkSprossen_Click(object sender, EventArgs e)
        {
            try
            {
                // Debounce for the list header: a click is forwarded only if more than 0.5 seconds
                // have passed since the last accepted one. DateAndTime.Timer counts seconds since
                // midnight, so a stored time later than the current one means midnight has passed
                // and the click is accepted.
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN) && KlickPauseVorbei(meKlickZeit))
                {
                    short ListNr, p = 0;
                    // The time is stored before the Tag is parsed, so a click whose Tag fails to
                    // parse still starts a new pause.
                    meKlickZeit = Convert.ToSingle(DateAndTime.Timer);

                    // The header's Tag must hold a whole number. Otherwise short.Parse throws, and
                    // the catch routes the error to ALLG_ProgrammEndeBeiFehler.
                    ListNr = short.Parse((string)((Controls.ListenKopf)sender).Tag);
                    // Entry 6 additionally calls ESP_SetzeEditAufAnzahl before the selection
                    // below.
                    if (ListNr == 6)
                    {
                        GuiCallbacks.ESP_SetzeEditAufAnzahl();
                    }
                    // The selection number is ListNr + 8 - 1, that is ListNr + 7. For example, Tag
                    // 1 gives 8 and Tag 6 gives 13.
                    p = 8;
                    GuiCallbacks.Sprossen_Auswahl((short)(ListNr + p - 1));
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region Command
        #region cmdSprossenLage
        /// <summary>
        /// Both Lage buttons share this handler. The sender's index, 0 or 1, is passed by reference
        /// to ESP_cmdSprossenLage.
        /// </summary>
        private void cmdSprossenLage_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_cmdSprossenLage(ref Index);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #region cmdSprossenBorder
        /// <summary>
        /// Both Ecke buttons share this handler. The sender's index, 0 or 1, is passed by reference
        /// to ESP_cmdSprossenEcke.
        /// </summary>
        private void cmdSprossenEcke_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            short Index = eventSender.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_cmdSprossenEcke(ref Index);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion
        #endregion

        #region ListView
        /// <summary>
        /// Looks up the clicked column and acts only for the first one, index 0, by calling
        /// ESP_ListView_AlleSelektieren. Clicks on any other column do nothing.
        /// </summary>
        private void livSprossen_ColumnClick(object eventSender, ColumnClickEventArgs eventArgs)
        {
            ColumnHeader ColumnHeader = livSprossen.Columns[eventArgs.Column];
            try
            {
                if (ColumnHeader.Index == 0)
                {
                    if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                    {
                        GuiCallbacks.ESP_ListView_AlleSelektieren();
                    }
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        private void livSprossen_DoubleClick(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    // DoubleClick carries no coordinates, so the current cursor position is
                    // converted from screen to list-view client coordinates. The sender must be a
                    // ListView for this cast to succeed.
                    System.Drawing.Point p = ((ListView)eventSender).PointToClient(Cursor.Position);
                    GuiCallbacks.ESP_ListView_DBLCLICK(p);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reports focus entering the list view to ESP_ListView_GotFokus.
        /// </summary>
        private void livSprossen_Enter(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_GotFokus();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Forwards the key and modifier state by reference to ESP_ListView_KeyDown. Values written
        /// back are not applied to eventArgs.
        /// </summary>
        private void livSprossen_KeyDown(object eventSender, KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_KeyDown(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same conversion as on key down, sent to ESP_ListView_KeyUp.
        /// </summary>
        private void livSprossen_KeyUp(object eventSender, KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_KeyUp(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reports focus leaving the list view to ESP_ListView_LostFokus.
        /// </summary>
        private void livSprossen_Leave(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_LostFokus();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Forwards a mouse release to ESP_ListView_MouseUp without button or position.
        /// </summary>
        private void livSprossen_MouseUp(object eventSender, MouseEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_MouseUp();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Unlike ediSprossen_Validating, the write-back sits outside the module check. When the
        /// module is not initialised, Cancel keeps its incoming value, so the outcome is the same.
        /// </summary>
        private void livSprossen_Validating(object eventSender, CancelEventArgs eventArgs)
        {
            bool Cancel = eventArgs.Cancel;
            try
            {
                if (Callbacks.Modul_Initialisiert((short)Modul.SPROSSEN))
                {
                    GuiCallbacks.ESP_ListView_Validate(ref Cancel);
                }
                eventArgs.Cancel = Cancel;
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }
        #endregion

        #endregion

        #region Handles
        /// <summary>
        /// Attached in InitializeComponent, so it runs when the page first loads, after the
        /// constructor has finished.
        /// </summary>
        private void TabPage_6_Load(object sender, EventArgs e)
        {
            // Edit and F1 handlers are attached recursively both to this page's own controls and
            // to the shared panel, and this step runs even in design mode.
            this.ProcessControls(this.Controls);
            this.ProcessControls(DockablePanel.DockablePanelProxy.Instance.Sprossen.Controls);

            // The remaining subscriptions are runtime only. Each one has a matching removal in
            // Dispose, and the two lists must be kept in step.
            if (this.DesignMode == false)
            {
                livSprossen.ColumnClick += livSprossen_ColumnClick;
                livSprossen.DoubleClick += livSprossen_DoubleClick;
                livSprossen.Enter += livSprossen_Enter;
                livSprossen.KeyDown += livSprossen_KeyDown;
                livSprossen.KeyUp += livSprossen_KeyUp;
                livSprossen.Leave += livSprossen_Leave;
                livSprossen.MouseUp += livSprossen_MouseUp;
                livSprossen.Validating += livSprossen_Validating;
                picSprossen.Paint += picSprossen_Paint;
                cmdSprossenOk(0).Click += cmdSprossenOk_Click;
                cmdSprossenOk(1).Click += cmdSprossenOk_Click;
                cmdSprossenEcke(0).Click += cmdSprossenEcke_Click;
                cmdSprossenEcke(1).Click += cmdSprossenEcke_Click;
                cmdSprossenLage(0).Click += cmdSprossenLage_Click;
                cmdSprossenLage(1).Click += cmdSprossenLage_Click;
                optGebLinie.CheckedChanged += optGebLinie_CheckedChanged;
                optGebBogen.CheckedChanged += optGebBogen_CheckedChanged;
                optGebKorbbogen.CheckedChanged += optGebKorbbogen_CheckedChanged;

                for (short i = 0; i <= 3; i++)
                {
                    chkSprossen(i).CheckStateChanged += this.chkSprossen_CheckStateChanged;
                }

                for (short i = 0; i <= 7; i++)
                {
                    this.optSprossenEinzel(i).CheckedChanged += this.optSprossenEinzel_CheckedChanged;
                }

                for (short i = 0; i <= 3; i++)
                {
                    optSprossenY(i).CheckedChanged += optSprossenY_CheckedChanged;
                    optSprossenY(i).Enter += optSprossenY_Enter;
                    optSprossenY(i).KeyDown += optSprossenY_KeyDown;
                }
                lkSprossen.Click += lkSprossen_Click;
            }
        }
        #endregion

        /// <summary>
        /// Walks a control tree depth first and attaches the six ediSprossen handlers to text boxes
        /// whose name starts with ediSprossen, and the F1 click handler to buttons whose name
        /// starts with cmdF1. Calling it twice on the same tree attaches each handler twice, so
        /// every event would be forwarded twice.
        /// </summary>
        private void ProcessControls(Control.ControlCollection ctrls)
        {
            foreach (Control obj in ctrls)
            {
                // The exact type comparison matches only plain TextBox and Button. A control of a
                // derived type is not wired even when its name matches.
                if (obj.GetType() == typeof(TextBox))
                {
                    TextBox ctrl = (TextBox)obj;
                    if (ctrl.Name.StartsWith("ediSprossen"))
                    {
                        ctrl.Enter += ediSprossen_Enter;
                        ctrl.TextChanged += ediSprossen_TextChanged;
                        ctrl.KeyDown += ediSprossen_KeyDown;
                        ctrl.KeyUp += ediSprossen_KeyUp;
                        ctrl.KeyPress += ediSprossen_KeyPress;
                        ctrl.Validating += ediSprossen_Validating;
                    }
                }
                else if (obj.GetType() == typeof(Button))
                {
                    Button ctrl = (Button)obj;
                    if (ctrl.Name.StartsWith("cmdF1"))
                    {
                        ctrl.Click += cmdF1Sprossen_Click;
                    }
                }

                // Recurses into every control's children, so fields nested in group boxes on the
                // panel are reached. A control without children only contributes an empty
                // collection.
                ProcessControls(obj.Controls);
            }
        }

        /// <summary>
        /// Reverse of ProcessControls: it walks the same tree with the same type and name tests and
        /// removes the handlers that ProcessControls added.
        /// </summary>
        private void UnprocessControls(Control.ControlCollection ctrls)
        {
            foreach (Control obj in ctrls)
            {
                if (obj.GetType() == typeof(TextBox) && obj.Name.StartsWith("ediSprossen"))
                {
                    TextBox ctrl = (TextBox)obj;
                    ctrl.Enter -= ediSprossen_Enter;
                    ctrl.TextChanged -= ediSprossen_TextChanged;
                    ctrl.KeyDown -= ediSprossen_KeyDown;
                    ctrl.KeyUp -= ediSprossen_KeyUp;
                    ctrl.KeyPress -= ediSprossen_KeyPress;
                    ctrl.Validating -= ediSprossen_Validating;
                }
                else if (obj.GetType() == typeof(Button) && obj.Name.StartsWith("cmdF1"))
                {
                    ((Button)obj).Click -= cmdF1Sprossen_Click;
                }

                UnprocessControls(obj.Controls);
            }
        }

        /// <summary>
        /// Gives the canvas helper the first chance to handle Tab, so focus can step over the
        /// canvas. Only when the helper returns false does the base class handle Tab as usual.
        /// </summary>
        protected override bool ProcessTabKey(bool forward)
        {
            return Telbetra.Construction.Design.Controls.Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
        }

        #region Vom Designer generiert
        /// <summary>
        /// Creates the canvas with a K3Tec drawing area when
        /// gtSchalter.bK3Tec_Sprossenzeichnungsfenster is set, together with its mouse, key and
        /// view event interfaces, and with a VB drawing area otherwise. Drawing-area setup and
        /// BeginInit/EndInit are skipped when DrawingArea is null. The method also adds the canvas
        /// to the page and attaches the Load handler.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            if (gtSchalter.bK3Tec_Sprossenzeichnungsfenster == true)
            {
                Canvas = new Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.K3TecDrawingArea, true, true);
                Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
                Canvas.SetK3TecKeyEventInterface(new K3TecKeyEvents());
                Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
            }
            else
            {
                Canvas = new Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.VbDrawingArea, true, true);
            }
            if (Canvas.DrawingArea != null)
            {
                ((System.ComponentModel.ISupportInitialize)Canvas.DrawingArea).BeginInit();
            }
            Canvas.SuspendLayout();
            this.SuspendLayout();
            // 
            // Canvas
            // 
            Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
            if (Canvas.DrawingArea != null)
            {
                Canvas.DrawingArea.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                | System.Windows.Forms.AnchorStyles.Left)
                | System.Windows.Forms.AnchorStyles.Right)));
                Canvas.DrawingArea.BackColor = System.Drawing.Color.White;
                Canvas.DrawingArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
                Canvas.DrawingArea.Cursor = System.Windows.Forms.Cursors.Default;
                Canvas.DrawingArea.DragIcon = null;
                Canvas.DrawingArea.DrawStyle = DashStyle.Solid;
                Canvas.DrawingArea.DrawWidth = 1;
                Canvas.DrawingArea.Location = new System.Drawing.Point(5, 5);
                Canvas.DrawingArea.MouseIcon = System.Windows.Forms.Cursors.Default;
                Canvas.DrawingArea.Name = "DrawingArea";
                Canvas.DrawingArea.PointOfOrigin = new System.Drawing.Point(0, 0);
                Canvas.DrawingArea.Selectable = false;
                Canvas.DrawingArea.Size = new System.Drawing.Size(774, 402);
                Canvas.DrawingArea.TabIndex = 0;
                Canvas.DrawingArea.TabStop = false;
                Canvas.DrawingArea.Tag = "";
                Canvas.DrawingArea.TransformActive = false;
                Canvas.DrawingArea.TransformOriginX = 0.0;
                Canvas.DrawingArea.TransformOriginY = 0.0;
                Canvas.DrawingArea.TransformScaleFactorFloat = 1f;
            }
            Canvas.HelpBar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                | System.Windows.Forms.AnchorStyles.Right));
            Canvas.HelpBar.BackColor = System.Drawing.SystemColors.Control;
            Canvas.HelpBar.Cursor = System.Windows.Forms.Cursors.Default;
            Canvas.HelpBar.ForeColor = System.Drawing.SystemColors.WindowText;
            Canvas.HelpBar.Location = new System.Drawing.Point(5, 411);
            Canvas.HelpBar.Name = "HelpBar";
            Canvas.HelpBar.Rows = 4;
            Canvas.HelpBar.Size = new System.Drawing.Size(774, 56);
            Canvas.HelpBar.TabIndex = 1;
            Canvas.HelpBar.TabStop = false;
            Canvas.Location = new System.Drawing.Point(0, 0);
            Canvas.Name = "Canvas";
            Canvas.ShowHelp = true;
            Canvas.Size = new System.Drawing.Size(784, 472);
            Canvas.TabIndex = 0;
            // 
            // TabPage_6
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(Canvas);
            this.Name = "TabPage_6";
            this.Size = new System.Drawing.Size(784, 472);
            this.Load += TabPage_6_Load;
            if (Canvas.DrawingArea != null)
            {
                ((System.ComponentModel.ISupportInitialize)Canvas.DrawingArea).EndInit();
            }
            Canvas.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
