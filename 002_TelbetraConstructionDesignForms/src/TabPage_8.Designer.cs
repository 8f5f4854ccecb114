using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Forms.DockablePanel;
using ListView = Telbetra.Construction.Design.Controls.ListView;
using PictureBox = Telbetra.Construction.Design.Controls.PictureBox;

namespace Telbetra.Construction.Design.Forms
{
  public class TabPage_8 : TabPageData
  {
    private Single meKlickZeit;

    private System.ComponentModel.IContainer components;

    public Canvas Canvas;

    public TabPage_8()
      : base(8)
    {
      this.InitializeComponent();
      if (Canvas.IsK3Tec())
      {
        this.AddK3TecStyles();
      }

      this.SuspendLayout();
      this.Dock = DockStyle.Fill;
      this.Location = new Point(3, 3);
      this.Name = "conAnbaute";
      this.Size = new Size(1002, 618);
      this.TabIndex = 0;
      this.ResumeLayout(false);
    }

    public override void Initialize()
    {
      if (!this.DesignMode)
      {
        this.lkRolladen.Imageliste = DesignPanel.imlProg;
        this.lkRolladen.ImageSetzen((Int16)1, 40);
        this.lkRolladen.ImageSetzen((Int16)2, 41);
        this.lkRolladen.ImageSetzen((Int16)3, 42);
        this.lkRolladen.ImageSetzen((Int16)4, 43);
        this.lkRolladen.ImageSetzen((Int16)6, 39);
        this.lkRolladen.ToolTipDelegate = Public60.gdelTextHolen;
        this.lkRolladen.TagAuswerten();
        this.Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
        this.Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;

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

    public ListenKopf lkRolladen
    {
      get { return DockablePanelProxy.Instance.Anbaute.lkRolladen; }
    }

    public PictureBox imgRolladen
    {
      get { return DockablePanelProxy.Instance.Anbaute.imgRolladen; }
    }

    public GroupBox rahRolladenBezug
    {
      get { return DockablePanelProxy.Instance.Anbaute.rahRolladenBezug; }
    }

    public RadioButton optRolladenBezug0
    {
      get { return DockablePanelProxy.Instance.Anbaute.optRolladenBezug0; }
    }

    public RadioButton optRolladenBezug1
    {
      get { return DockablePanelProxy.Instance.Anbaute.optRolladenBezug1; }
    }

    public Button cmdF1Rolladen0
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen0; }
    }

    public Button cmdF1Rolladen1
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen1; }
    }

    public Button cmdF1Rolladen2
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen2; }
    }

    public Button cmdF1Rolladen3
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen3; }
    }

    public Button cmdF1Rolladen4
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen4; }
    }

    public Button cmdF1Rolladen5
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen5; }
    }

    public Button cmdF1Rolladen6
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen6; }
    }

    public Button cmdF1Rolladen7
    {
      get { return DockablePanelProxy.Instance.Anbaute.cmdF1Rolladen7; }
    }

    public TextBox ediRolladen0
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen0; }
    }

    public TextBox ediRolladen1
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen1; }
    }

    public TextBox ediRolladen2
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen2; }
    }

    public TextBox ediRolladen3
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen3; }
    }

    public TextBox ediRolladen4
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen4; }
    }

    public TextBox ediRolladen5
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen5; }
    }

    public TextBox ediRolladen6
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen6; }
    }

    public TextBox ediRolladen7
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen7; }
    }

    public TextBox ediRolladen8
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen8; }
    }

    public TextBox ediRolladen9
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen9; }
    }

    public TextBox ediRolladen10
    {
      get { return DockablePanelProxy.Instance.Anbaute.ediRolladen10; }
    }

    public Label lblRolladen0
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen0; }
    }

    public Label lblRolladen1
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen1; }
    }

    public Label lblRolladen2
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen2; }
    }

    public Label lblRolladen3
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen3; }
    }

    public Label lblRolladen4
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen4; }
    }

    public Label lblRolladen5
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen5; }
    }

    public Label lblRolladen6
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen6; }
    }

    public Label lblRolladen7
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen7; }
    }

    public Label lblRolladen8
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen8; }
    }

    public Label lblRolladen9
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen9; }
    }

    public Label lblRolladen10
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen10; }
    }

    public Label lblRolladen11
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen11; }
    }

    public Label lblRolladen12
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen12; }
    }

    public Label lblRolladen13
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen13; }
    }

    public Label lblRolladen14
    {
      get { return DockablePanelProxy.Instance.Anbaute.lblRolladen14; }
    }

    public CheckBox chkRolladen0
    {
      get { return DockablePanelProxy.Instance.Anbaute.chkRolladen0; }
    }

    public ListView livRolladen
    {
      get { return DockablePanelProxy.Instance.Anbaute.livRolladen; }
    }

    public PictureBox picRolladen
    {
      get { return DockablePanelProxy.Instance.Anbaute.picRolladen; }
    }

    public override Canvas GetCanvas()
    {
      return Canvas;
    }

    protected override void Dispose(bool disposing)
    {
      if (this.IsDisposed)
      {
        return;
      }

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

        if (disposing && (this.components != null))
        {
          this.components.Dispose();
        }
        UnprocessControls(DockablePanelProxy.Instance.Anbaute.Controls);
        if (!this.DesignMode)
        {
          this.livRolladen.ColumnClick -= this.livRolladen_ColumnClick;
          this.livRolladen.DoubleClick -= this.livRolladen_DoubleClick;
          this.livRolladen.Enter -= this.livRolladen_Enter;
          this.livRolladen.KeyDown -= this.livRolladen_KeyDown;
          this.livRolladen.KeyUp -= this.livRolladen_KeyUp;
          this.livRolladen.Leave -= this.livRolladen_Leave;
          this.livRolladen.MouseUp -= this.livRolladen_MouseUp;
          this.livRolladen.Validating -= this.livRolladen_Validating;
          this.picRolladen.Paint -= this.picRolladen_Paint;
          this.optRolladenBezug(0).CheckedChanged -= this.optRolladenBezug_CheckedChanged;
          this.optRolladenBezug(1).CheckedChanged -= this.optRolladenBezug_CheckedChanged;
          this.chkRolladen(0).CheckStateChanged -= this.chkRolladen_CheckStateChanged;
          this.lkRolladen.Click -= this.lkRolladen_Click;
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

    public Button cmdF1Rolladen(Int32 index)
    {
      Button result = null;
      switch (index)
      {
        case 0:
          result = this.cmdF1Rolladen0;
          break;
        case 1:
          result = this.cmdF1Rolladen1;
          break;
        case 2:
          result = this.cmdF1Rolladen2;
          break;
        case 3:
          result = this.cmdF1Rolladen3;
          break;
        case 4:
          result = this.cmdF1Rolladen4;
          break;
        case 5:
          result = this.cmdF1Rolladen5;
          break;
        case 6:
          result = this.cmdF1Rolladen6;
          break;
        case 7:
          result = this.cmdF1Rolladen7;
          break;
      }

      return result;
    }

    public RadioButton optRolladenBezug(Int32 index)
    {
      RadioButton result = null;
      switch (index)
      {
        case 0:
          result = this.optRolladenBezug0;
          break;
        case 1:
          result = this.optRolladenBezug1;
          break;
      }

      return result;
    }

    public TextBox ediRolladen(Int32 index)
    {
      TextBox result = null;
      switch (index)
      {
        case 0:
          result = this.ediRolladen0;
          break;
        case 1:
          result = this.ediRolladen1;
          break;
        case 2:
          result = this.ediRolladen2;
          break;
        case 3:
          result = this.ediRolladen3;
          break;
        case 4:
          result = this.ediRolladen4;
          break;
        case 5:
          result = this.ediRolladen5;
          break;
        case 6:
          result = this.ediRolladen6;
          break;
        case 7:
          result = this.ediRolladen7;
          break;
        case 8:
          result = this.ediRolladen8;
          break;
        case 9:
          result = this.ediRolladen9;
          break;
        case 10:
          result = this.ediRolladen10;
          break;
      }

      return result;
    }

    public Label lblRolladen(Int32 index)
    {
      Label result = null;
      switch (index)
      {
        case 0:
          result = this.lblRolladen0;
          break;
        case 1:
          result = this.lblRolladen1;
          break;
        case 2:
          result = this.lblRolladen2;
          break;
        case 3:
          result = this.lblRolladen3;
          break;
        case 4:
          result = this.lblRolladen4;
          break;
        case 5:
          result = this.lblRolladen5;
          break;
        case 6:
          result = this.lblRolladen6;
          break;
        case 7:
          result = this.lblRolladen7;
          break;
        case 8:
          result = this.lblRolladen8;
          break;
        case 9:
          result = this.lblRolladen9;
          break;
        case 10:
          result = this.lblRolladen10;
          break;
        case 11:
          result = this.lblRolladen11;
          break;
        case 12:
          result = this.lblRolladen12;
          break;
        case 13:
          result = this.lblRolladen13;
          break;
        case 14:
          result = this.lblRolladen14;
          break;
      }

      return result;
    }

    public CheckBox chkRolladen(Int32 index)
    {
      CheckBox result = null;
      if (index == 0)
      {
        result = this.chkRolladen0;
      }

      return result;
    }
    private void lkRolladen_Click(System.Object sender, System.EventArgs e)
    {
      try
      {
        Int16 z;
        if (Callbacks.Modul_Initialisiert((short)800) && KlickPauseVorbei(this.meKlickZeit))
        {
          this.meKlickZeit = (Single)DateAndTime.Timer;
          const Int16 k = 10;
          z = Int16.Parse((String)((Control)sender).Tag);
          if (z == 6)
          {
            GuiCallbacks.ROL_SetzeEditAufSystemAusf();
          }

          GuiCallbacks.Rolladen_Auswahl(z + k - 1);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
      Int16 index = ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_Change(ref index);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void cmdF1Rolladen_Click(System.Object eventSender, System.EventArgs eventArgs)
    {
      Int16 index = ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_cmdF1(index);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_Enter(System.Object eventSender, System.EventArgs eventArgs)
    {
      Int16 index = ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_GotFokus(ref index);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
      Int32 keyCode = Convert.ToInt32(eventArgs.KeyCode);
      Int16 shift = DesignPanel.Zusatztaste(eventArgs);
      ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_KeyDown(ref shift, ref keyCode);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_KeyPress(System.Object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
    {
      Int32 keyAscii = Convert.ToInt32(eventArgs.KeyChar);
      ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_KeyPress(ref keyAscii);
        }

        if (keyAscii <= 255)
        {
          eventArgs.KeyChar = Strings.Chr(keyAscii);
        }

        if (keyAscii == 0)
        {
          eventArgs.Handled = true;
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
      Int32 keyCode = Convert.ToInt32(eventArgs.KeyCode);
      Int16 shift = -1;
      Int16 index = ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_KeyDown(ref shift, ref keyCode);
          DesignPanel.EingabeAnzahlPruefung(this.ediRolladen(index));
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void ediRolladen_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
    {
      Boolean cancel = eventArgs.Cancel;
      ((Control)eventSender).GetIndex();
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Edit_Validate(ref cancel, false);
        }

        eventArgs.Cancel = cancel;
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void picRolladen_Paint(System.Object eventSender, System.Windows.Forms.PaintEventArgs eventArgs)
    {
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_Paint_PicRolladen();
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void chkRolladen_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
      Int16 index = ((Control)eventSender).GetIndex();
      try
      {
        if (!Publicg.gtSchalter.bBemCheckAus)
        {
          if (Callbacks.Modul_Initialisiert((short)800))
          {
            GuiCallbacks.ROL_Chk_Klick(Convert.ToInt16(this.chkRolladen(index).CheckState));
          }
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void optRolladenBezug_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
      if (((RadioButton)eventSender).Checked)
      {
        Int16 index = ((Control)eventSender).GetIndex();
        try
        {
          if (!Publicg.gtSchalter.bBemCheckAus)
          {
            if (Callbacks.Modul_Initialisiert((short)800))
            {
              GuiCallbacks.ROL_Opt_Kastenbezug(ref index);
            }
          }
        }
        catch
        {
          GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
        }
      }
    }
    private void livRolladen_ColumnClick(System.Object eventSender, System.Windows.Forms.ColumnClickEventArgs eventArgs)
    {
      ColumnHeader columnHeader = this.livRolladen.Columns[eventArgs.Column];
      try
      {
        if (columnHeader.Index == 0)
        {
          if (Callbacks.Modul_Initialisiert((short)800))
          {
            GuiCallbacks.ROL_ListView_AlleSelektieren(true);
          }
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_DoubleClick(System.Object eventSender, System.EventArgs eventArgs)
    {
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          Point p = ((ListView)eventSender).PointToClient(Cursor.Position);
          GuiCallbacks.ROL_ListView_DBLCLICK(p);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_Enter(System.Object eventSender, System.EventArgs eventArgs)
    {
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_GotFokus();
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
      Int32 keyCode = Convert.ToInt32(eventArgs.KeyCode);
      Int16 shift = DesignPanel.Zusatztaste(eventArgs);
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_KeyDown(ref shift, ref keyCode);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
      Int32 keyCode = Convert.ToInt32(eventArgs.KeyCode);
      Int16 shift = DesignPanel.Zusatztaste(eventArgs);
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_KeyUp(ref shift, ref keyCode);
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_Leave(System.Object eventSender, System.EventArgs eventArgs)
    {
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_LostFokus();
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_MouseUp(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
    {
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_MouseUp();
        }
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }

    private void livRolladen_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
    {
      Boolean cancel = eventArgs.Cancel;
      try
      {
        if (Callbacks.Modul_Initialisiert((short)800))
        {
          GuiCallbacks.ROL_ListView_Validate(ref cancel);
        }

        eventArgs.Cancel = cancel;
      }
      catch
      {
        GuiCallbacks.ALLG_ProgrammEndeBeiFehler();
      }
    }
    private void TabPage_8_Load(System.Object sender, System.EventArgs e)
    {
      ProcessControls(this.Controls);
      ProcessControls(DockablePanelProxy.Instance.Anbaute.Controls);
      if (!this.DesignMode)
      {
        this.livRolladen.ColumnClick += this.livRolladen_ColumnClick;
        this.livRolladen.DoubleClick += this.livRolladen_DoubleClick;
        this.livRolladen.Enter += this.livRolladen_Enter;
        this.livRolladen.KeyDown += this.livRolladen_KeyDown;
        this.livRolladen.KeyUp += this.livRolladen_KeyUp;
        this.livRolladen.Leave += this.livRolladen_Leave;
        this.livRolladen.MouseUp += this.livRolladen_MouseUp;
        this.livRolladen.Validating += this.livRolladen_Validating;
        this.livRolladen.SmallImageList = DesignPanel.imlProg;
        this.picRolladen.Paint += this.picRolladen_Paint;
        this.optRolladenBezug(0).CheckedChanged += this.optRolladenBezug_CheckedChanged;
        this.optRolladenBezug(1).CheckedChanged += this.optRolladenBezug_CheckedChanged;
        this.chkRolladen(0).CheckStateChanged += this.chkRolladen_CheckStateChanged;
        this.lkRolladen.Click += this.lkRolladen_Click;
      }
    }

    private void ProcessControls(Control.ControlCollection ctrls)
    {
      foreach (Control ctrl in ctrls)
      {
        if (ctrl.GetType() == typeof(TextBox))
        {
          TextBox tb = (TextBox)ctrl;
          if (tb.Name.StartsWith("ediRolladen"))
          {
            tb.Enter += this.ediRolladen_Enter;
            tb.TextChanged += this.ediRolladen_TextChanged;
            tb.KeyDown += this.ediRolladen_KeyDown;
            tb.KeyUp += this.ediRolladen_KeyUp;
            tb.KeyPress += this.ediRolladen_KeyPress;
            tb.Validating += this.ediRolladen_Validating;
          }
        }
        else if (ctrl.GetType() == typeof(Button))
        {
          Button button = (Button)ctrl;
          if (button.Name.Substring(0, 5) == "cmdF1")
          {
            button.Click += this.cmdF1Rolladen_Click;
          }
        }
        ProcessControls(ctrl.Controls);
      }
    }
    private void UnprocessControls(Control.ControlCollection ctrls)
    {
      foreach (Control ctrl in ctrls)
      {
        if (ctrl.GetType() == typeof(TextBox))
        {
          TextBox tb = (TextBox)ctrl;
          if (tb.Name.StartsWith("ediRolladen"))
          {
            tb.Enter -= this.ediRolladen_Enter;
            tb.TextChanged -= this.ediRolladen_TextChanged;
            tb.KeyDown -= this.ediRolladen_KeyDown;
            tb.KeyUp -= this.ediRolladen_KeyUp;
            tb.KeyPress -= this.ediRolladen_KeyPress;
            tb.Validating -= this.ediRolladen_Validating;
          }
        }
        else if (ctrl.GetType() == typeof(Button))
        {
          Button button = (Button)ctrl;
          if (button.Name.Substring(0, 5) == "cmdF1")
          {
            button.Click -= this.cmdF1Rolladen_Click;
          }
        }
        UnprocessControls(ctrl.Controls);
      }
    }
    protected override Boolean ProcessTabKey(Boolean forward)
    {
      return Canvas.ProcessTabKeyStepOverCanvas(forward, this) || base.ProcessTabKey(forward);
    }
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
      if (Publicg.gtSchalter.bK3Tec_Rolladenzeichnungsfenster)
      {
        this.Canvas = new Canvas(Canvas.EnuDrawingAreaType.CleanContainer, true, true);
        this.Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
        this.Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
      }
      else
      {
        this.Canvas = new Canvas(Canvas.EnuDrawingAreaType.PictureBox, true, true);
      }
      if (this.Canvas.DrawingArea != null)
      {
        ((System.ComponentModel.ISupportInitialize)(this.Canvas.DrawingArea)).BeginInit();
      }
      this.Canvas.SuspendLayout();
      this.SuspendLayout();
      this.Canvas.Dock = DockStyle.Fill;
      if (this.Canvas.DrawingArea != null)
      {
        this.Canvas.DrawingArea.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
            | AnchorStyles.Right;
        this.Canvas.DrawingArea.BackColor = Color.White;
        this.Canvas.DrawingArea.BorderStyle = BorderStyle.Fixed3D;
        this.Canvas.DrawingArea.Cursor = Cursors.Default;
        this.Canvas.DrawingArea.DragIcon = null;
        this.Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
        this.Canvas.DrawingArea.DrawWidth = 1;
        this.Canvas.DrawingArea.Location = new Point(5, 5);
        this.Canvas.DrawingArea.MouseIcon = Cursors.Default;
        this.Canvas.DrawingArea.Name = "DrawingArea";
        this.Canvas.DrawingArea.PointOfOrigin = new Point(0, 0);
        this.Canvas.DrawingArea.Selectable = false;
        this.Canvas.DrawingArea.Size = new Size(774, 402);
        this.Canvas.DrawingArea.TabIndex = 0;
        this.Canvas.DrawingArea.TabStop = false;
        this.Canvas.DrawingArea.Tag = "";
        this.Canvas.DrawingArea.TransformActive = false;
        this.Canvas.DrawingArea.TransformOriginX = 0.0D;
        this.Canvas.DrawingArea.TransformOriginY = 0.0D;
        this.Canvas.DrawingArea.TransformScaleFactorFloat = 1F;
      }
      this.Canvas.HelpBar.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left)
            | AnchorStyles.Right;
      this.Canvas.HelpBar.BackColor = SystemColors.Control;
      this.Canvas.HelpBar.Cursor = Cursors.Default;
      this.Canvas.HelpBar.ForeColor = SystemColors.WindowText;
      this.Canvas.HelpBar.Location = new Point(5, 411);
      this.Canvas.HelpBar.Name = "HelpBar";
      this.Canvas.HelpBar.Rows = 4;
      this.Canvas.HelpBar.Size = new Size(774, 56);
      this.Canvas.HelpBar.TabIndex = 1;
      this.Canvas.HelpBar.TabStop = false;
      this.Canvas.HelpBar.Tag = "";
      this.Canvas.Location = new Point(0, 0);
      this.Canvas.Name = "Canvas";
      this.Canvas.ShowHelp = true;
      this.Canvas.Size = new Size(784, 472);
      this.Canvas.TabIndex = 0;
      this.Canvas.TabStop = false;
      this.AutoScaleMode = AutoScaleMode.None;
      this.Controls.Add(this.Canvas);
      this.Name = "TabPage_8";
      this.Size = new Size(784, 472);
      this.Load += new System.EventHandler(this.TabPage_8_Load);
      if (this.Canvas.DrawingArea != null)
      {
        ((System.ComponentModel.ISupportInitialize)(this.Canvas.DrawingArea)).EndInit();
      }
      this.Canvas.ResumeLayout(false);
      this.ResumeLayout(false);
    }
  }
}
