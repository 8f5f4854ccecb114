/*
 * Builds a tab page whose only child of its own is a Canvas, while the edit boxes, check boxes,
 * option buttons, list view, list header and picture box it drives sit on a dockable panel and are
 * reached through properties that read DockablePanelProxy.Instance.Rahmen. The constructor creates
 * the Canvas, Initialize hooks the shared EventHandlers onto the Canvas' help bar and drawing
 * area, and the Load handler hooks this class's own handlers onto the panel controls. Each handler
 * returns unless Callbacks.Modul_Initialisiert(500) holds, hands the event to a GuiCallbacks
 * method, and routes any exception from that call to GuiCallbacks.ALLG_ProgrammEndeBeiFehler.
 * Dispose detaches the same subscriptions before the base class disposes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Telbetra.Construction;
using Telbetra.Construction.Design.Controls;
using Telbetra.Telbetra3d.Base;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.Primitives;
using Telbetra.Framework.Interop.ActiveX;
using Telbetra.Construction.Design.Forms.DockablePanel;

namespace Telbetra.Construction.Design.Forms
{
	/// <summary>
	/// Passes 5 to TabPageData; the input controls this page works with belong to
	/// DockablePanelProxy.Instance.Rahmen, so they are not children of this page.
	/// </summary>
	public class TabPage_5 : TabPageData
	{
		/// <summary>
		/// Holds DateAndTime.Timer, in seconds since midnight, from the last list-header click that
		/// got past KlickPauseVorbei; it starts at 0 and is handed back to KlickPauseVorbei on the
		/// next click.
		/// </summary>
		private float meKlickZeit;
    private System.ComponentModel.IContainer components;
    /// <summary>
    /// Created in InitializeComponent and not replaced afterwards; Initialize, Dispose, GetCanvas
    /// and ProcessTabKey all use this one instance, and its DrawingArea is null-checked at every
    /// use.
    /// </summary>
    public Telbetra.Construction.Design.Controls.Canvas Canvas;

    public TabPage_5()
        : base(5)
    {
        // InitializeComponent has to run first, because it creates the Canvas that the K3Tec check
        // on the next line asks.
        InitializeComponent();
        if (Canvas.IsK3Tec())
        {
            AddK3TecStyles();
        }
      
        // These settings override what InitializeComponent set: the name becomes conRahmen instead
        // of TabPage_5 and the size 1002x618 instead of 784x472, though Dock Fill makes the page
        // take its parent's size once docked.
        this.SuspendLayout();
        this.Dock = DockStyle.Fill;
        this.Location = new System.Drawing.Point(3, 3);
        this.Name = "conRahmen";
        this.Size = new System.Drawing.Size(1002, 618);
        this.TabIndex = 0;
        this.ResumeLayout(false);
    }

    /// <summary>
    /// Does nothing in the designer. It sets up the list header's images and tooltip, then attaches
    /// the shared EventHandlers to the Canvas; Dispose removes exactly these subscriptions, so any
    /// handler added here needs a matching removal there.
    /// </summary>
    public override void Initialize()
    {
        if (!DesignMode)
        {
            //init die Listenkopf
            lkRahmen.Imageliste = DesignPanel.imlProg;
            lkRahmen.ImageSetzen(1, 40);
            lkRahmen.ImageSetzen(2, 41);
            lkRahmen.ImageSetzen(3, 42);
            lkRahmen.ImageSetzen(4, 43);
            lkRahmen.ImageSetzen(6, 39);
            lkRahmen.ToolTipDelegate = Public60.gdelTextHolen;
            lkRahmen.TagAuswerten();
            
            //Zeichnungsbereich:
            Canvas.HelpBar.GotFocus += EventHandlers.picHilfe_GotFocus;
            Canvas.HelpBar.Paint += EventHandlers.picHilfe_Paint;
            // DrawingArea can be null, so its ten handlers are attached only when it exists, while
            // the HelpBar handlers above are attached without a check.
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
            

            //sonsiges:
            MouseMove += EventHandlers.EventPropertiesMouseMove;
        }
    }

    /// <summary>
    /// Proxies for design surface controls
    /// </summary>
    public Button cmdF1Rahmen0 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen0; } }
    /// <summary>
    /// Like cmdF1Rahmen0, each of these properties looks its control up through
    /// DockablePanelProxy.Instance.Rahmen on every read and caches nothing, so it returns whatever
    /// control the panel holds at that moment.
    /// </summary>
    public Button cmdF1Rahmen1 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen1; } }
    public Button cmdF1Rahmen2 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen2; } }
    public Button cmdF1Rahmen3 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen3; } }
    public Button cmdF1Rahmen4 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen4; } }
    public Button cmdF1Rahmen5 { get { return DockablePanelProxy.Instance.Rahmen.cmdF1Rahmen5; } }

    public CheckBox chkRahmen0 { get { return DockablePanelProxy.Instance.Rahmen.chkRahmen0; } }
    public CheckBox chkRahmen1 { get { return DockablePanelProxy.Instance.Rahmen.chkRahmen1; } }
    public CheckBox chkRahmen2 { get { return DockablePanelProxy.Instance.Rahmen.chkRahmen2; } }
    public CheckBox chkRahmen3 { get { return DockablePanelProxy.Instance.Rahmen.chkRahmen3; } }

    public RadioButton optRahmenEinfg0 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenEinfg0; } }
    public RadioButton optRahmenEinfg1 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenEinfg1; } }

    public RadioButton optRahmenF1Bld0 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenF1Bld0; } }
    public RadioButton optRahmenF1Bld1 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenF1Bld1; } }

    public RadioButton optRahmenF1Pf0 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenF1Pf0; } }
    public RadioButton optRahmenF1Pf1 { get { return DockablePanelProxy.Instance.Rahmen.optRahmenF1Pf1; } }

    public Label lblRahmen0 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen0; } }
    public Label lblRahmen1 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen1; } }
    public Label lblRahmen2 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen2; } }
    public Label lblRahmen3 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen3; } }
    public Label lblRahmen4 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen4; } }
    public Label lblRahmen5 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen5; } }
    public Label lblRahmen6 { get { return DockablePanelProxy.Instance.Rahmen.lblRahmen6; } }

    public TextBox ediRahmen0 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen0; } }
    public TextBox ediRahmen1 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen1; } }
    public TextBox ediRahmen2 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen2; } }
    public TextBox ediRahmen3 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen3; } }
    public TextBox ediRahmen4 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen4; } }
    public TextBox ediRahmen5 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen5; } }
    public TextBox ediRahmen6 { get { return DockablePanelProxy.Instance.Rahmen.ediRahmen6; } }

    public Button cmdRahmenEinfg { get { return DockablePanelProxy.Instance.Rahmen.cmdRahmenEinfg; } }
    public GroupBox rahRahmenEinfg { get { return DockablePanelProxy.Instance.Rahmen.rahRahmenEinfg; } }
    public GroupBox rahRahmenF1Bld { get { return DockablePanelProxy.Instance.Rahmen.rahRahmenF1Bld; } }
    public GroupBox rahRahmenF1Pf { get { return DockablePanelProxy.Instance.Rahmen.rahRahmenF1Pf; } }
    /// <summary>
    /// The list header whose click is handled by lkRahmen_Click, which parses the sender's Tag as a
    /// number.
    /// </summary>
    public ListenKopf lkRahmen { get { return DockablePanelProxy.Instance.Rahmen.lkRahmen; } }
    public Telbetra.Construction.Design.Controls.ListView livRahmen { get { return DockablePanelProxy.Instance.Rahmen.livRahmen; } }
    public Telbetra.Construction.Design.Controls.PictureBox picRahmenAussen { get { return DockablePanelProxy.Instance.Rahmen.picRahmenAussen; } }

    /// <summary>
    /// Returns the single Canvas built in InitializeComponent.
    /// </summary>
    public override Telbetra.Construction.Design.Controls.Canvas GetCanvas()
    {
        return Canvas;
    }

    /// <summary>
    /// Reverses the subscriptions made in Initialize, TabPage_5_Load and ProcessControls, and
    /// always reaches base.Dispose through finally; the IsDisposed check makes a second call return
    /// at once.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        if (IsDisposed)
            return;

        // Any exception while unhooking is swallowed, so a failure part-way leaves the later
        // handlers attached but still lets the base class dispose.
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

            MouseMove -= EventHandlers.EventPropertiesMouseMove;
            
            if (disposing && components != null)
                components.Dispose();
            // Walks the dockable panel's control tree recursively to remove the edit-box and cmdF1
            // button handlers.
            UnprocessControls(DockablePanelProxy.Instance.Rahmen.Controls);
            // Mirrors the DesignMode guard in TabPage_5_Load, where these list view handlers were
            // attached.
            if (!DesignMode)
            {
                livRahmen.ColumnClick -= livRahmen_ColumnClick;
                livRahmen.DoubleClick -= livRahmen_DoubleClick;
                livRahmen.Enter -= livRahmen_Enter;
                livRahmen.KeyDown -= livRahmen_KeyDown;
                livRahmen.KeyUp -= livRahmen_KeyUp;
                livRahmen.Leave -= livRahmen_Leave;
                livRahmen.MouseUp -= livRahmen_MouseUp;
                livRahmen.Validating -= livRahmen_Validating;
            }
            // These removals sit outside the DesignMode guard, as do their additions in
            // TabPage_5_Load; each indexed accessor must return a control here, otherwise the
            // catch ends the unhooking at that line.
            optRahmenF1Bld(0).CheckedChanged -= optRahmenF1Bld_CheckedChanged;
            optRahmenF1Bld(1).CheckedChanged -= optRahmenF1Bld_CheckedChanged;
            optRahmenF1Pf(0).CheckedChanged -= optRahmenF1Pf_CheckedChanged;
            optRahmenF1Pf(1).CheckedChanged -= optRahmenF1Pf_CheckedChanged;
            optRahmenEinfg(0).CheckedChanged -= optRahmenEinfg_CheckedChanged;
            optRahmenEinfg(1).CheckedChanged -= optRahmenEinfg_CheckedChanged;
            cmdRahmenEinfg.Click -= cmdRahmenEinfg_Click;
            chkRahmen(0).CheckStateChanged -= chkRahmen_CheckStateChanged;
            chkRahmen(1).CheckStateChanged -= chkRahmen_CheckStateChanged;
            chkRahmen(2).CheckStateChanged -= chkRahmen_CheckStateChanged;
            chkRahmen(3).CheckStateChanged -= chkRahmen_CheckStateChanged;
            lkRahmen.Click -= lkRahmen_Click;
            picRahmenAussen.Paint -= picRahmenAussen_Paint;
        }
        catch { }
        finally
        {
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// Maps indices 0 to 5 onto the six proxy buttons; any other index gives null, e.g.
    /// cmdF1Rahmen(6) returns null and a caller that dereferences it gets a NullReferenceException.
    /// </summary>
    public Button cmdF1Rahmen(int index)
    {
        Button cmdF1Rahmen = null;
        switch (index)
        {
            case 0:
                cmdF1Rahmen = cmdF1Rahmen0;
                break;
            case 1:
                cmdF1Rahmen = cmdF1Rahmen1;
                break;
            case 2:
                cmdF1Rahmen = cmdF1Rahmen2;
                break;
            case 3:
                cmdF1Rahmen = cmdF1Rahmen3;
                break;
            case 4:
                cmdF1Rahmen = cmdF1Rahmen4;
                break;
            case 5:
                cmdF1Rahmen = cmdF1Rahmen5;
                break;
        }
        return cmdF1Rahmen;
    }
    /// <summary>
    /// Valid indices are 0 to 3; chkRahmen(4) returns null. chkRahmen_CheckStateChanged looks up
    /// its sender this way, so the sender's index must fall in this range.
    /// </summary>
    public CheckBox chkRahmen(int index)
    {
        CheckBox chkRahmen = null;
        switch (index)
        {
            case 0:
                chkRahmen = chkRahmen0;
                break;
            case 1:
                chkRahmen = chkRahmen1;
                break;
            case 2:
                chkRahmen = chkRahmen2;
                break;
            case 3:
                chkRahmen = chkRahmen3;
                break;
        }
        return chkRahmen;
    }
    /// <summary>
    /// Only 0 and 1 are mapped; any other index returns null.
    /// </summary>
    public RadioButton optRahmenEinfg(int index)
    {
        RadioButton optRahmenEinfg = null;
        switch (index)
        {
            case 0:
                optRahmenEinfg = optRahmenEinfg0;
                break;
            case 1:
                optRahmenEinfg = optRahmenEinfg1;
                break;
        }
        return optRahmenEinfg;
    }
    /// <summary>
    /// Same two-entry mapping as optRahmenEinfg; both buttons it returns share
    /// optRahmenF1Bld_CheckedChanged.
    /// </summary>
    public RadioButton optRahmenF1Bld(int index)
    {
        RadioButton optRahmenF1Bld = null;
        switch (index)
        {
            case 0:
                optRahmenF1Bld = optRahmenF1Bld0;
                break;
            case 1:
                optRahmenF1Bld = optRahmenF1Bld1;
                break;
        }
        return optRahmenF1Bld;
    }
    /// <summary>
    /// Two-entry mapping again; indices other than 0 and 1 return null.
    /// </summary>
    public RadioButton optRahmenF1Pf(int index)
    {
        RadioButton optRahmenF1Pf = null;
        switch (index)
        {
            case 0:
                optRahmenF1Pf = optRahmenF1Pf0;
                break;
            case 1:
                optRahmenF1Pf = optRahmenF1Pf1;
                break;
        }
        return optRahmenF1Pf;
    }
    /// <summary>
    /// Indices 0 to 6; a negative index or one of 7 and above returns null.
    /// </summary>
    public Label lblRahmen(int index)
    {
        Label lblRahmen = null;
        switch (index)
        {
            case 0:
                lblRahmen = lblRahmen0;
                break;
            case 1:
                lblRahmen = lblRahmen1;
                break;
            case 2:
                lblRahmen = lblRahmen2;
                break;
            case 3:
                lblRahmen = lblRahmen3;
                break;
            case 4:
                lblRahmen = lblRahmen4;
                break;
            case 5:
                lblRahmen = lblRahmen5;
                break;
            case 6:
                lblRahmen = lblRahmen6;
                break;
        }
        return lblRahmen;
    }
    /// <summary>
    /// Unlike the other accessors, an index outside 0 to 6 falls back to ediRahmen0 instead of
    /// null, e.g. ediRahmen(9) and ediRahmen(-1) both return ediRahmen0; ediRahmen_KeyUp passes the
    /// sender's index straight in, so the switch never hands it null.
    /// </summary>
    public TextBox ediRahmen(int index)
    {
        TextBox ediRahmen = null;
        switch (index)
        {
            case 0:
                ediRahmen = ediRahmen0;
                break;
            case 1:
                ediRahmen = ediRahmen1;
                break;
            case 2:
                ediRahmen = ediRahmen2;
                break;
            case 3:
                ediRahmen = ediRahmen3;
                break;
            case 4:
                ediRahmen = ediRahmen4;
                break;
            case 5:
                ediRahmen = ediRahmen5;
                break;
            case 6:
                ediRahmen = ediRahmen6;
                break;
            default:
                ediRahmen = ediRahmen0;
                break;
        }
        return ediRahmen;
    }

    #region event handlers
    /// <summary>
    /// Hooked by ProcessControls onto each TextBox named ediRahmen...; the index comes from the
    /// GetIndex extension on the sender and goes in by ref, but the local copy is not read back
    /// afterwards.
    /// </summary>
    private void ediRahmen_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
        short index = eventSender.GetIndex();
        try
        {
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_Change(ref index);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    /// <summary>
    /// Reports that a box gained focus, with that box's index.
    /// </summary>
    private void ediRahmen_Enter(System.Object eventSender, System.EventArgs eventArgs)
    {
        short index = eventSender.GetIndex();
        try
        {
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_GotFokus(ref index);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Shift holds DesignPanel.Zusatztaste's encoding of the modifier keys; both values go by ref
    /// and are not written back to eventArgs, so the callback cannot alter the key event.
    /// </summary>
    private void ediRahmen_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
        int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
        short Shift = DesignPanel.Zusatztaste(eventArgs);
        short index = eventSender.GetIndex();
        
        try
        {
                
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_KeyDown(ref Shift, ref KeyCode);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    private void ediRahmen_KeyPress(System.Object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
    {
        // The character code is copied into an int so BLD_Edit_KeyPress can replace it by ref.
        int KeyAscii =(int) System.Convert.ToChar(eventArgs.KeyChar);
        short index = eventSender.GetIndex();
        try
        {
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_KeyPress(ref KeyAscii);
            }
            // Writes back any replacement up to 255, e.g. a callback turning 97 into 65 makes the
            // box receive 'A'; codes above 255 leave the original character in place.
            if (KeyAscii <= 255)
            {
                eventArgs.KeyChar = Strings.Chr(KeyAscii);
            }
            // When the callback sets the code to 0, Handled becomes true and the TextBox does not
            // insert the character.
            if (KeyAscii == 0)
            {
                eventArgs.Handled = true;
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Key-up reuses BLD_Edit_KeyDown with Shift fixed at -1 instead of the modifier state, then
    /// runs DesignPanel.EingabeAnzahlPruefung on the same box, found through ediRahmen(index).
    /// </summary>
    private void ediRahmen_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
        int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
        short Shift = -1;
        short index = eventSender.GetIndex();
        try
        {
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_KeyDown(ref Shift, ref KeyCode);
                DesignPanel.EingabeAnzahlPruefung(ediRahmen(index));
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Cancel is copied out, possibly changed by BLD_Edit_Validate, and copied back; true keeps the
    /// focus in the box. If the callback throws, the write-back is skipped and the original Cancel
    /// stays.
    /// </summary>
    private void ediRahmen_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
    {
        bool Cancel = eventArgs.Cancel;
        short index = eventSender.GetIndex();
        try
        {
            if (Callbacks.Modul_Initialisiert((short)500))
            {
                GuiCallbacks.BLD_Edit_Validate(ref Cancel);
            }
            eventArgs.Cancel = Cancel;
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// CheckedChanged fires for a button losing its check as well as for the one gaining it; the
    /// Checked test drops the former, so a switch reports only once.
    /// </summary>
    private void optRahmenEinfg_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
        RadioButton pSender = (RadioButton)eventSender;
        if (pSender.Checked)
        {
            short index = eventSender.GetIndex();
            try
            {
                // While gtSchalter.bBemCheckAus is set, option and check box changes are not
                // forwarded at all.
                if (!Publicg.gtSchalter.bBemCheckAus)
                {
                    if ((Callbacks.Modul_Initialisiert((short)500)))
                    {
                        // Passes which of optRahmenEinfg0 and optRahmenEinfg1 is now checked, 0 or
                        // 1.
                        GuiCallbacks.BLD_OptEinfg(ref index);
                    }
                }
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }
    }
    
    /// <summary>
    /// Both options call BLD_OptF1 with no index, so this call does not tell the callback which of
    /// them was checked.
    /// </summary>
    private void optRahmenF1Bld_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
        RadioButton pSender = (RadioButton)eventSender;
        if (pSender.Checked)
        {
            short index = eventSender.GetIndex();
            try
            {
                if (!Publicg.gtSchalter.bBemCheckAus)
                {
                    if ((Callbacks.Modul_Initialisiert((short)500)))
                    {
                        GuiCallbacks.BLD_OptF1();
                    }
                }
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }
    }
    
    /// <summary>
    /// Shares BLD_OptF1 with optRahmenF1Bld_CheckedChanged, so both option pairs trigger the same
    /// callback.
    /// </summary>
    private void optRahmenF1Pf_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
        RadioButton pSender = (RadioButton)eventSender;
        if (pSender.Checked)
        {
            short index = eventSender.GetIndex();
            try
            {
                if (!Publicg.gtSchalter.bBemCheckAus)
                {
                    if ((Callbacks.Modul_Initialisiert((short)500)))
                    {
                        GuiCallbacks.BLD_OptF1();
                    }
                }
            }
            catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
        }
    }
    
    /// <summary>
    /// CheckState converts to 0 for Unchecked, 1 for Checked and 2 for Indeterminate, e.g. ticking
    /// chkRahmen2 sends (2, 1); unlike the option handlers there is no Checked filter, so every
    /// state change is reported.
    /// </summary>
    private void chkRahmen_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
    {
        short index = eventSender.GetIndex();
        try
        {
            if (!Publicg.gtSchalter.bBemCheckAus)
            {
                if ((Callbacks.Modul_Initialisiert((short)500)))
                {
                    GuiCallbacks.BLD_Chk_Klick(index, Convert.ToInt16(chkRahmen(index).CheckState));
                }
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    /// <summary>
    /// Sends Hinweisgeben(0) when a box gains focus; no box index is passed on.
    /// </summary>
    private void chkRahmen_Enter(System.Object eventSender, System.EventArgs eventArgs)
    {
        short index = eventSender.GetIndex();
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.Hinweisgeben(0);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }

    #region command button click handlers

    /// <summary>
    /// Forwards clicks of the single cmdRahmenEinfg button, hooked in TabPage_5_Load.
    /// </summary>
    private void cmdRahmenEinfg_Click(System.Object eventSender, System.EventArgs eventArgs)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_CmdEinfg();
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    /// <summary>
    /// Hooked by ProcessControls onto every Button whose name begins with cmdF1, on this page or on
    /// the dockable panel; the sender's index tells the callback which one was pressed.
    /// </summary>
    private void cmdF1Rahmen_Click(System.Object eventSender, System.EventArgs eventArgs)
    {
        short index = eventSender.GetIndex();
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_cmdF1(index);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }

    #endregion

    #region Listen Kopf Click
    private void lkRahmen_Click(System.Object sender, System.EventArgs e)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                // KlickPauseVorbei gets the time of the last accepted click; only when it returns
                // true is the click processed and the new time stored, so clicks it rejects are
                // dropped.
                if( KlickPauseVorbei(meKlickZeit) )
                {
                    // DateAndTime.Timer counts seconds since midnight; it is narrowed here to
                    // float.
                    meKlickZeit = System.Convert.ToSingle(DateAndTime.Timer);
                    short Teil = 0;
                    // The part number comes from the sender's Tag, which must be a numeric string:
                    // a null or non-numeric Tag throws, and the catch then calls
                    // ALLG_ProgrammEndeBeiFehler.
                    Teil = short.Parse((string)((ListenKopf)sender).Tag);
                    short Grupnr = 8;
                    // Part numbers are offset into a group starting at 8, e.g. Tag "1" selects 1 +
                    // 8 - 1 = 8 and Tag "4" selects 11.
                    GuiCallbacks.Rahmen_Auswahl(Teil + Grupnr - 1);
                }
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    #endregion

    #region Paint Handler

    /// <summary>
    /// Repaints reach BLD_Paint_picRahmenAussen only outside the designer; the PaintEventArgs are
    /// not passed on.
    /// </summary>
    private void picRahmenAussen_Paint(Object eventSender, System.Windows.Forms.PaintEventArgs eventArgs)
    {
        try
        {
            if (!DesignMode)
            {
                if ((Callbacks.Modul_Initialisiert((short)500)))
                {
                    GuiCallbacks.BLD_Paint_picRahmenAussen();
                }
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }

    #endregion

    #region livRahmen handlers
    /// <summary>
    /// Only a click on the first column header (index 0) selects all rows; clicks on other headers
    /// do nothing.
    /// </summary>
    private void livRahmen_ColumnClick(System.Object eventSender, System.Windows.Forms.ColumnClickEventArgs eventArgs)
    {
        ColumnHeader Spalte = ((System.Windows.Forms.ListView)livRahmen).Columns[eventArgs.Column];
        try
        {
            if (Spalte.Index == 0)
            {
                if ((Callbacks.Modul_Initialisiert((short)500)))
                {
                    GuiCallbacks.BLD_ListView_AlleSelektieren();
                }
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// DoubleClick carries no position, so the cursor's screen position is converted to the list
    /// view's client coordinates for the callback.
    /// </summary>
    private void livRahmen_DoubleClick(System.Object eventSender, System.EventArgs eventArgs)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                Point pPoint = ((Telbetra.Construction.Design.Controls.ListView)eventSender).PointToClient(Cursor.Position);
                GuiCallbacks.BLD_ListView_DBLCLICK(pPoint);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Paired with livRahmen_Leave, which reports that the list lost focus.
    /// </summary>
    private void livRahmen_Enter(System.Object eventSender, System.EventArgs eventArgs)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_GotFokus();
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }

    /// <summary>
    /// Uses the same modifier encoding as ediRahmen_KeyDown; the values passed by ref are not
    /// written back to the event.
    /// </summary>
    private void livRahmen_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
        int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
        short Shift = DesignPanel.Zusatztaste(eventArgs);
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_KeyDown(ref Shift, ref KeyCode);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Unlike ediRahmen_KeyUp, this reads the real modifier state and uses a separate KeyUp
    /// callback.
    /// </summary>
    private void livRahmen_KeyUp(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
    {
        int KeyCode = Convert.ToInt32(eventArgs.KeyCode);
        short Shift = DesignPanel.Zusatztaste(eventArgs);
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_KeyUp(ref Shift, ref KeyCode);
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }

    private void livRahmen_Leave(System.Object eventSender, System.EventArgs eventArgs)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_LostFokus();
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    private void livRahmen_MouseUp(System.Object eventSender, System.Windows.Forms.MouseEventArgs eventArgs)
    {
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_MouseUp();
            }
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    
    /// <summary>
    /// Copies Cancel out and back the same way as ediRahmen_Validating, so true keeps the focus in
    /// the list.
    /// </summary>
    private void livRahmen_Validating(System.Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
    {
        bool Cancel = eventArgs.Cancel;
        try
        {
            if ((Callbacks.Modul_Initialisiert((short)500)))
            {
                GuiCallbacks.BLD_ListView_Validate(ref Cancel);
            }
            eventArgs.Cancel = Cancel;
        }
        catch { GuiCallbacks.ALLG_ProgrammEndeBeiFehler(); }
    }
    #endregion

    #endregion

    /// <summary>
    /// Hooked to Load in InitializeComponent; Dispose undoes the subscriptions made here.
    /// </summary>
    private void TabPage_5_Load(object sender, EventArgs e)
    {
      // es müssen leider 2 Steuerelementlisten durchgegangen werden
      // kombiniert und zugewiesen
      ProcessControls(this.Controls);
      ProcessControls(DockablePanelProxy.Instance.Rahmen.Controls);

      // The list view's handlers and image list are set only at run time; the hooks below this
      // block also run in the designer.
      if (!DesignMode)
      {
          livRahmen.ColumnClick += livRahmen_ColumnClick;
          livRahmen.DoubleClick += livRahmen_DoubleClick;
          livRahmen.Enter += livRahmen_Enter;
          livRahmen.KeyDown += livRahmen_KeyDown;
          livRahmen.KeyUp += livRahmen_KeyUp;
          livRahmen.Leave += livRahmen_Leave;
          livRahmen.MouseUp += livRahmen_MouseUp;
          livRahmen.Validating += livRahmen_Validating;
          livRahmen.SmallImageList = DesignPanel.imlProg;
      }
          
        // Each indexed accessor here must return a control, otherwise the += throws a
        // NullReferenceException that this handler does not catch.
        optRahmenF1Bld(0).CheckedChanged += optRahmenF1Bld_CheckedChanged;
        optRahmenF1Bld(1).CheckedChanged += optRahmenF1Bld_CheckedChanged;

        optRahmenF1Pf(0).CheckedChanged += optRahmenF1Pf_CheckedChanged;
        optRahmenF1Pf(1).CheckedChanged += optRahmenF1Pf_CheckedChanged;

        optRahmenEinfg(0).CheckedChanged += optRahmenEinfg_CheckedChanged;
        optRahmenEinfg(1).CheckedChanged += optRahmenEinfg_CheckedChanged;
        cmdRahmenEinfg.Click += cmdRahmenEinfg_Click;
        chkRahmen(0).CheckStateChanged += chkRahmen_CheckStateChanged;
        chkRahmen(1).CheckStateChanged += chkRahmen_CheckStateChanged;
        chkRahmen(2).CheckStateChanged += chkRahmen_CheckStateChanged;
        chkRahmen(3).CheckStateChanged += chkRahmen_CheckStateChanged;

        lkRahmen.Click += lkRahmen_Click;
        picRahmenAussen.Paint += picRahmenAussen_Paint;
    }

    /// <summary>
    /// Recurses into every child, so nested containers are covered. The type test is exact, so
    /// subclasses of TextBox or Button get no handlers, though their children are still visited;
    /// text boxes must be named starting with ediRahmen, buttons with cmdF1.
    /// </summary>
    private void ProcessControls(Control.ControlCollection ctrls)
    {
        foreach (Control ctrl in ctrls)
        {
            if (ctrl.GetType() == typeof(TextBox))
            {
                TextBox pCtrl = (TextBox)ctrl;
                if (pCtrl.Name.StartsWith("ediRahmen"))
                {
                    pCtrl.Enter += ediRahmen_Enter;
                    pCtrl.TextChanged += ediRahmen_TextChanged;
                    pCtrl.KeyDown += ediRahmen_KeyDown;
                    pCtrl.KeyUp += ediRahmen_KeyUp;
                    pCtrl.KeyPress += ediRahmen_KeyPress;
                    pCtrl.Validating += ediRahmen_Validating;
                }
            }
            else if (ctrl.GetType() == typeof(Button))
            {
                Button pCtrl = (Button)ctrl;
                // Substring(0, 5) needs a button name of at least five characters; a shorter name
                // makes it throw.
                if (pCtrl.Name.Substring(0, 5) == "cmdF1")
                {
                    pCtrl.Click += cmdF1Rahmen_Click;
                }
            }
            
            // rekursiv
            ProcessControls(ctrl.Controls);
        }
    }

    /// <summary>
    /// Mirrors ProcessControls with the same name and exact-type tests but removes handlers instead
    /// of adding them; removing a handler that was never added has no effect on these events.
    /// </summary>
    private void UnprocessControls(Control.ControlCollection ctrls)
    {
        foreach (Control ctrl in ctrls)
        {
            if (ctrl.GetType() == typeof(TextBox))
            {
                TextBox pCtrl = (TextBox)ctrl;
                if (pCtrl.Name.StartsWith("ediRahmen"))
                {
                    pCtrl.Enter -= ediRahmen_Enter;
                    pCtrl.TextChanged -= ediRahmen_TextChanged;
                    pCtrl.KeyDown -= ediRahmen_KeyDown;
                    pCtrl.KeyUp -= ediRahmen_KeyUp;
                    pCtrl.KeyPress -= ediRahmen_KeyPress;
                    pCtrl.Validating -= ediRahmen_Validating;
                }
            }
            else if (ctrl.GetType() == typeof(Button))
            {
                Button pCtrl = (Button)ctrl;
                if (pCtrl.Name.Substring(0, 5) == "cmdF1")
                {
                    pCtrl.Click -= cmdF1Rahmen_Click;
                }
            }
            UnprocessControls(ctrl.Controls);
        }
    }

    /// <summary>
    /// Invokes focus step-out over canvas
    /// </summary>
    /// <param name="forward"></param>
    /// <returns></returns>
    protected override bool ProcessTabKey(bool forward)
    {
      // The Canvas gets the first chance to move focus over its own parts; only when it returns
      // false does normal tab ordering run.
      return Canvas.ProcessTabKeyStepOverCanvas(forward,this) ||
        base.ProcessTabKey(forward);
    }
  
    /// <summary>
    /// Picks the Canvas kind from the global bK3Tec_Rahmenzeichnungsfenster switch: Telbetra3d with
    /// K3Tec mouse and view event interfaces, otherwise Proportional. DrawingArea may be null, so
    /// BeginInit, EndInit and its settings are guarded. The layout leaves 5-pixel margins: the
    /// drawing area at (5,5) sized 774x402 ends at y 407, and the help bar at (5,411) sized 774x56
    /// ends at 467, inside a 784x472 Canvas, since 5+774+5 = 784 and 467+5 = 472. It also hooks
    /// TabPage_5_Load.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
      if (Publicg.gtSchalter.bK3Tec_Rahmenzeichnungsfenster)
      {
        Canvas = new Telbetra.Construction.Design.Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.Telbetra3d, true, true);
        Canvas.SetK3TecMouseEventInterface(new K3TecMouseEvents());
        Canvas.SetK3TecViewEventInterface(new K3TecViewEvents());
      }
      else
        Canvas = new Telbetra.Construction.Design.Controls.Canvas(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.Proportional, true, true);

      if (Canvas.DrawingArea != null)
        Canvas.DrawingArea.BeginInit();

      Canvas.SuspendLayout();
      this.SuspendLayout();
      // 
      // Canvas
      // 
      Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
      // 
      // DrawingArea
      // 
      if (Canvas.DrawingArea != null)
      {
        Canvas.DrawingArea.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                    | System.Windows.Forms.AnchorStyles.Left)
                    | System.Windows.Forms.AnchorStyles.Right)));
        Canvas.DrawingArea.BackColor = System.Drawing.Color.White;
        Canvas.DrawingArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
        Canvas.DrawingArea.Cursor = System.Windows.Forms.Cursors.Default;
        Canvas.DrawingArea.DragIcon = null;
        Canvas.DrawingArea.DrawStyle = System.Drawing.Drawing2D.DashStyle.Solid;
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
        Canvas.DrawingArea.TransformOriginX = 0;
        Canvas.DrawingArea.TransformOriginY = 0;
        Canvas.DrawingArea.TransformScaleFactorFloat = 1;
      }
      
      // 
      // HelpBar
      // 
      Canvas.HelpBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                    | System.Windows.Forms.AnchorStyles.Right)));
      Canvas.HelpBar.BackColor = System.Drawing.SystemColors.Control;
      Canvas.HelpBar.Cursor = System.Windows.Forms.Cursors.Default;
      Canvas.HelpBar.ForeColor = System.Drawing.SystemColors.WindowText;
      Canvas.HelpBar.Location = new System.Drawing.Point(5, 411);
      Canvas.HelpBar.Name = "HelpBar";
      Canvas.HelpBar.Rows = 4;
      Canvas.HelpBar.Size = new System.Drawing.Size(774, 56);
      Canvas.HelpBar.TabIndex = 1;
      Canvas.HelpBar.TabStop = false;
      // 
      // Canvas
      // 
      Canvas.Location = new System.Drawing.Point(0, 0);
      Canvas.Name = "Canvas";
      Canvas.ShowHelp = true;
      Canvas.Size = new System.Drawing.Size(784, 472);
      Canvas.TabIndex = 0;
      // 
      // TabPage_5
      // 
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
      this.Controls.Add(Canvas);
      this.Name = "TabPage_5";
      this.Size = new System.Drawing.Size(784, 472);
      this.Load += new System.EventHandler(this.TabPage_5_Load);
      
      // EndInit
      if (Canvas.DrawingArea != null)
        Canvas.DrawingArea.EndInit();
      Canvas.ResumeLayout(false);
      this.ResumeLayout(false);
    }
  }
}
