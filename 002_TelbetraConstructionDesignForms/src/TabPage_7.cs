/*
 * Builds the glazing tab page, tab 7, whose drawing Canvas it creates itself while every glass
 * list, edit box, option button and picture it exposes belongs to the Fuellungen panel of the
 * DockablePanelProxy singleton. The lifecycle runs in a fixed order: the constructor builds and
 * sizes the Canvas, Initialize sets up the header images and wires the shared Canvas handlers, and
 * the Load event wires this page's own handlers to the panel controls. Every UI handler does the
 * same thing: it forwards the event and its index, key or point to GuiCallbacks, but only once
 * Callbacks.Modul_Initialisiert(700) returns true, and it passes any exception to
 * GuiCallbacks.ALLG_ProgrammEndeBeiFehler. Dispose removes the handlers that Initialize and Load
 * added. The indexed accessor methods turn the numbered control properties into array-style
 * lookups for that callback code.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Tab page number 7, passed to the TabPageData base constructor. It owns only the Canvas and
    /// the click timestamp. All other controls are read through the singleton panel on each access,
    /// so they stay the same objects no matter how many times this page is built or thrown away.
    /// </summary>
    public class TabPage_7 : TabPageData
    {
        /// <summary>
        /// Value of DateAndTime.Timer, in seconds since midnight, at the last header click that was
        /// accepted. lkGlas_Click passes it to KlickPauseVorbei, which decides whether enough time
        /// has passed for the next click to count.
        /// </summary>
        private float meKlickZeit;
        /// <summary>
        /// Disposed in Dispose only when disposing is true and the field is non-null.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Created in InitializeComponent before anything else reads it. Initialize, Dispose,
        /// GetCanvas and ProcessTabKey all dereference it with no null check, so it must never be
        /// replaced with null.
        /// </summary>
        public Canvas Canvas;

        /// <summary>
        /// Runs InitializeComponent first, because the K3Tec check and the later layout both need
        /// the Canvas. It then sets Dock, Size and Name, which overwrite the 784x472 size and the
        /// "TabPage_7" name set there. The final name is "conFuellungen" and the docked size is
        /// 1002x618.
        /// </summary>
        public TabPage_7()
            : base(7)
        {
            InitializeComponent();
            // Extra K3Tec styles are added only when the Canvas reports that it is a K3Tec canvas.
            // This follows from the bK3Tec_Fuellungszeichnungsfenster switch that
            // InitializeComponent read.
            if (Canvas.IsK3Tec())
                AddK3TecStyles();
            // Suspending and resuming layout around the four property sets means the control is
            // laid out only once. ResumeLayout(false) does not force an immediate layout pass.
            SuspendLayout();
            Dock = DockStyle.Fill;
            Location = new Point(3, 3);
            Name = "conFuellungen";
            Size = new Size(1002, 618);
            TabIndex = 0;
            ResumeLayout(false);
        }

        /// <summary>
        /// Skipped entirely in design mode, so the designer never touches the singleton panel or
        /// the shared EventHandlers. At run time it adds handlers to HelpBar, DrawingArea and the
        /// page itself, and Dispose removes exactly these. Calling it twice would add each handler
        /// twice, and Dispose removes only one copy.
        /// </summary>
        public override void Initialize()
        {
            if (!DesignMode)
            {
                // The image list must be assigned before ImageSetzen, because the slot numbers
                // given there refer to images in DesignPanel.imlProg. The header slots set are 1,
                // 3, 4, 5, 6 and 8. These are the same Tag values that lkGlas_Click parses.
                lkGlas.Imageliste = DesignPanel.imlProg;
                lkGlas.ImageSetzen(1, 46);
                lkGlas.ImageSetzen(3, 40);
                lkGlas.ImageSetzen(4, 41);
                lkGlas.ImageSetzen(5, 42);
                lkGlas.ImageSetzen(6, 43);
                lkGlas.ImageSetzen(8, 39);
                lkGlas.ToolTipDelegate = Public60.gdelTextHolen;
                // Runs after the images and the tooltip delegate are in place, so it evaluates the
                // header's Tag against a complete setup.
                lkGlas.TagAuswerten();
                Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
                Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;
                // DrawingArea can be null depending on the canvas type built in
                // InitializeComponent, so its ten handlers are added only when it exists. HelpBar
                // is used without this check.
                if (Canvas.DrawingArea != null)
                {
                    Canvas.DrawingArea.Click += EventHandlers.picMassbild_Click;
                    Canvas.DrawingArea.DoubleClick += EventHandlers.picMassbild_DoubleClick;
                    Canvas.DrawingArea.MouseDown += EventHandlers.picMassbild_MouseDown;
                    Canvas.DrawingArea.MouseMove += EventHandlers.picMassbild_MouseMove;
                    Canvas.DrawingArea.MouseUp += EventHandlers.picMassbild_MouseUp;
                    Canvas.DrawingArea.KeyDown += EventHandlers.picMassbild_KeyDown;
                    Canvas.DrawingArea.Paint += EventHandlers.picMassbild_Paint;
                    Canvas.DrawingArea.DragDrop += EventHandlers.picMassbild_DragDrop;
                    Canvas.DrawingArea.DragOver += EventHandlers.picMassbild_DragOver;
                    Canvas.DrawingArea.GotFocus += EventHandlers.picMassbild_GotFocus;
                }
                // The page's own MouseMove goes to the shared property handler. Dispose removes it
                // again.
                MouseMove += EventHandlers.EventPropertiesMouseMove;
            }
        }

        /// <summary>
        /// Like every control property below, this getter returns the control held by the
        /// Fuellungen panel of the DockablePanelProxy singleton each time it is read. Nothing is
        /// cached here, so callers always see the panel's current control.
        /// </summary>
        public Telbetra.Construction.Design.Controls.ListenKopf lkGlas
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lkGlas; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasVerbund
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasVerbund; }
        }

        public System.Windows.Forms.Panel panGlasDaten
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.panGlasDaten; }
        }

        public System.Windows.Forms.GroupBox rahGlasAufbau
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.rahGlasAufbau; }
        }

        public System.Windows.Forms.GroupBox rahGlasEinfg
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.rahGlasEinfg; }
        }

        public System.Windows.Forms.GroupBox rahGlasPaket
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.rahGlasPaket; }
        }

        /// <summary>
        /// The numbered properties here and below (cmdF1Glas0 to 5, lblGlasAufbau0 to 8, lblGlas0
        /// to 10, ediGlas0 to 7, optGlasPaket0 to 2, optGlasEinfg0 to 1, imgGlasInfo0 to 11) give
        /// the controls that the indexed methods further down look up by number.
        /// </summary>
        public System.Windows.Forms.Button cmdF1Glas0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas0; }
        }

        public System.Windows.Forms.Button cmdF1Glas1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas1; }
        }

        public System.Windows.Forms.Button cmdF1Glas2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas2; }
        }

        public System.Windows.Forms.Button cmdF1Glas3
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas3; }
        }

        public System.Windows.Forms.Button cmdF1Glas4
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas4; }
        }

        public System.Windows.Forms.Button cmdF1Glas5
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdF1Glas5; }
        }

        public System.Windows.Forms.Label lblGlasAufbau0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau0; }
        }

        public System.Windows.Forms.Label lblGlasAufbau1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau1; }
        }

        public System.Windows.Forms.Label lblGlasAufbau2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau2; }
        }

        public System.Windows.Forms.Label lblGlasAufbau3
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau3; }
        }

        public System.Windows.Forms.Label lblGlasAufbau4
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau4; }
        }

        public System.Windows.Forms.Label lblGlasAufbau5
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau5; }
        }

        public System.Windows.Forms.Label lblGlasAufbau6
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau6; }
        }

        public System.Windows.Forms.Label lblGlasAufbau7
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau7; }
        }

        public System.Windows.Forms.Label lblGlasAufbau8
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlasAufbau8; }
        }

        public System.Windows.Forms.Label lblGlas0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas0; }
        }

        public System.Windows.Forms.Label lblGlas1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas1; }
        }

        public System.Windows.Forms.Label lblGlas2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas2; }
        }

        public System.Windows.Forms.Label lblGlas3
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas3; }
        }

        public System.Windows.Forms.Label lblGlas4
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas4; }
        }

        public System.Windows.Forms.Label lblGlas5
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas5; }
        }

        public System.Windows.Forms.Label lblGlas6
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas6; }
        }

        public System.Windows.Forms.Label lblGlas7
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas7; }
        }

        public System.Windows.Forms.Label lblGlas8
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas8; }
        }

        public System.Windows.Forms.Label lblGlas9
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas9; }
        }

        public System.Windows.Forms.Label lblGlas10
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.lblGlas10; }
        }

        public System.Windows.Forms.TextBox ediGlas0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas0; }
        }

        public System.Windows.Forms.TextBox ediGlas1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas1; }
        }

        public System.Windows.Forms.TextBox ediGlas2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas2; }
        }

        public System.Windows.Forms.TextBox ediGlas3
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas3; }
        }

        public System.Windows.Forms.TextBox ediGlas4
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas4; }
        }

        public System.Windows.Forms.TextBox ediGlas5
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas5; }
        }

        public System.Windows.Forms.TextBox ediGlas6
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas6; }
        }

        public System.Windows.Forms.TextBox ediGlas7
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.ediGlas7; }
        }

        public System.Windows.Forms.RadioButton optGlasPaket0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.optGlasPaket0; }
        }

        public System.Windows.Forms.RadioButton optGlasPaket1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.optGlasPaket1; }
        }

        public System.Windows.Forms.RadioButton optGlasPaket2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.optGlasPaket2; }
        }

        public System.Windows.Forms.RadioButton optGlasEinfg0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.optGlasEinfg0; }
        }

        public System.Windows.Forms.RadioButton optGlasEinfg1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.optGlasEinfg1; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo0
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo0; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo1
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo1; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo2
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo2; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo3
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo3; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo4
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo4; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo5
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo5; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo6
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo6; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo7
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo7; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo8
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo8; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo9
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo9; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo10
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo10; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo11
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.imgGlasInfo11; }
        }

        /// <summary>
        /// Glass list on the panel. Its eight event handlers are added in TabPage_7_Load and
        /// removed in Dispose. Load also sets its small image list to DesignPanel.imlProg.
        /// </summary>
        public Telbetra.Construction.Design.Controls.ListView livGlas
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.livGlas; }
        }

        public System.Windows.Forms.Button cmdGlasEinfg
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.cmdGlasEinfg; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox picGlasDaten
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.picGlasDaten; }
        }

        public Telbetra.Construction.Design.Controls.PictureBox picGlasModell
        {
            get { return Singleton<DockablePanelProxy>.Instance.Fuellungen.picGlasModell; }
        }

        /// <summary>
        /// Returns the Canvas built in InitializeComponent, so base-class code can reach this
        /// page's drawing surface.
        /// </summary>
        public override Canvas GetCanvas()
        {
            return Canvas;
        }

        /// <summary>
        /// The IsDisposed check makes a second call do nothing. Each removal undoes an addition
        /// from Initialize (Canvas and MouseMove) or from TabPage_7_Load (panel controls). The
        /// empty catch means a failure partway through stops any further removals without reporting
        /// the error. The finally block always calls base.Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!IsDisposed)
            {
                try
                {
                    Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
                    Canvas.HelpBar.Paint -= EventHandlers.picHilfe_Paint;
                    // Mirrors the null check in Initialize. When DrawingArea is absent, no
                    // handlers were added to it.
                    if (Canvas.DrawingArea != null)
                    {
                        Canvas.DrawingArea.Click -= EventHandlers.picMassbild_Click;
                        Canvas.DrawingArea.DoubleClick -= EventHandlers.picMassbild_DoubleClick;
                        Canvas.DrawingArea.MouseDown -= EventHandlers.picMassbild_MouseDown;
                        Canvas.DrawingArea.MouseMove -= EventHandlers.picMassbild_MouseMove;
                        Canvas.DrawingArea.MouseUp -= EventHandlers.picMassbild_MouseUp;
                        Canvas.DrawingArea.KeyDown -= EventHandlers.picMassbild_KeyDown;
                        Canvas.DrawingArea.Paint -= EventHandlers.picMassbild_Paint;
                        Canvas.DrawingArea.DragDrop -= EventHandlers.picMassbild_DragDrop;
                        Canvas.DrawingArea.DragOver -= EventHandlers.picMassbild_DragOver;
                        Canvas.DrawingArea.GotFocus -= EventHandlers.picMassbild_GotFocus;
                    }
                    MouseMove -= EventHandlers.EventPropertiesMouseMove;
                    // The components container is released only on an explicit dispose (disposing
                    // true), not when disposal comes from a finalizer.
                    if (disposing && components != null)
                        components.Dispose();
                    // Matches the design-mode check in Load. In design mode the panel handlers
                    // were never added, so removing them is skipped as well.
                    if (!DesignMode)
                    {
                        livGlas.ColumnClick -= livGlas_ColumnClick;
                        livGlas.DoubleClick -= livGlas_DoubleClick;
                        livGlas.Enter -= livGlas_Enter;
                        livGlas.KeyDown -= livGlas_KeyDown;
                        livGlas.KeyUp -= livGlas_KeyUp;
                        livGlas.Leave -= livGlas_Leave;
                        livGlas.MouseUp -= livGlas_MouseUp;
                        livGlas.Validating -= livGlas_Validating;
                        // The radio buttons are reached through the index methods. An index
                        // outside their range would return null and throw here, and the empty
                        // catch would swallow that.
                        optGlasEinfg(0).CheckedChanged -= optGlasEinfg_CheckedChanged;
                        optGlasEinfg(1).CheckedChanged -= optGlasEinfg_CheckedChanged;
                        optGlasPaket(0).CheckedChanged -= optGlasPaket_CheckedChanged;
                        optGlasPaket(1).CheckedChanged -= optGlasPaket_CheckedChanged;
                        optGlasPaket(2).CheckedChanged -= optGlasPaket_CheckedChanged;
                        cmdGlasEinfg.Click -= cmdGlasEinfg_Click;
                        lkGlas.Click -= lkGlas_Click;
                        picGlasModell.Paint -= picGlasModell_Paint;
                        picGlasDaten.Paint -= picGlasDaten_Paint;
                        // Walks the whole panel control tree and removes the edit-box and
                        // F1-button handlers from every TextBox and Button. Removing a handler
                        // that was never added has no effect on a C# event.
                        UnprocessControls(Singleton<DockablePanelProxy>.Instance.Fuellungen.Controls);
                    }
                }
                catch
                {
                }
                finally
                {
                    // base.Dispose runs even when a removal above throws, so the control itself is
                    // always released.
                    base.Dispose(disposing);
                }
            }
        }

        /// <summary>
        /// Maps an index to the matching cmdF1Glas property, for example 2 to cmdF1Glas2. Any index
        /// outside 0 to 5 returns null. The other index methods below work the same way over their
        /// own ranges.
        /// </summary>
        public Button cmdF1Glas(int index)
        {
            Button c = null;
            switch (index)
            {
                case 0:
                    c = cmdF1Glas0;
                    break;
                case 1:
                    c = cmdF1Glas1;
                    break;
                case 2:
                    c = cmdF1Glas2;
                    break;
                case 3:
                    c = cmdF1Glas3;
                    break;
                case 4:
                    c = cmdF1Glas4;
                    break;
                case 5:
                    c = cmdF1Glas5;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Valid indexes are 0 to 2. Load and Dispose use all three to add and remove the Paket
        /// handlers.
        /// </summary>
        public RadioButton optGlasPaket(int index)
        {
            RadioButton c = null;
            switch (index)
            {
                case 0:
                    c = optGlasPaket0;
                    break;
                case 1:
                    c = optGlasPaket1;
                    break;
                case 2:
                    c = optGlasPaket2;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Valid indexes are 0 to 8. Any other value returns null.
        /// </summary>
        public Label lblGlasAufbau(int index)
        {
            Label c = null;
            switch (index)
            {
                case 0:
                    c = lblGlasAufbau0;
                    break;
                case 1:
                    c = lblGlasAufbau1;
                    break;
                case 2:
                    c = lblGlasAufbau2;
                    break;
                case 3:
                    c = lblGlasAufbau3;
                    break;
                case 4:
                    c = lblGlasAufbau4;
                    break;
                case 5:
                    c = lblGlasAufbau5;
                    break;
                case 6:
                    c = lblGlasAufbau6;
                    break;
                case 7:
                    c = lblGlasAufbau7;
                    break;
                case 8:
                    c = lblGlasAufbau8;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Valid indexes are 0 to 11, matching the twelve imgGlasInfo properties. Any other value
        /// returns null.
        /// </summary>
        public Telbetra.Construction.Design.Controls.PictureBox imgGlasInfo(int index)
        {
            Telbetra.Construction.Design.Controls.PictureBox c = null;
            switch (index)
            {
                case 0:
                    c = imgGlasInfo0;
                    break;
                case 1:
                    c = imgGlasInfo1;
                    break;
                case 2:
                    c = imgGlasInfo2;
                    break;
                case 3:
                    c = imgGlasInfo3;
                    break;
                case 4:
                    c = imgGlasInfo4;
                    break;
                case 5:
                    c = imgGlasInfo5;
                    break;
                case 6:
                    c = imgGlasInfo6;
                    break;
                case 7:
                    c = imgGlasInfo7;
                    break;
                case 8:
                    c = imgGlasInfo8;
                    break;
                case 9:
                    c = imgGlasInfo9;
                    break;
                case 10:
                    c = imgGlasInfo10;
                    break;
                case 11:
                    c = imgGlasInfo11;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Only 0 and 1 are valid. Load and Dispose call both.
        /// </summary>
        public RadioButton optGlasEinfg(int index)
        {
            RadioButton c = null;
            switch (index)
            {
                case 0:
                    c = optGlasEinfg0;
                    break;
                case 1:
                    c = optGlasEinfg1;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Valid indexes are 0 to 7. ediGlas_KeyUp uses this to find the box that raised the event,
        /// from that box's own index.
        /// </summary>
        public TextBox ediGlas(int index)
        {
            TextBox c = null;
            switch (index)
            {
                case 0:
                    c = ediGlas0;
                    break;
                case 1:
                    c = ediGlas1;
                    break;
                case 2:
                    c = ediGlas2;
                    break;
                case 3:
                    c = ediGlas3;
                    break;
                case 4:
                    c = ediGlas4;
                    break;
                case 5:
                    c = ediGlas5;
                    break;
                case 6:
                    c = ediGlas6;
                    break;
                case 7:
                    c = ediGlas7;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Valid indexes are 0 to 10. Any other value returns null.
        /// </summary>
        public Label lblGlas(int index)
        {
            Label c = null;
            switch (index)
            {
                case 0:
                    c = lblGlas0;
                    break;
                case 1:
                    c = lblGlas1;
                    break;
                case 2:
                    c = lblGlas2;
                    break;
                case 3:
                    c = lblGlas3;
                    break;
                case 4:
                    c = lblGlas4;
                    break;
                case 5:
                    c = lblGlas5;
                    break;
                case 6:
                    c = lblGlas6;
                    break;
                case 7:
                    c = lblGlas7;
                    break;
                case 8:
                    c = lblGlas8;
                    break;
                case 9:
                    c = lblGlas9;
                    break;
                case 10:
                    c = lblGlas10;
                    break;
            }
            return c;
        }

        /// <summary>
        /// Handles a click on the glass list header. The click is ignored unless the module is
        /// initialized and KlickPauseVorbei accepts the stored time; the time is refreshed only
        /// when the click is accepted. The sender's Tag must be a numeric string, otherwise
        /// short.Parse throws and the catch takes over.
        /// </summary>
        private void lkGlas_Click(object sender, EventArgs e)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700) && KlickPauseVorbei(meKlickZeit))
                {
                    meKlickZeit = Convert.ToSingle(DateAndTime.Timer);
                    short vnIndex;
                    short nAnzahl = 0;
                    vnIndex = short.Parse((string) ((ListenKopf) sender).Tag);
                    // Tag 1 always selects filling 35. Every other tag is shifted by 5: the value
                    // passed is vnIndex - 3 + 8. For example, Tag "3" gives 8, "4" gives 9, and
                    // "8" gives 13.
                    if (vnIndex == 1)
                    {
                        nAnzahl = 35;
                        GuiCallbacks.Fuellung_Auswahl(nAnzahl);
                    }
                    else
                    {
                        nAnzahl = 8;
                        GuiCallbacks.Fuellung_Auswahl((short) (vnIndex - 3 + nAnzahl));
                    }
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Fires on every text change in an ediGlas box, programmatic changes included. It passes
        /// the box's index by reference to GLS_Edit_Change.
        /// </summary>
        private void ediGlas_TextChanged(object eventSender, EventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_Change(ref Index);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Tells the glass edit logic which box gained focus, using the index from GetIndex.
        /// </summary>
        private void ediGlas_Enter(object eventSender, EventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_GotFokus(ref Index);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Converts the key to its integer code and the modifier state to a short through
        /// DesignPanel.Zusatztaste. Both are passed by reference, but any change the callback makes
        /// is not copied back into eventArgs.
        /// </summary>
        private void ediGlas_KeyDown(object eventSender, KeyEventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_KeyDown(ref Shift, ref KeyCode);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// The character goes to the callback as an integer by reference. If the result is 255 or
        /// less, it replaces the typed character. If the callback sets it to 0, Handled is set, so
        /// the keystroke never reaches the text box. Values above 255 leave the original character
        /// unchanged.
        /// </summary>
        private void ediGlas_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            int KeyAscii = Convert.ToInt32(eventArgs.KeyChar);
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_KeyPress(ref KeyAscii);
                if (KeyAscii <= 255)
                    eventArgs.KeyChar = Strings.Chr(KeyAscii);
                if (KeyAscii == 0)
                    eventArgs.Handled = true;
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reuses the key-down callback with Shift fixed at -1 instead of the real modifier state.
        /// Afterwards it runs DesignPanel.EingabeAnzahlPruefung on the box that raised the event.
        /// That box is looked up again through ediGlas(Index), so a sender whose index is outside 0
        /// to 7 would pass null.
        /// </summary>
        private void ediGlas_KeyUp(object eventSender, KeyEventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = -1;
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                {
                    GuiCallbacks.GLS_Edit_KeyDown(ref Shift, ref KeyCode);
                    DesignPanel.EingabeAnzahlPruefung(ediGlas(Index));
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Reports focus loss without an index. ProcessControls does not attach this handler in the
        /// code shown, and UnprocessControls removes it anyway.
        /// </summary>
        private void ediGlas_Leave(object eventSender, EventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_LostFokus();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// The current Cancel flag is copied, passed by reference, and written back. This lets
        /// GLS_Edit_Validate keep focus in the box by setting it to true. If the callback throws,
        /// the write-back is skipped and Cancel keeps its original value.
        /// </summary>
        private void ediGlas_Validating(object eventSender, CancelEventArgs eventArgs)
        {
            TextBox eventSenderTB = (TextBox) eventSender;
            bool Cancel = eventArgs.Cancel;
            short Index = eventSenderTB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Edit_Validate(ref Cancel);
                eventArgs.Cancel = Cancel;
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// CheckedChanged fires both for the button that was cleared and for the one that was set.
        /// Filtering on Checked makes GLS_OptEinfg run once per selection, with the newly selected
        /// index.
        /// </summary>
        private void optGlasEinfg_CheckedChanged(object eventSender, EventArgs eventArgs)
        {
            RadioButton eventSenderRB = (RadioButton) eventSender;
            if (eventSenderRB.Checked)
            {
                short Index = eventSenderRB.GetIndex();
                try
                {
                    // While the global bBemCheckAus switch is set, selection changes are not
                    // passed on. This lets other code change the option buttons without running
                    // the callback.
                    if (!Publicg.gtSchalter.bBemCheckAus && Callbacks.Modul_Initialisiert(700))
                        GuiCallbacks.GLS_OptEinfg(ref Index);
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Forwards the insert button click with no arguments. Any state the callback needs has to
        /// come from the panel controls themselves.
        /// </summary>
        private void cmdGlasEinfg_Click(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_CmdEinfg();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Shared by every Button whose name starts with "cmdF1", attached by ProcessControls. The
        /// button's index tells GLS_cmdF1 which one was pressed.
        /// </summary>
        private void cmdF1Glas_Click(object eventSender, EventArgs eventArgs)
        {
            Button eventSenderCB = (Button) eventSender;
            short Index = eventSenderCB.GetIndex();
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_cmdF1(Index);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same filter on Checked and the same bBemCheckAus check as optGlasEinfg_CheckedChanged.
        /// The selected package index goes to GLS_Toolbar_ModusArtikel.
        /// </summary>
        private void optGlasPaket_CheckedChanged(object eventSender, EventArgs eventArgs)
        {
            RadioButton eventSenderRB = (RadioButton) eventSender;
            if (eventSenderRB.Checked)
            {
                short Index = eventSenderRB.GetIndex();
                try
                {
                    if (!Publicg.gtSchalter.bBemCheckAus && Callbacks.Modul_Initialisiert(700))
                        GuiCallbacks.GLS_Toolbar_ModusArtikel(ref Index);
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
                }
            }
        }

        /// <summary>
        /// Looks up the clicked column through the base ListView. Only a click on the first column
        /// (index 0) reaches GLS_ListView_AlleSelektieren, with false as its argument. Clicks on
        /// other columns are ignored.
        /// </summary>
        private void livGlas_ColumnClick(object eventSender, ColumnClickEventArgs eventArgs)
        {
            ColumnHeader eventSenderCH = ((System.Windows.Forms.ListView) livGlas).Columns[eventArgs.Column];
            try
            {
                if (eventSenderCH.Index == 0)
                {
                    if (Callbacks.Modul_Initialisiert(700))
                        GuiCallbacks.GLS_ListView_AlleSelektieren(false);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Cursor.Position is in screen coordinates. PointToClient converts it to coordinates
        /// relative to the list, so GLS_ListView_DBLCLICK receives a point inside the list's own
        /// area.
        /// </summary>
        private void livGlas_DoubleClick(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                {
                    Point p = ((System.Windows.Forms.ListView) eventSender).PointToClient(Cursor.Position);
                    GuiCallbacks.GLS_ListView_DBLCLICK(p);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Tells the callback when the glass list gains focus. Its counterpart is livGlas_Leave.
        /// </summary>
        private void livGlas_Enter(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_GotFokus();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same key and modifier conversion as the edit boxes. Values changed by the callback are
        /// not copied back into eventArgs.
        /// </summary>
        private void livGlas_KeyDown(object eventSender, KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_KeyDown(ref Shift, ref KeyCode);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Unlike ediGlas_KeyUp, this passes the real modifier state from Zusatztaste and uses the
        /// list's own key-up callback.
        /// </summary>
        private void livGlas_KeyUp(object eventSender, KeyEventArgs eventArgs)
        {
            int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_KeyUp(ref Shift, ref KeyCode);
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Tells the callback when the glass list loses focus.
        /// </summary>
        private void livGlas_Leave(object eventSender, EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_LostFokus();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Mouse button and position are not passed on. GLS_ListView_MouseUp is called with no
        /// arguments.
        /// </summary>
        private void livGlas_MouseUp(object eventSender, MouseEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_MouseUp();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same copy-and-write-back of Cancel as ediGlas_Validating, so GLS_ListView_Validate can
        /// keep focus on the list.
        /// </summary>
        private void livGlas_Validating(object eventSender, CancelEventArgs eventArgs)
        {
            bool Cancel = eventArgs.Cancel;
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_ListView_Validate(ref Cancel);
                eventArgs.Cancel = Cancel;
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// The callback draws the model picture itself. The PaintEventArgs graphics are not passed
        /// on.
        /// </summary>
        private void picGlasModell_Paint(object eventSender, PaintEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Paint_Info();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Same pattern for the product data picture: GLS_Paint_ProduktDaten is called without the
        /// paint arguments.
        /// </summary>
        private void picGlasDaten_Paint(object eventSender, PaintEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert(700))
                    GuiCallbacks.GLS_Paint_ProduktDaten();
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
            }
        }

        /// <summary>
        /// Added to Load in InitializeComponent. The recursive scans run even in design mode, while
        /// the list, option, button and picture handlers are added only at run time. The Fuellungen
        /// panel is scanned as well as this page, because the edit boxes and F1 buttons live on
        /// that panel.
        /// </summary>
        private void TabPage_7_Load(object sender, EventArgs e)
        {
            ProcessControls(Controls);
            ProcessControls(Singleton<DockablePanelProxy>.Instance.Fuellungen.Controls);
            if (!DesignMode)
            {
                livGlas.ColumnClick += livGlas_ColumnClick;
                livGlas.DoubleClick += livGlas_DoubleClick;
                livGlas.Enter += livGlas_Enter;
                livGlas.KeyDown += livGlas_KeyDown;
                livGlas.KeyUp += livGlas_KeyUp;
                livGlas.Leave += livGlas_Leave;
                livGlas.MouseUp += livGlas_MouseUp;
                livGlas.Validating += livGlas_Validating;
                // The list shares the program image list used by the header, so image indexes in
                // list items point into DesignPanel.imlProg.
                livGlas.SmallImageList = DesignPanel.imlProg;
                optGlasEinfg(0).CheckedChanged += optGlasEinfg_CheckedChanged;
                optGlasEinfg(1).CheckedChanged += optGlasEinfg_CheckedChanged;
                optGlasPaket(0).CheckedChanged += optGlasPaket_CheckedChanged;
                optGlasPaket(1).CheckedChanged += optGlasPaket_CheckedChanged;
                optGlasPaket(2).CheckedChanged += optGlasPaket_CheckedChanged;
                cmdGlasEinfg.Click += cmdGlasEinfg_Click;
                lkGlas.Click += lkGlas_Click;
                picGlasModell.Paint += picGlasModell_Paint;
                picGlasDaten.Paint += picGlasDaten_Paint;
            }
        }

        /// <summary>
        /// Recursively visits every control under ctrls. The exact-type checks skip subclasses of
        /// TextBox and Button. A TextBox gets the edit handlers only if its name starts with
        /// "ediGlas"; a Button gets cmdF1Glas_Click only if its name starts with "cmdF1". Calling
        /// it twice on the same tree would attach each handler twice.
        /// </summary>
        private void ProcessControls(Control.ControlCollection ctrls)
        {
            foreach (Control ctrl in ctrls)
            {
                if (ctrl.GetType() == typeof (TextBox))
                {
                    TextBox txt = (TextBox) ctrl;
                    if (txt.Name.StartsWith("ediGlas"))
                    {
                        txt.Enter += ediGlas_Enter;
                        txt.TextChanged += ediGlas_TextChanged;
                        txt.KeyDown += ediGlas_KeyDown;
                        txt.KeyUp += ediGlas_KeyUp;
                        txt.KeyPress += ediGlas_KeyPress;
                        txt.Validating += ediGlas_Validating;
                    }
                }
                else if (ctrl.GetType() == typeof (Button))
                {
                    Button cmd = (Button) ctrl;
                    if (cmd.Name.Substring(0, 5) == "cmdF1")
                        cmd.Click += cmdF1Glas_Click;
                }
                // Recursion reaches controls nested inside group boxes and panels, such as the
                // option frames.
                ProcessControls(ctrl.Controls);
            }
        }

        /// <summary>
        /// Mirrors ProcessControls but without the name checks. Every exact TextBox and Button in
        /// the tree has these handlers removed, which has no effect on controls that never had
        /// them.
        /// </summary>
        private void UnprocessControls(Control.ControlCollection ctrls)
        {
            foreach (Control ctrl in ctrls)
            {
                if (ctrl.GetType() == typeof (TextBox))
                {
                    TextBox txt = (TextBox) ctrl;
                    txt.Enter -= ediGlas_Enter;
                    txt.TextChanged -= ediGlas_TextChanged;
                    txt.KeyDown -= ediGlas_KeyDown;
                    txt.KeyUp -= ediGlas_KeyUp;
                    txt.KeyPress -= ediGlas_KeyPress;
                    txt.Validating -= ediGlas_Validating;
                }
                else if (ctrl.GetType() == typeof (Button))
                {
                    ((Button) ctrl).Click -= cmdF1Glas_Click;
                }
                UnprocessControls(ctrl.Controls);
            }
        }

        /// <summary>
        /// The Canvas gets the first chance to handle Tab. Because of short-circuit evaluation, the
        /// base tab handling runs only when ProcessTabKeyStepOverCanvas returns false.
        /// </summary>
        protected override bool ProcessTabKey(bool forward)
        {
            return (Canvas.ProcessTabKeyStepOverCanvas(forward, this)) || base.ProcessTabKey(forward);
        }

        /// <summary>
        /// Creates the Canvas. When bK3Tec_Fuellungszeichnungsfenster is set, it builds a K3Tec
        /// canvas with mouse and view event interfaces; otherwise it builds a generated drawing
        /// area. DrawingArea is configured only when the canvas provides one, and BeginInit and
        /// EndInit bracket that setup. The help bar is placed below it, the Canvas is added to this
        /// page, and TabPage_7_Load is attached to Load. The sizes set here are later overwritten
        /// by the constructor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            if (Publicg.gtSchalter.bK3Tec_Fuellungszeichnungsfenster)
            {
                Canvas = new Canvas(Canvas.EnuDrawingAreaType.canvasK3Tec, true, true);
                Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
                Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
            }
            else
            {
                Canvas = new Canvas(Canvas.EnuDrawingAreaType.canvasGenerateAndUse, true, true);
            }
            if (Canvas.DrawingArea != null)
                Canvas.DrawingArea.BeginInit();
            Canvas.SuspendLayout();
            SuspendLayout();
            //
            //Canvas
            //
            Canvas.Dock = DockStyle.Fill;
            //
            //Canvas.DrawingArea
            //
            if (Canvas.DrawingArea != null)
            {
                Canvas.DrawingArea.Anchor =
                    ((AnchorStyles) (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) |
                                     AnchorStyles.Right));
                Canvas.DrawingArea.BackColor = Color.White;
                Canvas.DrawingArea.BorderStyle = BorderStyle.Fixed3D;
                Canvas.DrawingArea.Cursor = Cursors.Default;
                Canvas.DrawingArea.DragIcon = null;
                Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
                Canvas.DrawingArea.DrawWidth = 1;
                Canvas.DrawingArea.Location = new Point(5, 5);
                Canvas.DrawingArea.MouseIcon = Cursors.Default;
                Canvas.DrawingArea.Name = "DrawingArea";
                Canvas.DrawingArea.PointOfOrigin = new Point(0, 0);
                Canvas.DrawingArea.Selectable = false;
                Canvas.DrawingArea.Size = new Size(774, 402);
                Canvas.DrawingArea.TabIndex = 0;
                Canvas.DrawingArea.TabStop = false;
                Canvas.DrawingArea.Tag = "";
                Canvas.DrawingArea.TransformActive = false;
                Canvas.DrawingArea.TransformOriginX = 0.0;
                Canvas.DrawingArea.TransformOriginY = 0.0;
                Canvas.DrawingArea.TransformScaleFactorFloat = 1.0F;
            }
            //
            //Canvas.HelpBar
            //
            Canvas.HelpBar.Anchor =
                ((AnchorStyles) ((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right));
            Canvas.HelpBar.BackColor = SystemColors.Control;
            Canvas.HelpBar.Cursor = Cursors.Default;
            Canvas.HelpBar.ForeColor = SystemColors.WindowText;
            Canvas.HelpBar.Location = new Point(5, 411);
            Canvas.HelpBar.Name = "HelpBar";
            Canvas.HelpBar.Rows = (short) 4;
            Canvas.HelpBar.Size = new Size(774, 56);
            Canvas.HelpBar.TabIndex = 1;
            Canvas.HelpBar.TabStop = false;
            //
            //Canvas
            //
            Canvas.Location = new Point(0, 0);
            Canvas.Name = "Canvas";
            Canvas.ShowHelp = true;
            Canvas.Size = new Size(784, 472);
            Canvas.TabIndex = 0;
            //
            //TabPage_7
            //
            AutoScaleMode = AutoScaleMode.None;
            Controls.Add(Canvas);
            Name = "TabPage_7";
            Size = new Size(784, 472);
            Load += TabPage_7_Load;
            if (Canvas.DrawingArea != null)
                Canvas.DrawingArea.EndInit();
            Canvas.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
