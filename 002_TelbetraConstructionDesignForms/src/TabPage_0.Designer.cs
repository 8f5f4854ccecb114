using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared;

namespace Telbetra.Construction.Design.Forms
{
    public class TabPage_0 : TabPageData
    {
        private IContainer components;

        public Canvas Canvas;

        public TabPage_0() : base(0)
        {
            InitializeComponent();

            if (Canvas.IsK3Tec())
            {
                AddK3TecStyles();
            }

            this.SuspendLayout();
            this.Dock = DockStyle.Fill;
            this.Location = new System.Drawing.Point(3, 3);
            this.Name = "conUebersicht";
            this.Size = new System.Drawing.Size(1002, 618);
            this.TabIndex = 0;
            this.ResumeLayout(false);
        }

        public override void Initialize()
        {
            if (!DesignMode)
            {
                picUebersicht.Paint += picUebersicht_Paint;
                picUebersicht.DragDrop += picUebersicht_DragDrop;
                picUebersicht.DragOver += picUebersicht_DragOver;
                picUebersicht.Paint += picUebersicht_Paint;
                picUebersicht.MouseDown += picUebersicht_MouseDown;
                picUebersicht.MouseMove += picUebersicht_MouseMove;
                picUebersicht.MouseUp += picUebersicht_MouseUp;
                picUebersicht.MouseLeave += picUebersicht_MouseLeave;
                livUebersicht.Enter += livUebersicht_Enter;
                livUebersicht.KeyDown += livUebersicht_KeyDown;
                livUebLayer.ItemCheck += livUebLayer_ItemCheck;
                livUebLayer.Enter += livUebLayer_Enter;
                livUebLayer.KeyDown += livUebLayer_KeyDown;
                livUebLayer.KeyUp += livUebLayer_KeyUp;
                livUebLayer.MouseUp += livUebLayer_MouseUp;

                Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
                Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;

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

                this.MouseMove += EventHandlers.EventPropertiesMouseMove;
            }


        }

        public Telbetra.Construction.Design.Controls.PictureBox picUebersicht
        {
            get { return Framework.SingletonBase<DockablePanel.DockablePanelProxy, Lazy<DockablePanel.DockablePanelProxy>>.Instance.Uebersicht.picUebersicht; }
        }

        public Telbetra.Construction.Design.Controls.ListView livUebersicht
        {
            get { return Framework.SingletonBase<DockablePanel.DockablePanelProxy, Lazy<DockablePanel.DockablePanelProxy>>.Instance.Uebersicht.livUebersicht; }
        }

        public Telbetra.Construction.Design.Controls.ListView livUebLayer
        {
            get { return Framework.SingletonBase<DockablePanel.DockablePanelProxy, Lazy<DockablePanel.DockablePanelProxy>>.Instance.Uebersicht.livUebLayer; }
        }



        public override Telbetra.Construction.Design.Controls.Canvas GetCanvas()
        {
            return Canvas;
        }

        protected override void Dispose(bool disposing)
        {
            if (!this.IsDisposed)
            {
                try
                {
                    Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
                    Canvas.HelpBar.Paint -= EventHandlers.picHilfe_Paint;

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
                    this.MouseMove -= EventHandlers.EventPropertiesMouseMove;

                    if (disposing && components != null)
                    {
                        components.Dispose();
                    }
                    if (!DesignMode)
                    {
                        picUebersicht.Paint -= picUebersicht_Paint;
                        picUebersicht.DragDrop -= picUebersicht_DragDrop;
                        picUebersicht.DragOver -= picUebersicht_DragOver;
                        picUebersicht.Paint -= picUebersicht_Paint;
                        picUebersicht.MouseDown -= picUebersicht_MouseDown;
                        picUebersicht.MouseMove -= picUebersicht_MouseMove;
                        picUebersicht.MouseUp -= picUebersicht_MouseUp;
                        picUebersicht.MouseLeave -= picUebersicht_MouseLeave;
                        livUebersicht.Enter -= livUebersicht_Enter;
                        livUebersicht.KeyDown -= livUebersicht_KeyDown;
                        livUebLayer.ItemCheck -= livUebLayer_ItemCheck;
                        livUebLayer.Enter -= livUebLayer_Enter;
                        livUebLayer.KeyDown -= livUebLayer_KeyDown;
                        livUebLayer.KeyUp -= livUebLayer_KeyUp;
                        livUebLayer.MouseUp -= livUebLayer_MouseUp;
                        picUebersicht.KeyDown -= picUebersicht_KeyDown;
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

        private void picUebersicht_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_Paint_AnzeigeAusschnitt.Invoke();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    Point pt = picUebersicht.PointToClient(new Point(e.X, e.Y));
                    GuiCallbacks.UEB_Grafik_Drop.Invoke(pt.X, pt.Y);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    Point pt = picUebersicht.PointToClient(new Point(e.X, e.Y));
                    GuiCallbacks.UEB_Grafik_DragOver.Invoke(pt.X, pt.Y, e.KeyState);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_KeyDown(object sender, KeyEventArgs e)
        {
            int KeyAscii = Convert.ToInt32(e.KeyCode);
            short Shift = DesignPanel.Zusatztaste(e);

            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_Grafik_KeyDown.Invoke(Shift, KeyAscii);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_MouseDown(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
        {
            float x = System.Convert.ToSingle(eventArgs.X);
            float y = System.Convert.ToSingle(eventArgs.Y);

            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_Grafik_MouseDown.Invoke(x, y);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_MouseMove(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
        {
            float x = System.Convert.ToSingle(eventArgs.X);
            float y = System.Convert.ToSingle(eventArgs.Y);
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    if (Public60.gbDragDropAktiv)
                    {
                        short state = 0;
                        GuiCallbacks.UEB_Grafik_DragOver.Invoke(x, y, state);
                    }
                    else
                    {
                        GuiCallbacks.UEB_Grafik_MouseMove.Invoke(x, y);
                    }
                }

            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_MouseUp(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
        {

            float x = System.Convert.ToSingle(eventArgs.X);
            float y = System.Convert.ToSingle(eventArgs.Y);
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    if (Public60.gbDragDropAktiv)
                    {
                        GuiCallbacks.UEB_Grafik_Drop.Invoke(x, y);
                    }
                    else
                    {
                        GuiCallbacks.UEB_Grafik_MouseUp.Invoke(x, y);
                    }
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void picUebersicht_MouseLeave(System.Object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0) && Public60.gbDragDropAktiv)
                {
                    short vShift = 1;
                    float x = 0f;
                    float y = 0f;
                    Public60.gbDragDropAktiv = false;
                    Public60.gTimDrag.Enabled = false;
                    Cursor = Cursors.Arrow;
                    GuiCallbacks.UEB_Grafik_DragOver.Invoke(x, y, vShift);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void livUebLayer_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    Public60.giAktFokus = 8;
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }



        private void livUebLayer_ItemCheck(System.Object eventSender, System.Windows.Forms.ItemCheckEventArgs eventArgs)
        {
            if (Callbacks.Modul_Initialisiert.Invoke(0) && !Publicg.gtSchalter.bBemCheckAus)
            {
                System.Windows.Forms.ListViewItem ichItem = this.livUebLayer.Items[eventArgs.Index];
                try
                {
                    GuiCallbacks.UEB_AnzeigeCheck.Invoke(eventArgs.NewValue == CheckState.Checked, ichItem.Tag.ToString(), ichItem.Index);
                }
                catch
                {
                    GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
                }
            }
        }

        private void livUebLayer_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {

            int KeyCode = System.Convert.ToInt32((eventArgs.KeyCode));
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_ListView_KeyDown.Invoke(ref Shift, KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void livUebLayer_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {

            int KeyCode = System.Convert.ToInt32((eventArgs.KeyCode));
            short Shift = DesignPanel.Zusatztaste(eventArgs);
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_ListView_KeyUp.Invoke(ref Shift, ref KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void livUebLayer_MouseUp(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_ListView_MouseUp.Invoke();
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void livUebersicht_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    Public60.giAktFokus = 9;
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void livUebersicht_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
        {
            int KeyCode = System.Convert.ToInt32((eventArgs.KeyCode));
            short Shift = DesignPanel.Zusatztaste(eventArgs);

            try
            {
                if (Callbacks.Modul_Initialisiert.Invoke(0))
                {
                    GuiCallbacks.UEB_ListView_KeyDown.Invoke(ref Shift, KeyCode);
                }
            }
            catch
            {
                GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
            }
        }

        private void TabPage_0_Load(object sender, EventArgs e)
        {
            if (!DesignMode)
            {
                livUebersicht.SmallImageList = DesignPanel.imlProg;
                picUebersicht.KeyDown += picUebersicht_KeyDown;
            }
        }

        protected override bool ProcessTabKey(bool forward)
        {
            return Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
        }


        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            if (Publicg.gtSchalter.bK3Tec_Uebersichtszeichnungsfenster)
            {
                Canvas = new Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.Telbetra3d, true, true);
                Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
                Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
            }
            else
            {
                Canvas = new Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.GDI, true, true);
            }

            if (Canvas.DrawingArea != null)
            {
                ((System.ComponentModel.ISupportInitialize)(Canvas.DrawingArea)).BeginInit();
            }
            Canvas.SuspendLayout();
            this.SuspendLayout();
            //
            //Canvas
            //
            Canvas.Dock = DockStyle.Fill;

            if (Canvas.DrawingArea != null)
            {
                //
                //picUebersicht
                //
                Canvas.DrawingArea.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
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
                Canvas.DrawingArea.TransformOriginX = 0;
                Canvas.DrawingArea.TransformOriginY = 0;
                Canvas.DrawingArea.TransformScaleFactorFloat = 1;
            }

            //
            //picHilfe_0
            //
            Canvas.HelpBar.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Canvas.HelpBar.Location = new Point(5, 411);
            Canvas.HelpBar.Name = "HelpBar";
            Canvas.HelpBar.Rows = 4;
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
            Canvas.TabIndex = 1;

            //
            //TabPage_0
            //
            AutoScaleMode = AutoScaleMode.None;
            Controls.Add(Canvas);

            Name = "TabPage_0";
            this.Size = new Size(784, 472);
            this.Load += TabPage_0_Load;

            if (Canvas.DrawingArea != null)
            {
                ((System.ComponentModel.ISupportInitialize)(Canvas.DrawingArea)).EndInit();
            }

            Canvas.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
