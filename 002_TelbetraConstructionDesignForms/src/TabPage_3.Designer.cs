namespace Telbetra.Construction.Design.Forms
{
	using Microsoft.VisualBasic;
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Diagnostics;
	using System.Windows.Forms;
	using Telbetra.Construction.Design.Controls;
	using Telbetra.Construction.Design.Forms.DockablePanel;
	using Telbetra.Framework;
	
	public class TabPage_3 : Telbetra.Construction.Design.Forms.TabPageData
	{
		//Für Mausklicks
		private float meKlickZeit = 0;
		
		public Telbetra.Construction.Design.Controls.Canvas Canvas;
		
		public TabPage_3()
			: base(3)
		{
			InitializeComponent();
			if (Canvas.IsK3Tec())
			{
				this.AddK3TecStyles();
			}
            
			this.SuspendLayout();
			this.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Location = new System.Drawing.Point(3, 3);
			this.Name = "conBeschlag";
			this.Size = new System.Drawing.Size(1002, 618);
			this.TabIndex = 0;
			this.ResumeLayout(false);
		}
		
		// Diese Methode wird nach dem Laden der Form aufgerufen
		public override void Initialize()
		{
			//Hauptbildschirmeigenschaften
			if (!DesignMode)
            {
				//Kopf
				lkBeschlag.Imageliste = DesignPanel.imlProg;
				lkBeschlag.ImageSetzen(1, 108);
				lkBeschlag.ImageSetzen(3, 39);
				lkBeschlag.ToolTipDelegate = Public60.gdelTextHolen;
				lkBeschlag.TagAuswerten();
				
				
				Canvas.HelpBar.GotFocus += new EventHandler(EventHandlers.picHilfe_GotFocus);
				Canvas.HelpBar.Paint += new PaintEventHandler(EventHandlers.picHilfe_Paint);
				if (Canvas.DrawingArea != null)
				{
					Canvas.DrawingArea.Click += new EventHandler(EventHandlers.picMassbild_Click);
					Canvas.DrawingArea.DoubleClick += new EventHandler(EventHandlers.picMassbild_DoubleClick);
					Canvas.DrawingArea.MouseDown += new MouseEventHandler(EventHandlers.picMassbild_MouseDown);
					Canvas.DrawingArea.MouseMove += new MouseEventHandler(EventHandlers.picMassbild_MouseMove);
					Canvas.DrawingArea.MouseUp += new MouseEventHandler(EventHandlers.picMassbild_MouseUp);
					Canvas.DrawingArea.KeyDown += new KeyEventHandler(EventHandlers.picMassbild_KeyDown);
					Canvas.DrawingArea.Paint += new PaintEventHandler(EventHandlers.picMassbild_Paint);
					Canvas.DrawingArea.DragDrop += new DragEventHandler(EventHandlers.picMassbild_DragDrop);
					Canvas.DrawingArea.DragOver += new DragEventHandler(EventHandlers.picMassbild_DragOver);
					Canvas.DrawingArea.GotFocus += new EventHandler(EventHandlers.picMassbild_GotFocus);
				}
				
				this.MouseMove += new System.Windows.Forms.MouseEventHandler(EventHandlers.EventPropertiesMouseMove);
			}
		}
		
		
		public System.Windows.Forms.TextBox ediBeschlag0
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.ediBeschlag0; }
		}
		public System.Windows.Forms.TextBox ediBeschlag1
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.ediBeschlag1; }
		}
		public System.Windows.Forms.TextBox ediBeschlag2
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.ediBeschlag2; }
		}
		public System.Windows.Forms.TextBox ediBeschlag3
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.ediBeschlag3; }
		}
		public System.Windows.Forms.Label lblBeschlag0
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.lblBeschlag0; }
		}
		public System.Windows.Forms.Label lblBeschlag1
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.lblBeschlag1; }
		}
		public System.Windows.Forms.Label lblBeschlag2
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.lblBeschlag2; }
		}
		public System.Windows.Forms.Label lblBeschlag3
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.lblBeschlag3; }
		}
		public Telbetra.Construction.Design.Controls.ListenKopf lkBeschlag
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.lkBeschlag; }
		}
		public Telbetra.Construction.Design.Controls.ListView livBeschlag
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.livBeschlag; }
		}
		public System.Windows.Forms.Button cmdF1Beschlag0
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.cmdF1Beschlag0; }
		}
		public System.Windows.Forms.Button cmdF1Beschlag1
		{
			get { return SingletonBase<DockablePanelProxy, Lazy<DockablePanelProxy>>.Instance.Beschlag.cmdF1Beschlag1; }
		}
		public override Telbetra.Construction.Design.Controls.Canvas GetCanvas()
		{
			return Canvas;
		}
		
		
		#region Windows Form Designer generated code
		
		protected override void Dispose(bool disposing)
		{
			if (!IsDisposed)
			{
				try
				{
					Canvas.HelpBar.GotFocus -= new EventHandler(EventHandlers.picHilfe_GotFocus);
					Canvas.HelpBar.Paint -= new PaintEventHandler(EventHandlers.picHilfe_Paint);
					if (Canvas.DrawingArea != null)
					{
						Canvas.DrawingArea.Click -= new EventHandler(EventHandlers.picMassbild_Click);
						Canvas.DrawingArea.DoubleClick -= new EventHandler(EventHandlers.picMassbild_DoubleClick);
						Canvas.DrawingArea.MouseDown -= new MouseEventHandler(EventHandlers.picMassbild_MouseDown);
						Canvas.DrawingArea.MouseMove -= new MouseEventHandler(EventHandlers.picMassbild_MouseMove);
						Canvas.DrawingArea.MouseUp -= new MouseEventHandler(EventHandlers.picMassbild_MouseUp);
						Canvas.DrawingArea.KeyDown -= new KeyEventHandler(EventHandlers.picMassbild_KeyDown);
						Canvas.DrawingArea.Paint -= new PaintEventHandler(EventHandlers.picMassbild_Paint);
						Canvas.DrawingArea.DragDrop -= new DragEventHandler(EventHandlers.picMassbild_DragDrop);
						Canvas.DrawingArea.DragOver -= new DragEventHandler(EventHandlers.picMassbild_DragOver);
						Canvas.DrawingArea.GotFocus -= new EventHandler(EventHandlers.picMassbild_GotFocus);
					}
					
					this.MouseMove -= new System.Windows.Forms.MouseEventHandler(EventHandlers.EventPropertiesMouseMove);
					
					if (disposing)
					{
						if (components != null)
						{
							components.Dispose();
						}
					}
					this.ediBeschlag0.Enter -= new System.EventHandler(this.ediBeschlag_Enter);
					this.ediBeschlag1.Enter -= new System.EventHandler(this.ediBeschlag_Enter);
					this.ediBeschlag2.Enter -= new System.EventHandler(this.ediBeschlag_Enter);
					this.ediBeschlag3.Enter -= new System.EventHandler(this.ediBeschlag_Enter);
					this.ediBeschlag0.TextChanged -= new System.EventHandler(this.ediBeschlag_TextChanged);
					this.ediBeschlag1.TextChanged -= new System.EventHandler(this.ediBeschlag_TextChanged);
					this.ediBeschlag2.TextChanged -= new System.EventHandler(this.ediBeschlag_TextChanged);
					this.ediBeschlag3.TextChanged -= new System.EventHandler(this.ediBeschlag_TextChanged);
					this.ediBeschlag0.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
					this.ediBeschlag1.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
					this.ediBeschlag2.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
					this.ediBeschlag3.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
					this.ediBeschlag0.KeyUp -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
					this.ediBeschlag1.KeyUp -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
					this.ediBeschlag2.KeyUp -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
					this.ediBeschlag3.KeyUp -= new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
					this.ediBeschlag0.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
					this.ediBeschlag1.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
					this.ediBeschlag2.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
					this.ediBeschlag3.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
					this.ediBeschlag0.Validating -= new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
					this.ediBeschlag1.Validating -= new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
					this.ediBeschlag2.Validating -= new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
					this.ediBeschlag3.Validating -= new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
					this.cmdF1Beschlag0.Click -= new System.EventHandler(this.cmdF1Beschlag_Click);
					this.cmdF1Beschlag1.Click -= new System.EventHandler(this.cmdF1Beschlag_Click);
					this.livBeschlag.ColumnClick -= new System.Windows.Forms.ColumnClickEventHandler(this.livBeschlag_ColumnClick);
					this.livBeschlag.Enter -= new System.EventHandler(this.livBeschlag_Enter);
					this.livBeschlag.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.livBeschlag_KeyDown);
					this.livBeschlag.KeyUp -= new System.Windows.Forms.KeyEventHandler(this.livBeschlag_KeyUp);
					this.livBeschlag.Leave -= new System.EventHandler(this.livBeschlag_Leave);
					this.livBeschlag.MouseUp -= new System.Windows.Forms.MouseEventHandler(this.livBeschlag_MouseUp);
					this.livBeschlag.Validating -= new System.ComponentModel.CancelEventHandler(this.livBeschlag_Validating);
					this.lkBeschlag.Click -= new System.EventHandler(this.lkBeschlag_Click);
				}
				catch
				{}
				finally
				{
					base.Dispose(disposing);
				}
			}
		}
		//Wird an ein Array gebunden
		public System.Windows.Forms.TextBox ediBeschlag(int index)
		{
			System.Windows.Forms.TextBox c = null;
			
			switch (index)
			{
				case 0:
					c = this.ediBeschlag0;
					break;
				case 1:
					c = this.ediBeschlag1;
					break;
				case 2:
					c = this.ediBeschlag2;
					break;
				case 3:
					c = this.ediBeschlag3;
					break;
			}
			return c;
		}
		//Wird an ein Array gebunden
		public System.Windows.Forms.Label lblBeschlag(int index)
		{
			System.Windows.Forms.Label c = null;
			
			switch (index)
			{
				case 0:
					c = this.lblBeschlag0;
					break;
				case 1:
					c = this.lblBeschlag1;
					break;
				case 2:
					c = this.lblBeschlag2;
					break;
				case 3:
					c = this.lblBeschlag3;
					break;
			}
			return c;
		}
		//Wird an ein Array gebunden
		public System.Windows.Forms.Button cmdF1Beschlag(int index)
		{
			System.Windows.Forms.Button c = null;
			
			switch (index)
			{
				case 0:
					c = this.cmdF1Beschlag0;
					break;
				case 1:
					c = this.cmdF1Beschlag1;
					break;
			}
			return c;
		}
		
		private void cmdF1Beschlag_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_cmdF1(Index);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void lkBeschlag_Click(System.Object sender, System.EventArgs e)
		{
			//Listenkopfklick
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					if (KlickPauseVorbei(meKlickZeit))
					{
						meKlickZeit = System.Convert.ToSingle(DateAndTime.Timer);
						
						short lKomponentenTyp = 0;
						ListenKopf liskKopf = ((ListenKopf) sender);
						
						//Art der Liste ermitteln (Tag enthält den Komponententyp)
						short lKomponentenArt = System.Int16.Parse((string) ((Control) liskKopf).Tag);
						
						switch (lKomponentenArt)
						{
							case 1:  //Standard
								lKomponentenTyp = 18;
								break;
							case 3:  //Firmen
								lKomponentenTyp = 7;
								break;
						}
						
						GuiCallbacks.Beschlag_Auswahl(lKomponentenTyp);
					}
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_ColumnClick(System.Object eventSender, System.Windows.Forms.ColumnClickEventArgs eventArgs)
		{
			if (Callbacks.Modul_Initialisiert(300))
			{
				
				ColumnHeader liskKopf = ((System.Windows.Forms.ListView) livBeschlag).Columns[eventArgs.Column];
				try
				{
					//Spaltentitel Selektieren angeklickt?
					if (liskKopf.Index == 0)
					{
						GuiCallbacks.BES_ListView_AlleSelektieren();
					}
				}
				catch
				{
					//Fehlerbehandlung aufrufen
					GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
				}
			}
		}
		
		private void livBeschlag_Enter(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_GotFokus();
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_KeyDown(ref Shift, ref KeyCode);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_KeyUp(ref Shift, ref KeyCode);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_Leave(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_LostFokus();
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_MouseUp(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
		{
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_MouseUp();
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void livBeschlag_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
			bool Cancel = eventArgs.Cancel;
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_ListView_Validate(ref Cancel);
				}
				eventArgs.Cancel = Cancel;
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_Edit_Change(ref Index);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_Enter(System.Object eventSender, System.EventArgs eventArgs)
		{
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_Edit_GotFokus(ref Index);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = DesignPanel.Zusatztaste(eventArgs);
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_Edit_KeyDown(ref Shift, ref KeyCode);
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_KeyPress(System.Object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
		{
			int KeyAscii = Convert.ToInt32(eventArgs.KeyChar);
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_Edit_KeyPress(ref KeyAscii);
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
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
			short Shift = - 1;
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			
			try
			{
				if (Callbacks.Modul_Initialisiert(300))
				{
					GuiCallbacks.BES_Edit_KeyDown(ref Shift, ref KeyCode);
					DesignPanel.EingabeAnzahlPruefung(this.ediBeschlag(Index));
				}
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		private void ediBeschlag_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
			bool Cancel = eventArgs.Cancel;
			short Index = ((System.Windows.Forms.Control) eventSender).GetIndex();
			try
			{
				GuiCallbacks.BES_Edit_Validate(ref Cancel, "");
				eventArgs.Cancel = Cancel;
			}
			catch
			{
				//Fehlerbehandlung aufrufen
				GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
			}
		}
		
		
		private void TabPage_3_Load(object sender, System.EventArgs e)
		{
			this.ediBeschlag0.Enter += new System.EventHandler(this.ediBeschlag_Enter);
			this.ediBeschlag1.Enter += new System.EventHandler(this.ediBeschlag_Enter);
			this.ediBeschlag2.Enter += new System.EventHandler(this.ediBeschlag_Enter);
			this.ediBeschlag3.Enter += new System.EventHandler(this.ediBeschlag_Enter);
			this.ediBeschlag0.TextChanged += new System.EventHandler(this.ediBeschlag_TextChanged);
			this.ediBeschlag1.TextChanged += new System.EventHandler(this.ediBeschlag_TextChanged);
			this.ediBeschlag2.TextChanged += new System.EventHandler(this.ediBeschlag_TextChanged);
			this.ediBeschlag3.TextChanged += new System.EventHandler(this.ediBeschlag_TextChanged);
			this.ediBeschlag0.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
			this.ediBeschlag1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
			this.ediBeschlag2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
			this.ediBeschlag3.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyDown);
			this.ediBeschlag0.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
			this.ediBeschlag1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
			this.ediBeschlag2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
			this.ediBeschlag3.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ediBeschlag_KeyUp);
			this.ediBeschlag0.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
			this.ediBeschlag1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
			this.ediBeschlag2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
			this.ediBeschlag3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ediBeschlag_KeyPress);
			this.ediBeschlag0.Validating += new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
			this.ediBeschlag1.Validating += new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
			this.ediBeschlag2.Validating += new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
			this.ediBeschlag3.Validating += new System.ComponentModel.CancelEventHandler(this.ediBeschlag_Validating);
			this.cmdF1Beschlag0.Click += new System.EventHandler(this.cmdF1Beschlag_Click);
			this.cmdF1Beschlag1.Click += new System.EventHandler(this.cmdF1Beschlag_Click);
			this.livBeschlag.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.livBeschlag_ColumnClick);
			this.livBeschlag.Enter += new System.EventHandler(this.livBeschlag_Enter);
			this.livBeschlag.KeyDown += new System.Windows.Forms.KeyEventHandler(this.livBeschlag_KeyDown);
			this.livBeschlag.KeyUp += new System.Windows.Forms.KeyEventHandler(this.livBeschlag_KeyUp);
			this.livBeschlag.Leave += new System.EventHandler(this.livBeschlag_Leave);
			this.livBeschlag.MouseUp += new System.Windows.Forms.MouseEventHandler(this.livBeschlag_MouseUp);
			this.livBeschlag.Validating += new System.ComponentModel.CancelEventHandler(this.livBeschlag_Validating);
			this.lkBeschlag.Click += new System.EventHandler(this.lkBeschlag_Click);
		}

		protected override bool ProcessTabKey(bool forward)
		{
			return Telbetra.Construction.Design.Controls.Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
		}

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			if (Publicg.gtSchalter.bK3Tec_Beschlagszeichnungsfenster)
			{
				Canvas = new Telbetra.Construction.Design.Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.DRAWING, true, true);
				Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
				Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
			}
			else
			{
				Canvas = new Telbetra.Construction.Design.Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.NONE, true, true);
			}
			if (Canvas.DrawingArea != null) 
            {
                ((System.ComponentModel.ISupportInitialize)(Canvas.DrawingArea)).BeginInit();    
            }
			Canvas.SuspendLayout();
			this.SuspendLayout();
			// 
			// Canvas
			// 
			Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
			if (Canvas.DrawingArea != null)
			{
				Canvas.DrawingArea.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right))));
				Canvas.DrawingArea.BackColor = System.Drawing.Color.White;
				Canvas.DrawingArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
				Canvas.DrawingArea.Cursor = System.Windows.Forms.Cursors.Default;
				Canvas.DrawingArea.DragIcon = null;
				Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
				Canvas.DrawingArea.DrawWidth = System.Convert.ToInt16(1);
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
				Canvas.DrawingArea.TransformOriginX = 0;
				Canvas.DrawingArea.TransformOriginY = 0;
				Canvas.DrawingArea.TransformScaleFactorFloat = 1.0f;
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
			Canvas.HelpBar.Tag = "";
			Canvas.Location = new System.Drawing.Point(0, 0);
			Canvas.Name = "Canvas";
			Canvas.ShowHelp = true;
			Canvas.Size = new System.Drawing.Size(784, 472);
			Canvas.TabIndex = 0;
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.Controls.Add(Canvas);
			this.Name = "TabPage_3";
			this.Size = new System.Drawing.Size(784, 472);
			this.Load += new System.EventHandler(this.TabPage_3_Load);
			if (Canvas.DrawingArea != null)
			{
				((System.ComponentModel.ISupportInitialize)(Canvas.DrawingArea)).EndInit();     
			}
			this.Canvas.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
	
}
