/*
 * Hosts a drawing canvas on tab page 9 and reaches the list, edit and button controls it works
 * with through a shared panel held by a lazily created singleton proxy. The constructor runs
 * InitializeComponent, which builds the canvas and hooks Load. Load wires the edit, button, list,
 * header and picture handlers, both on this page's own controls and on the shared panel.
 * Initialize wires the canvas, help bar and page events to the shared EventHandlers, and Dispose
 * detaches both sets. Every UI handler here forwards to an HDL_ routine only when
 * Modul_Initialisiert(900) is true, and any exception it raises goes to
 * ALLG_ProgrammEndeBeiFehler.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using Microsoft.VisualBasic;
using Telbetra.Construction.Design.Controls;
using Telbetra.Framework;
using Telbetra.Construction.Design.Forms.DockablePanel;

using static Telbetra.Construction.Design.Forms.Public60;
using static Telbetra.Construction.Callbacks;
using static Telbetra.Construction.Design.Forms.GuiCallbacks;
namespace Telbetra.Construction.Design.Forms
{
	/// <summary>
	/// The base constructor receives the page number 9, and GetCanvas hands the canvas built by
	/// InitializeComponent to the base class.
	/// </summary>
	public class TabPage_9 : TabPageData
	{
		/// <summary>
		/// Time of the last accepted header click, taken from DateAndTime.Timer (seconds since
		/// midnight) as a float, so that KlickPauseVorbei can reject clicks that follow too
		/// closely.
		/// </summary>
		private float meKlickZeit;

		private IContainer components;

		/// <summary>
		/// Assigned in InitializeComponent with either a K3Tec generic or a Windows drawing area;
		/// DrawingArea can be null, which is why every use of it below is guarded.
		/// </summary>
		public Canvas Canvas;
		
		public TabPage_9() : base(9)
		{
			
			//Dieser Aufruf ist für den Windows Form-Designer erforderlich
			InitializeComponent();

			// Runs after InitializeComponent, so the canvas already exists when the K3Tec styles
			// are added.
			if (Canvas.IsK3Tec())
			{
				AddK3TecStyles();
			}

			//Die Selbstdefinierten Eigenschaften der Grafikelemente setzen
			this.SuspendLayout();
			// These values override the designer's Name "TabPage_9" and its 784x472 size; with
			// Dock set to Fill, the page then follows its parent's size anyway.
			this.Dock = DockStyle.Fill;
			this.Location = new Point(3, 3);
			this.Name = "conHandelstyp";
			this.Size = new Size(1002, 618);
			this.TabIndex = 0;
			this.ResumeLayout(false);
		}

		public override void Initialize()
		{
			// At design time the singleton proxy, the image list and the shared handlers are left
			// untouched, so the page can still render in the designer.
			if (!this.DesignMode)
			{
				this.lkHandel.Imageliste = DesignPanel.imlProg;
				this.lkHandel.ImageSetzen(1, 39);
				// The tooltip text comes from gdelTextHolen; TagAuswerten is called after the
				// images and the delegate have been set.
				this.lkHandel.ToolTipDelegate = gdelTextHolen;
				this.lkHandel.TagAuswerten();
				this.Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
				this.Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;
				// With no drawing area, only the help bar handlers and the page MouseMove handler
				// are attached; Dispose repeats the same null check.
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
			}
		}

		/// <summary>
		/// None of these properties owns a control: each access resolves the Handelstyp panel
		/// through the singleton, so this page and any other code using the proxy work on the same
		/// instances.
		/// </summary>
		public ListenKopf lkHandel => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lkHandel;

		public Telbetra.Construction.Design.Controls.PictureBox picHandel => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.picHandel;

		public Telbetra.Construction.Design.Controls.ListView livHandel => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.livHandel;

		public TextBox ediHandel0 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.ediHandel0;

		public TextBox ediHandel1 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.ediHandel1;

		public TextBox ediHandel2 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.ediHandel2;

		public TextBox ediHandel3 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.ediHandel3;

		public TextBox ediHandel4 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.ediHandel4;

		public Button cmdF1Handel0 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.cmdF1Handel0;

		public Button cmdF1Handel1 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.cmdF1Handel1;

		public Button cmdF1Handel2 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.cmdF1Handel2;

		public Button cmdF1Handel3 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.cmdF1Handel3;

		public Label lblHandel0 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel0;

		public Label lblHandel1 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel1;

		public Label lblHandel2 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel2;

		public Label lblHandel3 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel3;

		public Label lblHandel4 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel4;

		public Label lblHandel5 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel5;

		public Label lblHandel6 => SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.lblHandel6;


		public override Canvas GetCanvas()
		{
			return Canvas;
		}

		#region Windows Form Designer generated code

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		protected override void Dispose(bool disposing)
		{
			// The IsDisposed guard keeps a second Dispose call from detaching the handlers again
			// or disposing the base class twice.
			if (!this.IsDisposed)
			{
				// A failure anywhere in the detaching steps is swallowed, and the finally block
				// still runs base.Dispose, so the page is disposed even if the shared panel is in
				// an odd state.
				try
				{
					this.Canvas.HelpBar.GotFocus -= EventHandlers.picHilfe_GotFocus;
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
					if (disposing)
					{
						if (components != null)
						{
							components.Dispose();
						}
					}
					// The shared panel outlives this page, so the handlers wired on Load are
					// detached here as well.
					UnprocessControls(SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.Controls);
					// Mirrors the list, header and picture subscriptions made in Load, which are
					// also made only outside design mode.
					if (!this.DesignMode)
					{
						this.livHandel.ColumnClick -= livHandel_ColumnClick;
						this.livHandel.Enter -= livHandel_Enter;
						this.livHandel.KeyDown -= livHandel_KeyDown;
						this.livHandel.KeyUp -= livHandel_KeyUp;
						this.livHandel.Leave -= livHandel_Leave;
						this.livHandel.MouseUp -= livHandel_MouseUp;
						this.lkHandel.Click -= lkHandel_Click;
						this.picHandel.Paint -= picHandel_Paint;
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

		/// <summary>
		/// Maps indexes 0 to 4 to the five edit boxes; any other index returns null, e.g. 5 yields
		/// null, which ediHandel_KeyUp would then pass on to EingabeAnzahlPruefung.
		/// </summary>
		public TextBox ediHandel(int index)
		{
			TextBox result = null;

			switch(index)
			{
				case 0:
					result = this.ediHandel0;
					break;
				case 1:
					result = this.ediHandel1;
					break;
				case 2:
					result = this.ediHandel2;
					break;
				case 3:
					result = this.ediHandel3;
					break;
				case 4:
					result = this.ediHandel4;
					break;				
			}

			return result;
		}

		/// <summary>
		/// Only four F1 buttons exist, so indexes 0 to 3 resolve and 4 or higher returns null.
		/// </summary>
		public Button cmdF1Handel(int index)
		{
			Button result = null;

			switch (index)
			{
				case 0:
					result = this.cmdF1Handel0;
					break;
				case 1:
					result = this.cmdF1Handel1;
					break;
				case 2:
					result = this.cmdF1Handel2;
					break;
				case 3:
					result = this.cmdF1Handel3;
					break;

			}

			return result;
		}

		/// <summary>
		/// Seven labels: indexes 0 to 6 resolve, anything else returns null.
		/// </summary>
		public Label lblHandel(int index)
		{
			Label result = null;

			switch (index)
			{
				case 0:
					result = this.lblHandel0;
					break;
				case 1:
					result = this.lblHandel1;
					break;
				case 2:
					result = this.lblHandel2;
					break;
				case 3:
					result = this.lblHandel3;
					break;
				case 4:
					result = this.lblHandel4;
					break;
				case 5:
					result = this.lblHandel5;
					break;
				case 6:
					result = this.lblHandel6;
					break;
			

			}

			return result;
		}

		/// <summary>
		/// Debounced: the stored time is updated only when a click is accepted, and the click is
		/// then handled exactly like the F1 button with index 0.
		/// </summary>
		private void lkHandel_Click(object sender, EventArgs e)
		{
			try
			{
				if (Modul_Initialisiert(900) && KlickPauseVorbei(this.meKlickZeit))
				{
					this.meKlickZeit = Convert.ToSingle(DateAndTime.Timer);
					HDL_cmdF1(0);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void picHandel_Paint(object eventSender, PaintEventArgs eventArgs)
		{
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Paint_PicHandel();
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// One handler serves all F1 buttons, and GetIndex on the sender tells HDL_cmdF1 which one
		/// was pressed.
		/// </summary>
		private void cmdF1Handel_Click(object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_cmdF1(Index);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The index is passed by ref, so HDL_Edit_Change may change the local copy, but that
		/// change has no effect here.
		/// </summary>
		private void ediHandel_TextChanged(object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_Change(ref Index);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void ediHandel_Enter(object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_GotFokus(ref Index);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The modifier state comes from DesignPanel.Zusatztaste and the key code is the integer
		/// value of the Keys enum; both go by ref to the shared edit key routine.
		/// </summary>
		private void ediHandel_KeyDown(object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_KeyDown(ref Shift, ref KeyCode);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// HDL_Edit_KeyPress may replace the key by ref. A result of 255 or less is written back so
		/// the box receives the substituted character, and 0 additionally marks the key handled, so
		/// nothing is typed; a value above 255 leaves the original character in place.
		/// </summary>
		private void ediHandel_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
		{
			int KeyAscii = Convert.ToInt32(eventArgs.KeyChar);
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_KeyPress(ref KeyAscii);
				}
				if (KeyAscii <= 255)
				{
					eventArgs.KeyChar = Strings.Chr(KeyAscii);
				}
				if (KeyAscii == 0)
				{
					eventArgs.Handled = true;
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Calls the same routine as KeyDown but with Shift fixed at -1 in place of the Zusatztaste
		/// result, then checks the input count of the edit box whose index matches the sender.
		/// </summary>
		private void ediHandel_KeyUp(object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = -1;
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_KeyDown(ref Shift, ref KeyCode);
					DesignPanel.EingabeAnzahlPruefung(ediHandel(Index));
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Cancel is copied in, possibly changed by HDL_Edit_Validate and copied back. If the
		/// module is not initialised it is written back unchanged; if an exception is thrown it is
		/// not written back at all.
		/// </summary>
		private void ediHandel_Validating(object eventSender, CancelEventArgs eventArgs)
		{
			bool Cancel = eventArgs.Cancel;
			short Index = eventSender.GetIndex();
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_Edit_Validate(ref Cancel, 0, false);
				}
				eventArgs.Cancel = Cancel;
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Only a click on the first column (index 0) selects all rows; clicks on any other column
		/// do nothing. The header is looked up before the try block.
		/// </summary>
		private void livHandel_ColumnClick(object eventSender, ColumnClickEventArgs eventArgs)
		{
			ColumnHeader ColumnHeader = this.livHandel.Columns[eventArgs.Column];
			try
			{
				if (ColumnHeader.Index == 0 && Modul_Initialisiert(900))
				{
					HDL_ListView_AlleSelektieren();
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livHandel_Enter(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_ListView_GotFokus();
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The modifier state and key code are built the same way as for the edit boxes and passed
		/// by ref.
		/// </summary>
		private void livHandel_KeyDown(object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_ListView_KeyDown(ref Shift, ref KeyCode);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Unlike the edit box KeyUp, this one passes the real modifier state from Zusatztaste.
		/// </summary>
		private void livHandel_KeyUp(object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_ListView_KeyUp(ref Shift, ref KeyCode);
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livHandel_Leave(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_ListView_LostFokus();
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livHandel_MouseUp(object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Modul_Initialisiert(900))
				{
					HDL_ListView_MouseUp();
				}
			}
			catch (Exception)
			{
				ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Both the page's own control tree and the shared panel's tree are scanned, because the
		/// edit boxes and F1 buttons the handlers target live on the shared panel.
		/// </summary>
		private void TabPage_9_Load(object sender, EventArgs e)
		{

			ProcessControls(this.Controls);
			ProcessControls(SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Handelstyp.Controls);

			if (!this.DesignMode)
			{
				this.livHandel.ColumnClick += livHandel_ColumnClick;
				this.livHandel.Enter += livHandel_Enter;
				this.livHandel.KeyDown += livHandel_KeyDown;
				this.livHandel.KeyUp += livHandel_KeyUp;
				this.livHandel.Leave += livHandel_Leave;
				this.livHandel.MouseUp += livHandel_MouseUp ;
				// The list shares the program image list that Initialize also gives to the header.
				this.livHandel.SmallImageList = DesignPanel.imlProg;
				this.lkHandel.Click += lkHandel_Click;
				this.picHandel.Paint += picHandel_Paint;
			}
		}

		/// <summary>
		/// Walks the tree depth first, attaching edit handlers to boxes whose names start with
		/// "ediHandel" and the click handler to buttons whose names start with "cmdF1".
		/// </summary>
		private void ProcessControls(Control.ControlCollection ctrls)
		{
			foreach (Control ctrl in ctrls)
			{

				// Exact type comparison: subclasses of TextBox or Button are not wired, although
				// their children are still visited.
				if (ctrl.GetType() == typeof(TextBox))
				{
					TextBox txt = (TextBox)ctrl;
					if(txt.Name.StartsWith("ediHandel"))
					{
						txt.Enter += ediHandel_Enter;
						txt.TextChanged += ediHandel_TextChanged;
						txt.KeyDown += ediHandel_KeyDown;
						txt.KeyUp += ediHandel_KeyUp;
						txt.KeyPress += ediHandel_KeyPress;
						txt.Validating += ediHandel_Validating;
					}		
						
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					Button cmd = (Button)ctrl;
					if(cmd.Name.StartsWith("cmdF1"))
					{
						cmd.Click += cmdF1Handel_Click;
					}
				}
				// Recursion runs for every control, whatever its type, so controls nested inside
				// panels or group boxes are reached as well.
				ProcessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// Detaches the handlers that ProcessControls attached, at any depth.
		/// </summary>
		private void UnprocessControls(Control.ControlCollection ctrls)
		{
			// Uses the same exact type check and the same name prefixes as ProcessControls, so
			// each handler it attached is removed from the same controls.
			foreach (Control ctrl in ctrls)
			{
				if (ctrl.GetType() == typeof(TextBox))
				{
					TextBox txt = (TextBox)ctrl;
					if (txt.Name.StartsWith("ediHandel"))
					{
						txt.Enter -= ediHandel_Enter;
						txt.TextChanged -= ediHandel_TextChanged;
						txt.KeyDown -= ediHandel_KeyDown;
						txt.KeyUp -= ediHandel_KeyUp;
						txt.KeyPress -= ediHandel_KeyPress;
						txt.Validating -= ediHandel_Validating;
					}
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					Button cmd = (Button)ctrl;
					if (cmd.Name.StartsWith("cmdF1"))
					{
						cmd.Click -= cmdF1Handel_Click;
					}
				}
				// Recurses into every child, so nested controls are unwired too, even when their
				// parent is neither a TextBox nor a Button.
				UnprocessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// In der K3Tec-Modus hier den Fokus im Fenster halten solange bis alle
		/// Steuerelemente angelaufen wurden (TabStop=true)
		/// </summary>
		protected override bool ProcessTabKey(bool forward)
		{
			// wenn in K3Tec-Modus: über die Buttons im Zeichenmodus steppen
			return Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
		}

		//Erforderliche Methode für die Designerunterstützung.
		//Der Inhalt der Methode kann nicht mit dem Code-Editor geändert werden.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{

			if (Publicg.gtSchalter.bK3Tec_Uebersichtszeichnungsfenster)
			{
				this.Canvas = new Canvas(Canvas.EnuDrawingAreaType.K3TecGeneric, hScrollBarEnabled: true, vScrollBarEnabled: true);
				this.Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				this.Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
			}
			else
			{

				this.Canvas = new Canvas(Canvas.EnuDrawingAreaType.Windows, hScrollBarEnabled: true, vScrollBarEnabled: true);
			}
			if (this.Canvas.DrawingArea != null)
			{
				this.Canvas.DrawingArea.BeginInit();
			}
			this.Canvas.SuspendLayout();
			this.SuspendLayout();
			// 
			// Canvas
			// 
			this.Canvas.Dock = DockStyle.Fill;
			// 
			// picDraw
			// 
			if (this.Canvas.DrawingArea != null)
			{
				this.Canvas.DrawingArea.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
				this.Canvas.DrawingArea.BackColor = Color.White;
				this.Canvas.DrawingArea.BorderStyle = BorderStyle.Fixed3D;
				this.Canvas.DrawingArea.Cursor = Cursors.Default;
				this.Canvas.DrawingArea.DragIcon = null;
				this.Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
				this.Canvas.DrawingArea.DrawWidth = 1;
				this.Canvas.DrawingArea.Location = new Point(5, 5);
				this.Canvas.DrawingArea.Margin = new Padding(4);
				this.Canvas.DrawingArea.MouseIcon = Cursors.Default;
				this.Canvas.DrawingArea.Name = "DrawingArea";
				this.Canvas.DrawingArea.PointOfOrigin = new Point(0, 0);
				this.Canvas.DrawingArea.Selectable = false;
				this.Canvas.DrawingArea.Size = new Size(774, 402);
				this.Canvas.DrawingArea.TabIndex = 0;
				this.Canvas.DrawingArea.TabStop = false;
				this.Canvas.DrawingArea.Tag = "";
				this.Canvas.DrawingArea.TransformActive = false;
				this.Canvas.DrawingArea.TransformOriginX = 0.0d;
				this.Canvas.DrawingArea.TransformOriginY = 0.0d;
				this.Canvas.DrawingArea.TransformScaleFactorFloat = 1f;
			}
			// 
			// picHilfe
			// 
			this.Canvas.HelpBar.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.Canvas.HelpBar.BackColor = SystemColors.Control;
			this.Canvas.HelpBar.Cursor = Cursors.Default;
			this.Canvas.HelpBar.ForeColor = SystemColors.WindowText;
			this.Canvas.HelpBar.Location = new Point(5, 411);
			this.Canvas.HelpBar.Margin = new Padding(4);
			this.Canvas.HelpBar.Name = "HelpBar";
			this.Canvas.HelpBar.Rows = 4;
			this.Canvas.HelpBar.Size = new Size(774, 56);
			this.Canvas.HelpBar.TabIndex = 1;
			this.Canvas.HelpBar.TabStop = false;
			// 
			// conKonstruktion
			// 
			this.Canvas.Location = new Point(0, 0);
			this.Canvas.Margin = new Padding(4);
			this.Canvas.Name = "Canvas";
			this.Canvas.ShowHelp = true;
			this.Canvas.Size = new Size(784, 472);
			this.Canvas.TabIndex = 0;
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(this.Canvas);
			this.Name = "TabPage_9";
			this.Size = new Size(784, 472);
			this.Load += TabPage_9_Load;
			if (this.Canvas.DrawingArea != null)
			{
				this.Canvas.DrawingArea.EndInit();
			}
			this.Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
