/*
 * Hosts the dimensioning drawing canvas as a tab page and connects its controls to the
 * application's callback layer. The constructor builds the canvas through InitializeComponent,
 * then resizes and renames the page. Initialize hooks the canvas drawing area and help bar to the
 * shared EventHandlers, and the Load handler hooks the selection buttons, display check boxes and
 * OK buttons that live in the shared dockable panel. Those panel controls are reached through
 * pass-through properties and index accessors, and the click, key and check handlers forward to
 * GuiCallbacks delegates. Dispose removes the same subscriptions that Initialize and Load add.
 */
namespace Telbetra.Construction.Design.Forms
{
	using System;
	using System.Drawing;
	using System.Drawing.Printing;
	using System.Windows.Forms;

	using Telbetra.Construction.Design.Controls;

	/// <summary>
	/// Tab page for dimensioning sketch.
	/// </summary>
	public partial class TabPage_2 : TabPageData
	{
		/// <summary>
		/// InitializeComponent must run first, because it creates the Canvas field that IsK3Tec is
		/// called on next.
		/// </summary>
		public TabPage_2() : base(2)
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
			// The canvas kind comes from the gtSchalter switch read in InitializeComponent, so
			// only the Viewer3d variant gets the extra K3Tec styles.
			if (Canvas.IsK3Tec())
			{
				AddK3TecStyles();
			}
			this.SuspendLayout();
			// Fill docking makes the parent's layout decide the final bounds, so the location and
			// size set below only hold until the page is docked.
			this.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Location = new System.Drawing.Point(3, 3);
			// Overrides the name "TabPage_2" given in InitializeComponent, and the size below
			// replaces the 784 x 472 set there.
			this.Name = "conBemassung";
			this.Size = new System.Drawing.Size(1002, 618);
			this.TabIndex = 0;
			this.ResumeLayout(false);
		}

		#region Event Handler

		/// <summary>
		/// Subscribes only at run time, because DesignMode is true when the page is hosted by the
		/// designer. Every subscription made here has a matching removal in Dispose, and the two
		/// lists must be changed together.
		/// </summary>
		public override void Initialize()
		{
			if (!DesignMode)
			{
				// HelpBar is used without a null check, unlike DrawingArea, so this code relies on
				// every Canvas having a help bar.
				Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
				Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;

				// DrawingArea is checked for null here as it is in InitializeComponent, so a
				// canvas without one still gets the help bar and page handlers.
				if (Canvas.DrawingArea != null)
				{
					Canvas.DrawingArea.Click += EventHandlers.picMassbild_Click;
					Canvas.DrawingArea.DoubleClick += EventHandlers.picMassbild_DoubleClick;
					Canvas.DrawingArea.MouseDown += EventHandlers.picMassbild_MouseDown;
					Canvas.DrawingArea.MouseMove += EventHandlers.picMassbild_MouseMove;
					Canvas.DrawingArea.MouseUp += EventHandlers.picMassbild_MouseUp;
					Canvas.DrawingArea.KeyDown += EventHandlers.picMassbild_KeyDown;
					Canvas.DrawingArea.Paint += EventHandlers.picMassbild_Paint;
					// Drag and Drop
					Canvas.DrawingArea.DragDrop += EventHandlers.picMassbild_DragDrop;
					Canvas.DrawingArea.DragOver += EventHandlers.picMassbild_DragOver;
					Canvas.DrawingArea.GotFocus += EventHandlers.picMassbild_GotFocus;
				}

				// This is the page's own MouseMove, not the drawing area's, so pointer movement
				// over the rest of the page reaches a separate handler.
				this.MouseMove += EventHandlers.EventPropertiesMouseMove;
			}
		}
		#endregion

		#region Properties

		/// <summary>
		/// These properties store nothing. Each read goes through the DockablePanelProxy singleton
		/// to its Bemassung panel, so every TabPage_2 instance sees the same control objects, and a
		/// handler added to one of them stays attached until it is removed explicitly.
		/// </summary>
		public System.Windows.Forms.Button cmdBemAuswahl0 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl0;
		public System.Windows.Forms.Button cmdBemAuswahl1 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl1;
		public System.Windows.Forms.Button cmdBemAuswahl2 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl2;
		public System.Windows.Forms.Button cmdBemAuswahl3 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl3;
		public System.Windows.Forms.Button cmdBemAuswahl4 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl4;
		public System.Windows.Forms.Button cmdBemAuswahl5 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemAuswahl5;
		public System.Windows.Forms.Button cmdBemOk0 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemOk0;
		public System.Windows.Forms.Button cmdBemOk1 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.cmdBemOk1;
		public System.Windows.Forms.CheckBox chkBemAnzeige0 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige0;
		public System.Windows.Forms.CheckBox chkBemAnzeige1 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige1;
		public System.Windows.Forms.CheckBox chkBemAnzeige2 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige2;
		public System.Windows.Forms.CheckBox chkBemAnzeige3 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige3;
		public System.Windows.Forms.CheckBox chkBemAnzeige4 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige4;
		public System.Windows.Forms.CheckBox chkBemAnzeige5 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.chkBemAnzeige5;
		public System.Windows.Forms.Label lblBemHinweis0 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis0;
		public System.Windows.Forms.Label lblBemHinweis1 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis1;
		public System.Windows.Forms.Label lblBemHinweis2 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis2;
		public System.Windows.Forms.Label lblBemHinweis3 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis3;
		public System.Windows.Forms.Label lblBemHinweis4 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis4;
		public System.Windows.Forms.Label lblBemHinweis5 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.lblBemHinweis5;
		public Telbetra.Construction.Design.Controls.PictureBox imgBemAkt0 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.imgBemAkt0;
		public Telbetra.Construction.Design.Controls.PictureBox imgBemAkt1 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.imgBemAkt1;
		public Telbetra.Construction.Design.Controls.PictureBox imgBemAkt2 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.imgBemAkt2;
		public Telbetra.Construction.Design.Controls.PictureBox imgBemAkt3 => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.imgBemAkt3;
		/// <summary>
		/// picBemLinks has no index accessor below; it is reached only through this property.
		/// </summary>
		public Telbetra.Construction.Design.Controls.PictureBox picBemLinks => Telbetra.Framework.SingletonBase<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy, System.Lazy<Telbetra.Construction.Design.Forms.DockablePanel.DockablePanelProxy>>.Instance.Bemassung.picBemLinks;

		/// <summary>
		/// Returns the Canvas field created in InitializeComponent, so it is null only if called
		/// before the constructor has run.
		/// </summary>
		public override Canvas GetCanvas()
		{
			return Canvas;
		}

		#endregion

		#region DockablePanelProxyHelpers
		/// <summary>
		/// The IsDisposed check makes a second call do nothing. Unsubscribing happens whether
		/// disposing is true or false, because the shared panel controls would otherwise keep
		/// calling into this page.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (!IsDisposed)
			{
				// Any exception during unsubscribing is swallowed by the empty catch, and the
				// finally still calls base.Dispose, so teardown always reaches the base class.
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
						// Drag and Drop
						Canvas.DrawingArea.DragDrop -= EventHandlers.picMassbild_DragDrop;
						Canvas.DrawingArea.DragOver -= EventHandlers.picMassbild_DragOver;
						Canvas.DrawingArea.GotFocus -= EventHandlers.picMassbild_GotFocus;
					}

					this.MouseMove -= EventHandlers.EventPropertiesMouseMove;

					if (disposing)
					{
						if (components != null)
						{
							components.Dispose();
						}
					}

					// The shared panel controls outlive this page, so the handlers added on Load
					// are removed here.
					cmdBemAuswahl0.Click -= cmdBemAuswahl_Click;
					// Removing a handler that was never added is a no-op for C# events, so this is
					// harmless even if Load never ran. Removal by method group also matches the
					// handlers added with new KeyEventHandler, since delegates compare by target
					// and method.
					cmdBemAuswahl0.KeyDown -= cmdBemAuswahl_KeyDown;
					cmdBemAuswahl1.Click -= cmdBemAuswahl_Click;
					cmdBemAuswahl1.KeyDown -= cmdBemAuswahl_KeyDown;
					cmdBemAuswahl2.Click -= cmdBemAuswahl_Click;
					cmdBemAuswahl2.KeyDown -= cmdBemAuswahl_KeyDown;
					cmdBemAuswahl3.Click -= cmdBemAuswahl_Click;
					cmdBemAuswahl3.KeyDown -= cmdBemAuswahl_KeyDown;
					cmdBemAuswahl4.Click -= cmdBemAuswahl_Click;
					cmdBemAuswahl4.KeyDown -= cmdBemAuswahl_KeyDown;
					cmdBemAuswahl5.Click -= cmdBemAuswahl_Click;
					cmdBemAuswahl5.KeyDown -= cmdBemAuswahl_KeyDown;
					chkBemAnzeige0.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					chkBemAnzeige1.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					chkBemAnzeige2.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					chkBemAnzeige3.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					chkBemAnzeige4.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					chkBemAnzeige5.CheckStateChanged -= chkBemAnzeige_CheckStateChanged;
					cmdBemOk0.Click -= cmdBemOk0_Click;
					cmdBemOk0.KeyDown -= cmdBemOk_KeyDown;
					cmdBemOk1.Click -= cmdBemOk1_Click;
					cmdBemOk1.KeyDown -= cmdBemOk_KeyDown;
				}
				catch { }
				finally
				{
					base.Dispose(disposing);
				}
			}
		}

		/// <summary>
		/// Maps an index to one of the six selection buttons. Any index outside 0 to 5 leaves
		/// withBlock null, for example index 6 returns null, so callers must check the result.
		/// </summary>
		public System.Windows.Forms.Button cmdBemAuswahl(int index)
		{
			Button withBlock = null;
			switch (index)
			{
				case 0:
					withBlock = cmdBemAuswahl0;
					break;
				case 1:
					withBlock = cmdBemAuswahl1;
					break;
				case 2:
					withBlock = cmdBemAuswahl2;
					break;
				case 3:
					withBlock = cmdBemAuswahl3;
					break;
				case 4:
					withBlock = cmdBemAuswahl4;
					break;
				case 5:
					withBlock = cmdBemAuswahl5;
					break;
			}

			return withBlock;
		}

		/// <summary>
		/// Only indexes 0 and 1 are mapped. cmdBemOk(1) returns cmdBemOk1, which triggers the Esc
		/// callback and not the OK one.
		/// </summary>
		public System.Windows.Forms.Button cmdBemOk(int index)
		{
			Button withBlock = null;
			switch (index)
			{
				case 0:
					withBlock = cmdBemOk0;
					break;
				case 1:
					withBlock = cmdBemOk1;
					break;
			}

			return withBlock;
		}

		public System.Windows.Forms.CheckBox chkBemAnzeige(int index)
		{
			CheckBox withBlock = null;
			switch (index)
			{
				case 0:
					withBlock = chkBemAnzeige0;
					break;
				case 1:
					withBlock = chkBemAnzeige1;
					break;
				case 2:
					withBlock = chkBemAnzeige2;
					break;
				case 3:
					withBlock = chkBemAnzeige3;
					break;
				case 4:
					withBlock = chkBemAnzeige4;
					break;
				case 5:
					withBlock = chkBemAnzeige5;
					break;
			}

			return withBlock;
		}

		/// <summary>
		/// Same 0 to 5 mapping as the check boxes, returning null for any other index.
		/// </summary>
		public System.Windows.Forms.Label lblBemHinweis(int index)
		{
			Label withBlock = null;
			switch (index)
			{
				case 0:
					withBlock = lblBemHinweis0;
					break;
				case 1:
					withBlock = lblBemHinweis1;
					break;
				case 2:
					withBlock = lblBemHinweis2;
					break;
				case 3:
					withBlock = lblBemHinweis3;
					break;
				case 4:
					withBlock = lblBemHinweis4;
					break;
				case 5:
					withBlock = lblBemHinweis5;
					break;
			}

			return withBlock;
		}

		/// <summary>
		/// Only four images exist, so the valid range here is 0 to 3, narrower than for the
		/// buttons, check boxes and labels. Index 4 returns null.
		/// </summary>
		public Telbetra.Construction.Design.Controls.PictureBox imgBemAkt(int index)
		{
			Telbetra.Construction.Design.Controls.PictureBox withBlock = null;
			switch (index)
			{
				case 0:
					withBlock = imgBemAkt0;
					break;
				case 1:
					withBlock = imgBemAkt1;
					break;
				case 2:
					withBlock = imgBemAkt2;
					break;
				case 3:
					withBlock = imgBemAkt3;
					break;
			}

			return withBlock;
		}

		private void chkBemAnzeige_CheckStateChanged(object eventSender, System.EventArgs eventArgs)
		{
			// The index comes from the sender, so one handler serves all six check boxes, and the
			// callback receives which box changed.
			short Index = eventSender.GetIndex();

			try
			{
				// While the bBemCheckAus switch is set, check-state changes are not forwarded at
				// all, including those made by code.
				if (!Publicg.gtSchalter.bBemCheckAus)
				{
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CHK_Click.Invoke(Index);
				}
			}
			catch
			{
				// Any exception from the callback is routed to the program-end-on-error callback
				// instead of propagating out of the event.
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		private void cmdBemOk0_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				// The click is forwarded only when Modul_Initialisiert reports true for 200.
				// Otherwise it is silently ignored.
				if ((Callbacks.Modul_Initialisiert.Invoke(200)))
				{
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CMD_Ok_Click.Invoke();
				}
			}
			catch
			{
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		private void cmdBemOk1_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				if ((Callbacks.Modul_Initialisiert.Invoke(200)))
				{
					// The second OK button forwards to the Esc callback, so cmdBemOk1 acts as
					// cancel.
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CMD_Esc_Click.Invoke();
				}
			}
			catch
			{
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		private void cmdBemOk_KeyDown(object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			// Both OK buttons share this handler. Shift holds the modifier code from Zusatztaste
			// and KeyCode holds the numeric Keys value.
			short Shift = Telbetra.Construction.Design.Forms.DesignPanel.Zusatztaste(eventArgs);
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);
			short Index = eventSender.GetIndex();

			try
			{
				if (Callbacks.Modul_Initialisiert.Invoke(200))
				{
					// Shift and KeyCode are passed by ref, so the callback may change them. The
					// changes stay in these locals and are not written back to eventArgs.
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CMD_Ok_KeyDown.Invoke(ref Shift, ref KeyCode);
				}
			}
			catch
			{
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		private void cmdBemAuswahl_Click(object eventSender, System.EventArgs eventArgs)
		{
			// A button click has no double-click or position, so fixed values are sent: false, 0,
			// 0 and an empty string, with only Index varying between the six buttons.
			bool Doppelklick = false;
			short X = 0;
			short Y = 0;

			short Index = eventSender.GetIndex();

			try
			{
				if ((Callbacks.Modul_Initialisiert.Invoke(200)))
				{
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CMD_Click.Invoke(Index, string.Empty, Doppelklick, X, Y);
				}
			}
			catch
			{
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		private void cmdBemAuswahl_KeyDown(object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			short Shift = Telbetra.Construction.Design.Forms.DesignPanel.Zusatztaste(eventArgs);
			int KeyCode = System.Convert.ToInt32(eventArgs.KeyCode);

			short Index = eventSender.GetIndex();

			try
			{
				if ((Callbacks.Modul_Initialisiert.Invoke(200)))
				{
					// Unlike the OK key handler, this passes the button index so the callback
					// knows which of the six selection buttons had focus.
					Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_CMD_KeyDown.Invoke(Index, ref Shift, ref KeyCode);
				}
			}
			catch
			{
				Telbetra.Construction.Design.Forms.GuiCallbacks.ALLG_ProgrammEndeBeiFehler.Invoke();
			}
		}

		public void HilfTabTextbox_Enter(object sender, System.EventArgs e)
		{
			// The index is fixed, so index 1 marks the forward-tab path and index 2 in the next
			// handler marks the shift-tab path.
			short Index = 1;

			Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_HilfEdit.Invoke(Index);
		}

		public void HilfShiftTabTextbox_Enter(object sender, System.EventArgs e)
		{
			short Index = 2;

			Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_HilfEdit.Invoke(Index);
		}

		/// <summary>
		/// Handlers are attached on Load instead of in the constructor because the controls live in
		/// the shared panel. They are removed again in Dispose, so a disposed page no longer
		/// receives events from the same controls.
		/// </summary>
		private void TabPage_2_Load(object sender, EventArgs e)
		{

			// Every subscription added here must have a matching removal in Dispose. A missing
			// removal leaves the shared control holding a reference to a disposed page.
			cmdBemAuswahl0.Click += cmdBemAuswahl_Click;
			cmdBemAuswahl0.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			cmdBemAuswahl1.Click += this.cmdBemAuswahl_Click;
			cmdBemAuswahl1.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			cmdBemAuswahl2.Click += this.cmdBemAuswahl_Click;
			cmdBemAuswahl2.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			cmdBemAuswahl3.Click += this.cmdBemAuswahl_Click;
			cmdBemAuswahl3.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			cmdBemAuswahl4.Click += this.cmdBemAuswahl_Click;
			cmdBemAuswahl4.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			cmdBemAuswahl5.Click += this.cmdBemAuswahl_Click;
			cmdBemAuswahl5.KeyDown += new KeyEventHandler(cmdBemAuswahl_KeyDown);

			chkBemAnzeige0.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			chkBemAnzeige1.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			chkBemAnzeige2.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			chkBemAnzeige3.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			chkBemAnzeige4.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			chkBemAnzeige5.CheckStateChanged += chkBemAnzeige_CheckStateChanged;

			cmdBemOk0.Click += this.cmdBemOk0_Click;
			cmdBemOk0.KeyDown += this.cmdBemOk_KeyDown;

			cmdBemOk1.Click += this.cmdBemOk1_Click;
			cmdBemOk1.KeyDown += this.cmdBemOk_KeyDown;
		}

		#endregion

		/// <summary>
		/// Uses BEM_HilfEditCmd rather than BEM_HilfEdit, with the same fixed index 2 as the
		/// shift-tab handler.
		/// </summary>
		private void cmdBemOk1_Enter(object sender, EventArgs e)
		{
			short Index = 2;

			Telbetra.Construction.Design.Forms.GuiCallbacks.BEM_HilfEditCmd.Invoke(Index);
		}

		/// <summary>
		/// The canvas handles tab navigation first, deciding whether focus should step over it. The
		/// base class handles the key only when the canvas reports it did not.
		/// </summary>
		protected override bool ProcessTabKey(bool forward)
		{
			var isProcessed = true;
			// Overwrites the initial true, so the result always comes from the canvas or from the
			// base call.
			isProcessed = Canvas.ProcessTabKeyStepOverCanvas(forward, this);
			if (isProcessed == false)
			{
				isProcessed = base.ProcessTabKey(forward);
			}
			return isProcessed;
		}
	}
}
