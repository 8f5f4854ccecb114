/*
 * Wires a tab page to the Fluegel controls held by DockablePanelProxy.Instance and to a drawing
 * Canvas it builds itself, passing user events on to GuiCallbacks. The constructor builds the
 * Canvas through InitializeComponent. Initialize then hooks the Canvas drawing area and help bar
 * to the static handlers in EventHandlers. The Load handler hooks the Fluegel list, buttons, check
 * boxes and text boxes to the handlers in this class. Most handlers run their callback only when
 * Callbacks.Modul_Initialisiert(400) is true, an exception inside a handler's try block goes to
 * GuiCallbacks.ALLG_ProgrammEndeBeiFehler, and Dispose removes the same subscriptions before the
 * base class disposes.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using Telbetra.Construction.Design.Controls;
using Microsoft.VisualBasic;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Telbetra3d.Base;


namespace Telbetra.Construction.Design.Forms
{
	/// <summary>
	/// The controls exposed here are not children of this page; every property below reads them
	/// from DockablePanelProxy.Instance.Fluegel on each access, so each one returns whatever that
	/// shared panel holds at that moment.
	/// </summary>
	public class TabPage_4 : TabPageData
	{
		/// <summary>
		/// List header whose Click hands a value derived from its Tag to
		/// GuiCallbacks.Fluegel_Auswahl; Initialize assigns its images and tooltip source.
		/// </summary>
		public ListenKopf lkFluegel
		{
			get { return DockablePanelProxy.Instance.Fluegel.lkFluegel; }
		}
		/// <summary>
		/// The numbered buttons, labels, text boxes, radio buttons and check boxes below can also
		/// be reached by index through the methods in the calls region.
		/// </summary>
		public Button cmdF1Fluegel0
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel0; }
		}
		public Button cmdF1Fluegel1
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel1; }
		}
		public Button cmdF1Fluegel2
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel2; }
		}
		public Button cmdF1Fluegel3
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel3; }
		}
		public Button cmdF1Fluegel4
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel4; }
		}
		public Button cmdF1Fluegel5
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdF1Fluegel5; }
		}
		public Button cmdFluegelKanteOk0
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdFluegelKanteOk0; }
		}
		public Button cmdFluegelKanteOk1
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdFluegelKanteOk1; }
		}
		public Button cmdFluegelEinfg
		{
			get { return DockablePanelProxy.Instance.Fluegel.cmdFluegelEinfg; }
		}
		public Label lblFluegel0
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel0; }
		}
		public Label lblFluegel1
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel1; }
		}
		public Label lblFluegel2
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel2; }
		}
		public Label lblFluegel3
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel3; }
		}
		public Label lblFluegel4
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel4; }
		}
		public Label lblFluegel5
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel5; }
		}
		public Label lblFluegel6
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegel6; }
		}
		public Label lblFluegelKante0
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante0; }
		}
		public Label lblFluegelKante1
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante1; }
		}
		public Label lblFluegelKante2
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante2; }
		}
		public Label lblFluegelKante3
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante3; }
		}
		public Label lblFluegelKante4
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante4; }
		}
		public Label lblFluegelKante5
		{
			get { return DockablePanelProxy.Instance.Fluegel.lblFluegelKante5; }
		}
		public TextBox ediFluegel0
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel0; }
		}
		public TextBox ediFluegel1
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel1; }
		}
		public TextBox ediFluegel2
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel2; }
		}
		public TextBox ediFluegel3
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel3; }
		}
		public TextBox ediFluegel4
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel4; }
		}
		public TextBox ediFluegel5
		{
			get { return DockablePanelProxy.Instance.Fluegel.ediFluegel5; }
		}
		public RadioButton optFluegelEinfg0
		{
			get { return DockablePanelProxy.Instance.Fluegel.optFluegelEinfg0; }
		}
		public RadioButton optFluegelEinfg1
		{
			get { return DockablePanelProxy.Instance.Fluegel.optFluegelEinfg1; }
		}
		public CheckBox chkFluegel0
		{
			get { return DockablePanelProxy.Instance.Fluegel.chkFluegel0; }
		}
		public CheckBox chkFluegel1
		{
			get { return DockablePanelProxy.Instance.Fluegel.chkFluegel1; }
		}
		/// <summary>
		/// List view whose column, focus, key, mouse and validation events are hooked in the Load
		/// handler and unhooked in Dispose.
		/// </summary>
		public Telbetra.Construction.Design.Controls.ListView livFluegel
		{
			get { return DockablePanelProxy.Instance.Fluegel.livFluegel; }
		}
		/// <summary>
		/// Picture box whose Paint event runs GuiCallbacks.FLG_Paint_BldInnen_Skizze once the Load
		/// handler has hooked it.
		/// </summary>
		public Telbetra.Construction.Design.Controls.PictureBox picFluegelBldinnen
		{
			get { return DockablePanelProxy.Instance.Fluegel.picFluegelBldinnen; }
		}
		public Telbetra.Construction.Design.Controls.PictureBox imgFluegelVerbund
		{
			get { return DockablePanelProxy.Instance.Fluegel.imgFluegelVerbund; }
		}
		public GroupBox rahFluegelEinfg
		{
			get { return DockablePanelProxy.Instance.Fluegel.rahFluegelEinfg; }
		}
		public GroupBox rahFluegelKante
		{
			get { return DockablePanelProxy.Instance.Fluegel.rahFluegelKante; }
		}
		/// <summary>
		/// Time of the last accepted lkFluegel click, taken from DateAndTime.Timer (seconds since
		/// midnight) and handed to KlickPauseVorbei to decide whether a new click counts; it stays
		/// zero until the first accepted click.
		/// </summary>
		float meKlickZeit = 0;

		/// <summary>
		/// Dispose disposes this container only when disposing is true and it is not null.
		/// </summary>
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		/// Drawing surface created in InitializeComponent, either K3Tec or standard; Initialize,
		/// Dispose and ProcessTabKey all rely on it being set.
		/// </summary>
		public Canvas Canvas;
		/// <summary>
		/// Passes 4 to the TabPageData base. InitializeComponent must run first because the K3Tec
		/// check and all later setup use the Canvas it creates.
		/// </summary>
		public TabPage_4() : base(4)
		{
			InitializeComponent();
			if (Canvas.IsK3Tec())
			{
				AddK3TecStyles();
			}


			// These values are set after InitializeComponent and override its Name and Size, so
			// the page ends up named conFluegel at 1002 by 618, filling its parent, rather than
			// TabPage_4 at 784 by 472.
			this.SuspendLayout();

			this.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Location = new System.Drawing.Point(3, 3);
			this.Name = "conFluegel";
			this.Size = new System.Drawing.Size(1002, 618);
			this.TabIndex = 0;


			this.ResumeLayout(false);

		}

		/// <summary>
		/// Does nothing in design mode. Dispose removes the same HelpBar, DrawingArea and MouseMove
		/// subscriptions added here, so a handler added here without a matching removal there stays
		/// attached.
		/// </summary>
		public override void Initialize()
		{
			if (!this.DesignMode)
			{
				// Images come from DesignPanel.imlProg and are assigned to header slots by
				// ImageSetzen; the slot-to-image pairs are fixed here, so reordering that image
				// list changes what each slot shows.
				this.lkFluegel.Imageliste = DesignPanel.imlProg;
				this.lkFluegel.ImageSetzen((short)1, 40);
				this.lkFluegel.ImageSetzen((short)2, 41);
				this.lkFluegel.ImageSetzen((short)3, 42);
				this.lkFluegel.ImageSetzen((short)4, 43);
				this.lkFluegel.ImageSetzen((short)6, 39);

				// Tooltip text is fetched through Public60.gdelTextHolen; TagAuswerten runs only
				// after the images and the delegate are in place.
				this.lkFluegel.ToolTipDelegate = Public60.gdelTextHolen;

				this.lkFluegel.TagAuswerten();

				// Canvas events go to static handlers in EventHandlers, not to methods of this
				// class.
				this.Canvas.HelpBar.GotFocus += new System.EventHandler(EventHandlers.picHilfe_GotFocus);
				this.Canvas.HelpBar.Paint += new System.Windows.Forms.PaintEventHandler(EventHandlers.picHilfe_Paint);

				// The drawing area can be null, so its ten events are hooked only when it exists;
				// Dispose applies the same check before removing them.
				if (this.Canvas.DrawingArea != null)
				{
					this.Canvas.DrawingArea.Click += new System.EventHandler(EventHandlers.picMassbild_Click);
					this.Canvas.DrawingArea.DoubleClick += new System.EventHandler(EventHandlers.picMassbild_DoubleClick);
					this.Canvas.DrawingArea.MouseDown += new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseDown);
					this.Canvas.DrawingArea.MouseMove += new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseMove);
					this.Canvas.DrawingArea.MouseUp += new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseUp);
					this.Canvas.DrawingArea.KeyDown += new System.Windows.Forms.KeyEventHandler(EventHandlers.picMassbild_KeyDown);
					this.Canvas.DrawingArea.Paint += new System.Windows.Forms.PaintEventHandler(EventHandlers.picMassbild_Paint);
					this.Canvas.DrawingArea.DragDrop += new System.Windows.Forms.DragEventHandler(EventHandlers.picMassbild_DragDrop);
					this.Canvas.DrawingArea.DragOver += new System.Windows.Forms.DragEventHandler(EventHandlers.picMassbild_DragOver);
					this.Canvas.DrawingArea.GotFocus += new System.EventHandler(EventHandlers.picMassbild_GotFocus);
				}

				// The page's own MouseMove also goes to a static handler in EventHandlers.
				this.MouseMove += new System.Windows.Forms.MouseEventHandler(EventHandlers.EventPropertiesMouseMove);

			}
		}

		/// <summary>
		/// Hands the Canvas built in InitializeComponent to code that works through TabPageData.
		/// </summary>
		public override Canvas GetCanvas()
		{
			return this.Canvas;
		}

		/// <summary>
		/// Runs the removals only while IsDisposed is false. Each removal builds a new delegate,
		/// which still matches the one added earlier because delegates compare equal by target and
		/// method.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (!IsDisposed)
			{
				// Any exception while unhooking is swallowed by the empty catch, and the finally
				// block still calls base.Dispose, so a partly unhooked page is still disposed.
				try
				{
					this.Canvas.HelpBar.GotFocus -= new System.EventHandler(EventHandlers.picHilfe_GotFocus);
					this.Canvas.HelpBar.Paint -= new System.Windows.Forms.PaintEventHandler(EventHandlers.picHilfe_Paint);

					if (this.Canvas.DrawingArea != null)
					{
						this.Canvas.DrawingArea.Click -= new System.EventHandler(EventHandlers.picMassbild_Click);
						this.Canvas.DrawingArea.DoubleClick -= new System.EventHandler(EventHandlers.picMassbild_DoubleClick);
						this.Canvas.DrawingArea.MouseDown -= new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseDown);
						this.Canvas.DrawingArea.MouseMove -= new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseMove);
						this.Canvas.DrawingArea.MouseUp -= new System.Windows.Forms.MouseEventHandler(EventHandlers.picMassbild_MouseUp);
						this.Canvas.DrawingArea.KeyDown -= new System.Windows.Forms.KeyEventHandler(EventHandlers.picMassbild_KeyDown);
						this.Canvas.DrawingArea.Paint -= new System.Windows.Forms.PaintEventHandler(EventHandlers.picMassbild_Paint);
						this.Canvas.DrawingArea.DragDrop -= new System.Windows.Forms.DragEventHandler(EventHandlers.picMassbild_DragDrop);
						this.Canvas.DrawingArea.DragOver -= new System.Windows.Forms.DragEventHandler(EventHandlers.picMassbild_DragOver);
						this.Canvas.DrawingArea.GotFocus -= new System.EventHandler(EventHandlers.picMassbild_GotFocus);
					}

					this.MouseMove -= new System.Windows.Forms.MouseEventHandler(EventHandlers.EventPropertiesMouseMove);

					if (disposing && components != null)
					{
						components.Dispose();
					}
					// Walks the shared Fluegel panel recursively and removes the text-box and
					// cmdF1 button handlers that ProcessControls added there.
					UnprocessControls(DockablePanelProxy.Instance.Fluegel.Controls);
					// These removals mirror the Load handler, which hooks them only outside design
					// mode.
					if (!this.DesignMode)
					{
						livFluegel.ColumnClick -= new ColumnClickEventHandler(livFluegel_ColumnClick);
						livFluegel.DoubleClick -= new EventHandler(livFluegel_DoubleClick);
						livFluegel.Enter -= new EventHandler(livFluegel_Enter);
						livFluegel.KeyDown -= new KeyEventHandler(livFluegel_KeyDown);
						livFluegel.KeyUp -= new KeyEventHandler(livFluegel_KeyUp);
						livFluegel.Leave -= new EventHandler(livFluegel_Leave);
						livFluegel.MouseUp -= new MouseEventHandler(livFluegel_MouseUp);
						livFluegel.Validating -= new System.ComponentModel.CancelEventHandler(livFluegel_Validating);
						this.cmdFluegelEinfg.Click -= new System.EventHandler(this.cmdFluegelEinfg_Click);
						optFluegelEinfg(0).CheckedChanged -= new EventHandler(optFluegelEinfg_CheckedChanged);
						optFluegelEinfg(1).CheckedChanged -= new EventHandler(optFluegelEinfg_CheckedChanged);
						this.cmdFluegelKanteOk0.Click -= new System.EventHandler(this.cmdFluegelKanteOk_Click);
						this.cmdFluegelKanteOk1.Click -= new System.EventHandler(this.cmdFluegelKanteOk_Click);
						this.chkFluegel(0).CheckStateChanged -= new System.EventHandler(this.chkFluegel_CheckStateChanged);
						this.chkFluegel(1).CheckStateChanged -= new System.EventHandler(this.chkFluegel_CheckStateChanged);
						this.lkFluegel.Click -= new System.EventHandler(this.lkFluegel_Click);
						this.picFluegelBldinnen.Paint -= new System.Windows.Forms.PaintEventHandler(this.picFluegelBldinnen_Paint);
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

		#region "calls"

		/// <summary>
		/// Maps index 0 to 5 to the matching button; any other index returns null, so callers must
		/// check the result before use.
		/// </summary>
		public Button cmdF1Fluegel(int index)
		{
			Button _cmdF1Fluegel = null;
			switch (index)
			{
				case 0:
					_cmdF1Fluegel = this.cmdF1Fluegel0;
					break;
				case 1:
					_cmdF1Fluegel = this.cmdF1Fluegel1;
					break;
				case 2:
					_cmdF1Fluegel = this.cmdF1Fluegel2;
					break;
				case 3:
					_cmdF1Fluegel = this.cmdF1Fluegel3;
					break;
				case 4:
					_cmdF1Fluegel = this.cmdF1Fluegel4;
					break;
				case 5:
					_cmdF1Fluegel = this.cmdF1Fluegel5;
					break;
			}
			return _cmdF1Fluegel;
		}

		/// <summary>
		/// Index 0 or 1 only; any other value returns null.
		/// </summary>
		public Button cmdFluegelKanteOk(int index)
		{
			Button _cmdFluegelKanteOk = null;
			switch (index)
			{
				case 0:
					_cmdFluegelKanteOk = this.cmdFluegelKanteOk0;
					break;
				case 1:
					_cmdFluegelKanteOk = this.cmdFluegelKanteOk1;
					break;
			}
			return _cmdFluegelKanteOk;
		}

		/// <summary>
		/// Index 0 or 1 only; any other value returns null.
		/// </summary>
		public CheckBox chkFluegel(int index)
		{
			CheckBox _chkFluegel = null;
			switch (index)
			{
				case 0:
					_chkFluegel = this.chkFluegel0;
					break;
				case 1:
					_chkFluegel = this.chkFluegel1;
					break;
			}
			return _chkFluegel;
		}

		/// <summary>
		/// Seven labels, index 0 to 6; for example lblFluegel(7) returns null.
		/// </summary>
		public Label lblFluegel(int index)
		{
			Label _lblFluegel = null;
			switch (index)
			{
				case 0:
					_lblFluegel = this.lblFluegel0;
					break;
				case 1:
					_lblFluegel = this.lblFluegel1;
					break;
				case 2:
					_lblFluegel = this.lblFluegel2;
					break;
				case 3:
					_lblFluegel = this.lblFluegel3;
					break;
				case 4:
					_lblFluegel = this.lblFluegel4;
					break;
				case 5:
					_lblFluegel = this.lblFluegel5;
					break;
				case 6:
					_lblFluegel = this.lblFluegel6;
					break;
			}
			return _lblFluegel;
		}

		/// <summary>
		/// Index 0 to 5; any other value returns null.
		/// </summary>
		public Label lblFluegelKante(int index)
		{
			Label _lblFluegelKante = null;
			switch (index)
			{
				case 0:
					_lblFluegelKante = this.lblFluegelKante0;
					break;
				case 1:
					_lblFluegelKante = this.lblFluegelKante1;
					break;
				case 2:
					_lblFluegelKante = this.lblFluegelKante2;
					break;
				case 3:
					_lblFluegelKante = this.lblFluegelKante3;
					break;
				case 4:
					_lblFluegelKante = this.lblFluegelKante4;
					break;
				case 5:
					_lblFluegelKante = this.lblFluegelKante5;
					break;
			}
			return _lblFluegelKante;
		}

		/// <summary>
		/// Unlike the other lookups this never returns null: an index outside 0 to 5, such as 9 or
		/// -1, falls back to ediFluegel0.
		/// </summary>
		public TextBox ediFluegel(int index)
		{
			TextBox ediFluegel;
			switch (index)
			{
				case 0:
					ediFluegel = ediFluegel0;
					break;
				case 1:
					ediFluegel = ediFluegel1;
					break;
				case 2:
					ediFluegel = ediFluegel2;
					break;
				case 3:
					ediFluegel = ediFluegel3;
					break;
				case 4:
					ediFluegel = ediFluegel4;
					break;
				case 5:
					ediFluegel = ediFluegel5;
					break;
				default:
					ediFluegel = ediFluegel0;
					break;
			}
			return ediFluegel;
		}

		/// <summary>
		/// Index 0 or 1; any other value returns null, so the Load handler and Dispose use only
		/// these two.
		/// </summary>
		public RadioButton optFluegelEinfg(int index)
		{
			RadioButton _optFluegelEinfg = null;
			switch (index)
			{
				case 0:
					_optFluegelEinfg = this.optFluegelEinfg0;
					break;
				case 1:
					_optFluegelEinfg = this.optFluegelEinfg1;
					break;
			}
			return _optFluegelEinfg;
		}


		#endregion "calls"

		#region Callbacks

		/// <summary>
		/// Acts only for the radio button that became checked, so the partner that unchecks in the
		/// same click is ignored. Unlike most handlers here it skips the Modul_Initialisiert check
		/// and is instead muted while Publicg.gtSchalter.bBemCheckAus is set.
		/// </summary>
		private void optFluegelEinfg_CheckedChanged(object eventSender, EventArgs eventArgs)
		{
			if (((RadioButton)eventSender).Checked)
			{
				// Index is passed by ref, so FLG_OptEinfg may change it, but the changed value is
				// not read afterwards.
				short Index = eventSender.GetIndex();
				try
				{
					if (!Publicg.gtSchalter.bBemCheckAus)
					{
						GuiCallbacks.FLG_OptEinfg(ref Index);
					}
				}
				catch
				{
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
			}
		}

		/// <summary>
		/// Sends the key code with a fixed -1 in place of the modifier value, through the same
		/// FLG_Edit_KeyDown callback the KeyDown handler uses, then runs
		/// DesignPanel.EingabeAnzahlPruefung on the text box found by the sender's index.
		/// </summary>
		private void ediFluegel_KeyUp(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short nZusatztaste = -1;
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_KeyDown(ref nZusatztaste, ref KeyCode);
					DesignPanel.EingabeAnzahlPruefung(ediFluegel(Index));
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}

		}

		/// <summary>
		/// Each text change reports the sender's index to FLG_Edit_Change; TextChanged also fires
		/// when text is set from code.
		/// </summary>
		private void ediFluegel_TextChanged(Object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_Change(ref Index);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Focus entering a box reports the sender's index to FLG_Edit_GotFokus.
		/// </summary>
		private void ediFluegel_Enter(Object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_GotFokus(ref Index);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Modifier state comes from DesignPanel.Zusatztaste. Both values go by ref, but the
		/// handler never copies them back to the event args, so the callback cannot change the key
		/// the text box sees.
		/// </summary>
		private void ediFluegel_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Zusatztaste = DesignPanel.Zusatztaste(eventArgs);
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_KeyDown(ref Zusatztaste, ref KeyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The callback can rewrite or swallow the typed character through the by-ref KeyAscii.
		/// </summary>
		private void ediFluegel_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			int KeyAscii = (int)(eventArgs.KeyChar);
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_KeyPress(ref KeyAscii);
				}
				// A result of 255 or less replaces KeyChar through Strings.Chr, and a result of 0
				// also sets Handled, so the text box drops the key. For example, if
				// FLG_Edit_KeyPress turns 97 into 0, KeyChar becomes Chr(0) and the key is
				// suppressed. Values above 255 leave KeyChar as typed. These steps run even when
				// the module check fails, in which case KeyChar is rewritten with its own value.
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
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Cancel is copied into a local, passed by ref to FLG_Edit_Validate and written back, so
		/// the callback can keep focus in the box by setting it to true.
		/// </summary>
		private void ediFluegel_Validating(Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
			bool Cancel = eventArgs.Cancel;
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Edit_Validate(ref Cancel);
				}
				eventArgs.Cancel = Cancel;
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Drawing is left to FLG_Paint_BldInnen_Skizze; the PaintEventArgs and its Graphics are
		/// not passed on.
		/// </summary>
		private void picFluegelBldinnen_Paint(Object eventSender, PaintEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_Paint_BldInnen_Skizze();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Runs FLG_CmdEinfg only once the module check passes.
		/// </summary>
		private void cmdFluegelEinfg_Click(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_CmdEinfg();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Only raises bGotFokusKanteEinfg in the shared switch state; no callback is called.
		/// </summary>
		private void cmdFluegelEinfg_Enter(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				Publicg.gtSchalter.bGotFokusKanteEinfg = true;
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Shared by every button that ProcessControls matched by the cmdF1 prefix; the sender's
		/// index tells them apart.
		/// </summary>
		private void cmdF1Fluegel_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_cmdF1(Index);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Shared by cmdFluegelKanteOk0 and cmdFluegelKanteOk1, which are told apart by the
		/// sender's index and passed by ref to FLG_CmdKante.
		/// </summary>
		private void cmdFluegelKanteOk_Click(Object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_CmdKante(ref Index);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Acts only when KlickPauseVorbei(meKlickZeit) returns true, and only such an accepted
		/// click updates meKlickZeit.
		/// </summary>
		private void lkFluegel_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					if (KlickPauseVorbei(meKlickZeit))
					{
						meKlickZeit = Convert.ToSingle(DateAndTime.Timer);
						short Index;
						short nAbwahl = 0;
						// The header's Tag must hold a number. A non-numeric or null Tag makes
						// short.Parse throw, which ends in ALLG_ProgrammEndeBeiFehler. The value
						// is shifted by 8 minus 1, so a Tag of "2" selects 2 + 8 - 1 = 9.
						Index = short.Parse((string)((ListenKopf)sender).Tag);
						nAbwahl = 8;
						GuiCallbacks.Fluegel_Auswahl(Index + nAbwahl - 1);
					}
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Only a click on the first column calls FLG_ListView_AlleSelektieren; clicks on other
		/// columns do nothing.
		/// </summary>
		private void livFluegel_ColumnClick(Object eventSender, ColumnClickEventArgs eventArgs)
		{
			ColumnHeader ColumnHeader = this.livFluegel.Columns[eventArgs.Column];
			try
			{
				if ((ColumnHeader.Index == 0) && Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_AlleSelektieren();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}

		}

		/// <summary>
		/// DoubleClick carries no position, so the cursor's screen position is converted to list
		/// client coordinates and passed to FLG_Listview_DBLCLICK.
		/// </summary>
		private void livFluegel_DoubleClick(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					Point Point = ((Telbetra.Construction.Design.Controls.ListView)eventSender).PointToClient(System.Windows.Forms.Cursor.Position);
					GuiCallbacks.FLG_Listview_DBLCLICK(Point);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}


		/// <summary>
		/// Focus entering and leaving the list are reported separately, to FLG_ListView_GotFokus
		/// here and FLG_ListView_LostFokus in the Leave handler.
		/// </summary>
		private void livFluegel_Enter(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_GotFokus();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// The key code and the DesignPanel.Zusatztaste modifier value go by ref, but changes made
		/// by the callback are not copied back to the event args.
		/// </summary>
		private void livFluegel_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Zusatztaste = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_KeyDown(ref Zusatztaste, ref KeyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		private void livFluegel_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Zusatztaste = DesignPanel.Zusatztaste(eventArgs);
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_KeyUp(ref Zusatztaste, ref KeyCode);
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}


		private void livFluegel_Leave(Object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_LostFokus();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Mouse position and button are not passed on; FLG_ListView_MouseUp takes no arguments.
		/// </summary>
		private void livFluegel_MouseUp(Object eventSender, MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_MouseUp();
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}

		/// <summary>
		/// Uses the same copy-in, copy-out of Cancel as the text-box validator, so
		/// FLG_ListView_Validate can keep focus in the list.
		/// </summary>
		private void livFluegel_Validating(Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
			bool Cancel = eventArgs.Cancel;
			try
			{
				if (Callbacks.Modul_Initialisiert(400))
				{
					GuiCallbacks.FLG_ListView_Validate(ref Cancel);
				}
				eventArgs.Cancel = Cancel;
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}



		#endregion Callbacks

		#region TabPage
		/// <summary>
		/// Hooked to Load in InitializeComponent. Scans both this page's own controls and the
		/// shared Fluegel panel for text boxes and cmdF1 buttons. Then, outside design mode, it
		/// hooks the list, the insert button, the radio buttons, the edge OK buttons, the check
		/// boxes, the header and the picture box.
		/// </summary>
		private void TabPage_4_Load(System.Object sender, System.EventArgs e)
		{
			ProcessControls(this.Controls);
			ProcessControls(DockablePanelProxy.Instance.Fluegel.Controls);

			if (!this.DesignMode)
			{
				livFluegel.ColumnClick += new ColumnClickEventHandler(livFluegel_ColumnClick);
				livFluegel.DoubleClick += new EventHandler(livFluegel_DoubleClick);
				livFluegel.Enter += new EventHandler(livFluegel_Enter);
				livFluegel.KeyDown += new KeyEventHandler(livFluegel_KeyDown);
				livFluegel.KeyUp += new KeyEventHandler(livFluegel_KeyUp);
				livFluegel.Leave += new EventHandler(livFluegel_Leave);
				livFluegel.MouseUp += new MouseEventHandler(livFluegel_MouseUp);
				livFluegel.Validating += new System.ComponentModel.CancelEventHandler(livFluegel_Validating);

				// The list draws its small icons from the same image list that Initialize gives
				// the header.
				livFluegel.SmallImageList = DesignPanel.imlProg;

				this.cmdFluegelEinfg.Click += new System.EventHandler(this.cmdFluegelEinfg_Click);
				optFluegelEinfg(0).CheckedChanged += new EventHandler(optFluegelEinfg_CheckedChanged);
				optFluegelEinfg(1).CheckedChanged += new EventHandler(optFluegelEinfg_CheckedChanged);
				this.cmdFluegelKanteOk0.Click += new System.EventHandler(this.cmdFluegelKanteOk_Click);
				this.cmdFluegelKanteOk1.Click += new System.EventHandler(this.cmdFluegelKanteOk_Click);
				this.chkFluegel(0).CheckStateChanged += new System.EventHandler(this.chkFluegel_CheckStateChanged);
				this.chkFluegel(1).CheckStateChanged += new System.EventHandler(this.chkFluegel_CheckStateChanged);
				this.lkFluegel.Click += new System.EventHandler(this.lkFluegel_Click);
				this.picFluegelBldinnen.Paint += new System.Windows.Forms.PaintEventHandler(this.picFluegelBldinnen_Paint);
			}
			
		}

		/// <summary>
		/// This function iterate through the controls in the Tab Page 'TabPage_4' on DesignPanel
		/// and register the events to these control.
		/// </summary>
		/// <param name="ctrls">The controls in the panel.</param>
		private void ProcessControls(Control.ControlCollection ctrls)
		{
			// Process the events which doesn't DealWith in Designer.
			foreach (Control ctrl in ctrls)
			{
				// Exact type comparison: a control whose class derives from TextBox or Button is
				// not matched, whatever its name.
				if (ctrl.GetType() == typeof(TextBox))
				{
					// ---------- Register the Events to ediFluegel (0-5)'s events.
					TextBox ctrl1 = (TextBox)ctrl;
					// The name prefix picks out ediFluegel0 to 5 and any other box whose name
					// starts the same way; each matched box gets all six edit handlers.
					if (ctrl1.Name.StartsWith("ediFluegel"))
					{
						ctrl1.Enter += ediFluegel_Enter;
						ctrl1.TextChanged += ediFluegel_TextChanged;
						ctrl1.KeyDown += ediFluegel_KeyDown;
						ctrl1.KeyUp += ediFluegel_KeyUp;
						ctrl1.KeyPress += ediFluegel_KeyPress;
						ctrl1.Validating += ediFluegel_Validating;
					}
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					// ---------- Register the Events to cmdF1Fluegel (0-5)'s events.
					Button ctrl1 = (Button)ctrl;
					// Any plain Button whose name starts with cmdF1 gets the click handler, not
					// only the six cmdF1Fluegel buttons.
					if (ctrl1.Name.StartsWith("cmdF1"))
					{
						ctrl1.Click += cmdF1Fluegel_Click;
					}
				}

				// Recursion reaches controls nested in group boxes and panels; every control is
				// descended into, whether it matched or not.
				ProcessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// Mirrors ProcessControls with the same type and name tests and removes each handler it
		/// added; removing a handler that was never added leaves the event unchanged.
		/// </summary>
		private void UnprocessControls(Control.ControlCollection ctrls)
		{
			foreach (Control ctrl in ctrls)
			{
				if (ctrl.GetType() == typeof(TextBox))
				{
					TextBox ctrl1 = (TextBox)ctrl;
					if (ctrl1.Name.StartsWith("ediFluegel"))
					{
						ctrl1.Enter -= ediFluegel_Enter;
						ctrl1.TextChanged -= ediFluegel_TextChanged;
						ctrl1.KeyDown -= ediFluegel_KeyDown;
						ctrl1.KeyUp -= ediFluegel_KeyUp;
						ctrl1.KeyPress -= ediFluegel_KeyPress;
						ctrl1.Validating -= ediFluegel_Validating;
					}
				}
				else if (ctrl.GetType() == typeof(Button))
				{
					Button ctrl1 = (Button)ctrl;
					if (ctrl1.Name.StartsWith("cmdF1"))
					{
						ctrl1.Click -= cmdF1Fluegel_Click;
					}
				}

				UnprocessControls(ctrl.Controls);
			}
		}

		/// <summary>
		/// Gives the Canvas the first chance to handle Tab so focus can step over it; a true result
		/// stops the default tab handling.
		/// </summary>
		protected override bool ProcessTabKey(bool forward)
		{
			if (Canvas.ProcessTabKeyStepOverCanvas(forward, this))
			{
				return true;
			}

			return base.ProcessTabKey(forward);
		}



		#endregion TabPage

		#region Event Registration on the controls

		/// <summary>
		/// Muted while bBemCheckAus is set, then gated on Modul_Initialisiert. The new state goes
		/// as a short: Unchecked 0, Checked 1, Indeterminate 2. The check box is looked up again by
		/// index, so an index other than 0 or 1 yields null and the resulting exception ends in
		/// ALLG_ProgrammEndeBeiFehler.
		/// </summary>
		private void chkFluegel_CheckStateChanged(Object eventSender, EventArgs eventArgs)
		{
			short Index = eventSender.GetIndex();
			try
			{
				if (!Publicg.gtSchalter.bBemCheckAus)
				{
					if (Callbacks.Modul_Initialisiert(400))
					{
						GuiCallbacks.FLG_Chk_Klick(Index, (short)chkFluegel(Index).CheckState);
					}
				}
			}
			catch
			{
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}



		#endregion Event Registration on the controls

		#region Windows Form Designer generated code

		/// <summary>
		/// Builds and lays out the Canvas; the debugger steps over this method. The flag
		/// bK3Tec_Fluegelzeichnungsfenster decides between a K3Tec canvas, which also gets mouse
		/// and view event interfaces, and a standard one. The drawing area can be null, so
		/// BeginInit, EndInit and its settings are skipped then. The sizes fit together: the
		/// 774-wide drawing area at x 5 leaves 5 on each side of the 784-wide canvas, and the help
		/// bar at y 411 sits 4 below the drawing area's bottom at 407 and ends at 467, inside the
		/// 472-high canvas.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			if (Publicg.gtSchalter.bK3Tec_Fluegelzeichnungsfenster)
			{
				this.Canvas = new Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.K3Tec, true, true);
				this.Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				this.Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
			}
			else
			{
				this.Canvas = new Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.Standard, true, true);
			}
			if (this.Canvas.DrawingArea != null)
			{
				((System.ComponentModel.ISupportInitialize)this.Canvas.DrawingArea).BeginInit();
			}
			this.Canvas.SuspendLayout();
			this.SuspendLayout();
			//
			// Canvas
			//
			this.Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
			if (this.Canvas.DrawingArea != null)
			{
				this.Canvas.DrawingArea.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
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
				this.Canvas.DrawingArea.TransformActive = false;
				this.Canvas.DrawingArea.TransformOriginX = 0d;
				this.Canvas.DrawingArea.TransformOriginY = 0d;
				this.Canvas.DrawingArea.TransformScaleFactorFloat = 1f;
			}
			this.Canvas.HelpBar.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.Canvas.HelpBar.BackColor = System.Drawing.SystemColors.Control;
			this.Canvas.HelpBar.Cursor = System.Windows.Forms.Cursors.Default;
			this.Canvas.HelpBar.ForeColor = System.Drawing.SystemColors.WindowText;
			this.Canvas.HelpBar.Location = new System.Drawing.Point(5, 411);
			this.Canvas.HelpBar.Name = "HelpBar";
			this.Canvas.HelpBar.Rows = 4;
			this.Canvas.HelpBar.Size = new System.Drawing.Size(774, 56);
			this.Canvas.HelpBar.TabIndex = 1;
			this.Canvas.HelpBar.TabStop = false;
			this.Canvas.Location = new System.Drawing.Point(0, 0);
			this.Canvas.Name = "Canvas";
			this.Canvas.ShowHelp = true;
			this.Canvas.Size = new System.Drawing.Size(784, 472);
			this.Canvas.TabIndex = 0;
			//
			// TabPage_4
			//
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(this.Canvas);
			this.Name = "TabPage_4";
			this.Size = new System.Drawing.Size(784, 472);
			this.Load += new System.EventHandler(this.TabPage_4_Load);
			if (this.Canvas.DrawingArea != null)
			{
				((System.ComponentModel.ISupportInitialize)this.Canvas.DrawingArea).EndInit();
			}
			this.Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

	}
}
