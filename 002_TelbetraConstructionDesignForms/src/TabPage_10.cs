/*
 * Hosts the Konstruktionsbezug tab: a Canvas with a drawing area and help bar, plus a header and
 * two list views that are fetched from the shared DockablePanelProxy rather than owned by the
 * page. InitializeComponent builds the canvas and registers the Load handler, and the constructor
 * then re-lays out the page. Initialize wires images and the static EventHandlers to the canvas,
 * Load wires this page's list and header handlers, and Dispose removes both sets. Each list and
 * header handler forwards to GuiCallbacks only when Modul_Initialisiert(1000) is true, and ends
 * the program on any exception.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;

namespace Telbetra.Construction.Design.Forms
{
	public class TabPage_10 : TabPageData
	{
		/// <summary>
		/// Passes 10 to TabPageData. InitializeComponent must run first because it creates the
		/// Canvas that IsK3Tec is called on.
		/// </summary>
		public TabPage_10() : base(10)
		{
			this.InitializeComponent();
			if (this.Canvas.IsK3Tec())
			{
				this.AddK3TecStyles();
			}
			// These settings replace the Name "TabPage_10" and the 784x472 size set in
			// InitializeComponent.
			this.SuspendLayout();
			base.Dock = DockStyle.Fill;
			base.Location = new Point(3, 3);
			base.Name = "conKonstruktionsbezug";
			base.Size = new Size(1002, 618);
			base.TabIndex = 0;
			this.ResumeLayout(false);
		}

		public override void Initialize()
		{
			// The header is configured on every call, even in the designer; only the canvas event
			// wiring below is skipped there.
			this.lkKonbez.Imageliste = DesignPanel.imlProg;
			this.lkKonbez.ImageSetzen(checked((short) 1), 40);
			this.lkKonbez.ImageSetzen(checked((short) 2), 41);
			this.lkKonbez.ImageSetzen(checked((short) 3), 42);
			this.lkKonbez.ImageSetzen(checked((short) 4), 43);
			this.lkKonbez.ImageSetzen(checked((short) 6), 101);
			this.lkKonbez.ToolTipDelegate = Public60.gdelTextHolen;
			this.lkKonbez.TagAuswerten();
			if (base.DesignMode)
			{
				return;
			}
			// Handlers are static members of EventHandlers, and Dispose removes exactly this set.
			this.Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
			this.Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;
			// DrawingArea can be null, so its handlers are attached only when it exists; Dispose
			// checks the same way.
			if (this.Canvas.DrawingArea != null)
			{
				(this.Canvas.DrawingArea).Click += EventHandlers.picMassbild_Click;
				(this.Canvas.DrawingArea).DoubleClick += EventHandlers.picMassbild_DoubleClick;
				(this.Canvas.DrawingArea).MouseDown += EventHandlers.picMassbild_MouseDown;
				(this.Canvas.DrawingArea).MouseMove += EventHandlers.picMassbild_MouseMove;
				(this.Canvas.DrawingArea).MouseUp += EventHandlers.picMassbild_MouseUp;
				(this.Canvas.DrawingArea).KeyDown += EventHandlers.picMassbild_KeyDown;
				(this.Canvas.DrawingArea).Paint += EventHandlers.picMassbild_Paint;
				(this.Canvas.DrawingArea).DragDrop += EventHandlers.picMassbild_DragDrop;
				(this.Canvas.DrawingArea).DragOver += EventHandlers.picMassbild_DragOver;
				(this.Canvas.DrawingArea).GotFocus += EventHandlers.picMassbild_GotFocus;
			}
			base.MouseMove += EventHandlers.EventPropertiesMouseMove;
		}

		/// <summary>
		/// The header and both list views belong to the shared proxy panel, not to this page's
		/// Controls. Load attaches this page's handlers to them, and Dispose must detach them
		/// explicitly.
		/// </summary>
		public ListenKopf lkKonbez
		{
			get
			{
				return DockablePanel.DockablePanelProxy.Instance.Konstruktionsbezug.lkKonbez;
			}
		}

		public Telbetra.Construction.Design.Controls.ListView livKonbez
		{
			get
			{
				return DockablePanel.DockablePanelProxy.Instance.Konstruktionsbezug.livKonbez;
			}
		}

		public Telbetra.Construction.Design.Controls.ListView livKonbezAuswahl
		{
			get
			{
				return DockablePanel.DockablePanelProxy.Instance.Konstruktionsbezug.livKonbezAuswahl;
			}
		}

		public override Canvas GetCanvas()
		{
			return this.Canvas;
		}

		protected override void Dispose(bool disposing)
		{
			// The IsDisposed check keeps a second Dispose call from unhooking again.
			if (!this.IsDisposed)
			{
				// The empty catch discards any failure while detaching, and the finally still
				// calls base.Dispose.
				try
				{
					this.Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
					this.Canvas.HelpBar.Paint -= EventHandlers.picHilfe_Paint;
					if (this.Canvas.DrawingArea != null)
					{
						(this.Canvas.DrawingArea).Click -= EventHandlers.picMassbild_Click;
						(this.Canvas.DrawingArea).DoubleClick -= EventHandlers.picMassbild_DoubleClick;
						(this.Canvas.DrawingArea).MouseDown -= EventHandlers.picMassbild_MouseDown;
						(this.Canvas.DrawingArea).MouseMove -= EventHandlers.picMassbild_MouseMove;
						(this.Canvas.DrawingArea).MouseUp -= EventHandlers.picMassbild_MouseUp;
						(this.Canvas.DrawingArea).KeyDown -= EventHandlers.picMassbild_KeyDown;
						(this.Canvas.DrawingArea).Paint -= EventHandlers.picMassbild_Paint;
						(this.Canvas.DrawingArea).DragDrop -= EventHandlers.picMassbild_DragDrop;
						(this.Canvas.DrawingArea).DragOver -= EventHandlers.picMassbild_DragOver;
						(this.Canvas.DrawingArea).GotFocus -= EventHandlers.picMassbild_GotFocus;
					}
					base.MouseMove -= EventHandlers.EventPropertiesMouseMove;
					if (disposing && this.components != null)
					{
						this.components.Dispose();
					}
					this.livKonbez.Enter -= this.livKonbez_Enter;
					this.livKonbez.KeyDown -= this.livKonbez_KeyDown;
					this.livKonbez.KeyUp -= this.livKonbez_KeyUp;
					this.livKonbez.MouseUp -= this.livKonbez_MouseUp;
					this.livKonbezAuswahl.ColumnClick -= this.livKonbezAuswahl_ColumnClick;
					this.livKonbezAuswahl.DoubleClick -= this.livKonbezAuswahl_DoubleClick;
					this.livKonbezAuswahl.Enter -= this.livKonbezAuswahl_Enter;
					this.livKonbezAuswahl.KeyDown -= this.livKonbezAuswahl_KeyDown;
					this.livKonbezAuswahl.KeyUp -= this.livKonbezAuswahl_KeyUp;
					this.livKonbezAuswahl.MouseUp -= this.livKonbezAuswahl_MouseUp;
					this.lkKonbez.Click -= this.lkKonbez_Click;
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

		private void lkKonbez_Click(object sender, EventArgs e)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000) && KlickPauseVorbei(this.meKlickZeit))
				{
					// The timestamp is stored as seconds since midnight; a stored time later than
					// the current one means midnight has passed and the click is accepted.
					this.meKlickZeit = Convert.ToSingle(DateAndTime.Timer);
					short offset;
					short column = offset = 0;
					// The clicked header's Tag selects the mode. Tag "6" sends 12, and any other
					// number n sends n + 3, so "1" gives 4 and "4" gives 7. A Tag that is not a
					// number throws and ends up in the catch.
					column = short.Parse((string) (sender as ListenKopf).Tag);
					if (column == 6)
					{
						offset = 12;
						GuiCallbacks.Konbez_Auswahl((int) offset);
					}
					else
					{
						offset = 4;
						GuiCallbacks.Konbez_Auswahl((column + offset) - 1);
					}
				}
			}
			catch
			{
				// Any exception in this handler ends the program, not just this action. Each
				// handler below does the same.
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_ColumnClick(object eventSender, ColumnClickEventArgs eventArgs)
		{
			// The header is looked up before the try, and only the first column (index 0) triggers
			// select-all.
			ColumnHeader columnHeader = this.livKonbezAuswahl.Columns[eventArgs.Column];
			try
			{
				if (Callbacks.Modul_Initialisiert(1000) && columnHeader.Index == 0)
				{
					GuiCallbacks.KON_LivItem_AlleSelektieren();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					// The cursor's screen position is converted into the sender's client
					// coordinates before it is passed on.
					Point pt = ((Control) eventSender).PointToClient(Cursor.Position);
					GuiCallbacks.KON_LivItem_DBLCLICK(pt);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_Enter(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivItem_GotFokus();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_KeyDown(object eventSender, KeyEventArgs eventArgs)
		{
			// Key code and modifier state are taken before the try. The ref arguments are locals,
			// so changes made by the callee do not reach eventArgs.
			int keyCode = Conversions.ToInteger(eventArgs.KeyCode);
			short modifiers = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivItem_KeyDown(ref modifiers, ref keyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_KeyUp(object eventSender, KeyEventArgs eventArgs)
		{
			int keyCode = Conversions.ToInteger(eventArgs.KeyCode);
			short modifiers = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivItem_KeyUp(ref modifiers, ref keyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbezAuswahl_MouseUp(object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivItem_MouseUp();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The mode list (livKonbez) reports to the KON_LivModus callbacks, and the selection list
		/// (livKonbezAuswahl) reports to KON_LivItem.
		/// </summary>
		private void livKonbez_Enter(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivModus_GotFokus();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbez_KeyDown(object eventSender, KeyEventArgs eventArgs)
		{
			int keyCode = Conversions.ToInteger(eventArgs.KeyCode);
			short modifiers = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivModus_KeyDown(ref modifiers, ref keyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbez_KeyUp(object eventSender, KeyEventArgs eventArgs)
		{
			int keyCode = Conversions.ToInteger(eventArgs.KeyCode);
			short modifiers = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivModus_KeyUp(ref modifiers, ref keyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livKonbez_MouseUp(object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(1000))
				{
					GuiCallbacks.KON_LivModus_MouseUp();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Runs from the Load event registered in InitializeComponent. In the designer nothing is
		/// wired, because the proxy controls are reached only at runtime.
		/// </summary>
		private void TabPage_10_Load(object sender, EventArgs e)
		{
			if (base.DesignMode)
			{
				return;
			}
			this.livKonbez.SmallImageList = DesignPanel.imlProg;
			this.livKonbez.Enter += this.livKonbez_Enter;
			this.livKonbez.KeyDown += this.livKonbez_KeyDown;
			this.livKonbez.KeyUp += this.livKonbez_KeyUp;
			this.livKonbez.MouseUp += this.livKonbez_MouseUp;
			this.livKonbezAuswahl.SmallImageList = DesignPanel.imlProg;
			this.livKonbezAuswahl.ColumnClick += this.livKonbezAuswahl_ColumnClick;
			this.livKonbezAuswahl.DoubleClick += this.livKonbezAuswahl_DoubleClick;
			this.livKonbezAuswahl.Enter += this.livKonbezAuswahl_Enter;
			this.livKonbezAuswahl.KeyDown += this.livKonbezAuswahl_KeyDown;
			this.livKonbezAuswahl.KeyUp += this.livKonbezAuswahl_KeyUp;
			this.livKonbezAuswahl.MouseUp += this.livKonbezAuswahl_MouseUp;
			this.lkKonbez.Click += this.lkKonbez_Click;
		}

		protected override bool ProcessTabKey(bool forward)
		{
			// The canvas gets the first chance to handle Tab; the base handling runs only when it
			// returns false.
			return Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			if (Publicg.gtSchalter.bK3Tec_Konstruktionsbezugzeichnungsfenster)
			{
				Canvas = new Telbetra.Construction.Design.Controls.Canvas(Construction.Design.Controls.Canvas.EnuDrawingAreaType.CanvasK3Tec, true, true);
				Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
			}
			else
			{
				Canvas = new Telbetra.Construction.Design.Controls.Canvas(Construction.Design.Controls.Canvas.EnuDrawingAreaType.HsdDrawingArea, true, true);
			}
			if (Canvas.DrawingArea != null)
			{
				Canvas.DrawingArea.BeginInit();
			}
			Canvas.SuspendLayout();
			SuspendLayout();
			Canvas.Dock = DockStyle.Fill;
			if (Canvas.DrawingArea != null)
			{
				Canvas.DrawingArea.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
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
				Canvas.DrawingArea.TransformScaleFactorFloat = 1f;
			}
			Canvas.HelpBar.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			Canvas.HelpBar.BackColor = SystemColors.Control;
			Canvas.HelpBar.Cursor = Cursors.Default;
			Canvas.HelpBar.ForeColor = SystemColors.WindowText;
			Canvas.HelpBar.Location = new Point(5, 411);
			Canvas.HelpBar.Name = "HelpBar";
			Canvas.HelpBar.Rows = 4;
			Canvas.HelpBar.Size = new Size(774, 56);
			Canvas.HelpBar.TabIndex = 1;
			Canvas.HelpBar.TabStop = false;
			Canvas.Location = new Point(0, 0);
			Canvas.Name = "Canvas";
			Canvas.ShowHelp = true;
			Canvas.Size = new Size(784, 472);
			Canvas.TabIndex = 0;
			AutoScaleMode = AutoScaleMode.None;
			Controls.Add(this.Canvas);
			this.Name = "TabPage_10";
			Size = new Size(784, 472);
			base.Load += this.TabPage_10_Load;
			if (Canvas.DrawingArea != null)
			{
				Canvas.DrawingArea.EndInit();
			}
			Canvas.ResumeLayout(false);
			ResumeLayout(false);
		}

		/// <summary>
		/// Time of the last accepted header click, checked through KlickPauseVorbei before the next
		/// click is acted on; it starts at 0.
		/// </summary>
		private float meKlickZeit;

		private IContainer components;

		/// <summary>
		/// Created in InitializeComponent as either a K3Tec or an HsdDrawingArea canvas, depending
		/// on a global switch.
		/// </summary>
		public global::Telbetra.Construction.Design.Controls.Canvas Canvas;
	}
}
