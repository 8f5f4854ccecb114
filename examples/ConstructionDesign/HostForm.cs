/*
 * Hosts the design panel in a WinForms window and stands in for the native front end that the
 * panel talks back to. The constructor builds the category strip, toolbar, dock pane and status
 * bar, and Init, called through IMainPanelStarter, creates the DesignPanel and wires its events
 * into those controls. Until Init has run, m_DesignPanel is null, so SelectTab and the command
 * buttons cannot be used. Closing takes two passes: the first close is cancelled and sent to the
 * panel as CloseApp, and the panel's later call to Close(bool) or FinishTermination sets m_Closing
 * so that the second close goes through. Many IMainPanelActions and IErrorHandlerProxy members do
 * nothing or return zero.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.Construction.Design.Forms.MainPanel;
using Telbetra.Construction.Design.Forms.Proxy;
using Telbetra.Construction.Design.Forms.Ribbon;
using Telbetra.UI.Interop;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The front end's main window: a category strip (one button per tab), a toolbar (commands, dialogs, jobs), the
    /// dock pane with the side panel of the shown tab, the DesignPanel and a status bar fed by the panel's events.
    /// </summary>
    public class HostForm : Form, IMainPanelStarter, IMainPanelActions, IErrorHandlerProxy
    {
        /// <summary>
        /// The categories in the order of the tabs 0 to 12.
        /// </summary>
        public static readonly EnuCommandCategory[] Categories =
        {
            EnuCommandCategory.Overview, EnuCommandCategory.Design, EnuCommandCategory.Measurement,
            EnuCommandCategory.Fitting, EnuCommandCategory.Sash, EnuCommandCategory.Frame, EnuCommandCategory.SashBar,
            EnuCommandCategory.Panel, EnuCommandCategory.AdditionalUnit, EnuCommandCategory.TradeType,
            EnuCommandCategory.ConstructionReference, EnuCommandCategory.CADEditing, EnuCommandCategory.K3Tec3D
        };

        /// <summary>
        /// Matched to Categories by index; both arrays must hold the same count, since the
        /// constructor reads a name for each category.
        /// </summary>
        private static readonly string[] s_CategoryNames =
        {
            "Übersicht", "Entwurf", "Bemaßung", "Beschlag", "Flügel", "Rahmen", "Sprossen", "Füllungen", "Anbauten",
            "Handelstyp", "Konstruktionsbezug", "CAD", "3D"
        };

        private readonly ToolStrip m_Categories = new ToolStrip();
        private readonly ToolStrip m_Toolbar = new ToolStrip();
        private readonly StatusStrip m_StatusStrip = new StatusStrip();
        private readonly ToolStripStatusLabel m_StatusText = new ToolStripStatusLabel();
        private readonly ToolStripStatusLabel m_StatusCallback = new ToolStripStatusLabel();
        private readonly Panel m_DockPane = new Panel();
        private readonly Panel m_PanelArea = new Panel();
        /// <summary>
        /// Null until Init creates it.
        /// </summary>
        private DesignPanel m_DesignPanel;
        /// <summary>
        /// Set only just before a close that the panel has approved; it lets OnFormClosing pass
        /// that close through.
        /// </summary>
        private bool m_Closing;

        public HostForm()
        {
            this.Text = "Konstruktion 4.0";
            this.Size = new Size(1100, 760);
            m_Categories.GripStyle = ToolStripGripStyle.Hidden;
            for (int i = 0; i < Categories.Length; i++)
            {
                ToolStripButton button = new ToolStripButton(s_CategoryNames[i]);
                // The tab index is kept in Tag and read back from the clicked button, so each
                // handler shows its own tab.
                button.Tag = i;
                button.Click += (sender, e) => SelectTab((int)((ToolStripItem)sender).Tag);
                m_Categories.Items.Add(button);
            }
            m_StatusText.Spring = true;
            m_StatusText.TextAlign = ContentAlignment.MiddleLeft;
            // These buttons keep their command id in Tag, and the UpdateCommand handler uses it to
            // find them.
            AddCommand("Speichern", (int)EnuCommandProgram.Save);
            AddCommand("Maße in Zoll", (int)EnuCommandOptions.DimensionViewInInch);
            m_Toolbar.Items.Add(DialogMenu.Create(text => m_StatusText.Text = text));
            m_Toolbar.Items.Add(Jobs.Create(text => m_StatusText.Text = text));
            m_StatusStrip.Items.Add(m_StatusText);
            m_StatusStrip.Items.Add(m_StatusCallback);
            m_DockPane.Dock = DockStyle.Left;
            m_DockPane.Width = 280;
            m_PanelArea.Dock = DockStyle.Fill;
            // Later-added controls are docked first, so the status strip and the two top strips
            // take the edges, the dock pane takes the left side and m_PanelArea fills what is
            // left.
            this.Controls.Add(m_PanelArea);
            this.Controls.Add(m_DockPane);
            this.Controls.Add(m_Toolbar);
            this.Controls.Add(m_Categories);
            this.Controls.Add(m_StatusStrip);
            // Every callback stub's report goes to the second status label.
            CallbackSlots.Report = name => m_StatusCallback.Text = "Callback: " + name;
        }

        /// <summary>
        /// The pane that holds the side panels.
        /// </summary>
        public Control DockPane
        {
            get { return m_DockPane; }
        }

        /// <summary>
        /// Shows tab <paramref name="index"/> through its category command, as a click in the ribbon does.
        /// </summary>
        public void SelectTab(int index)
        {
            // Goes through the panel's command, then reads the tab the panel actually selected to
            // choose the side panel.
            m_DesignPanel.DoCommand((int)Categories[index], Categories[index].ToString(), false, false);
            ShowSidePanel(MainWindowProxy.Instance.TabControl.SelectedIndex);
        }

        private void AddCommand(string text, int id)
        {
            ToolStripButton button = new ToolStripButton(text);
            button.Tag = id;
            button.Click += (sender, e) => m_DesignPanel.DoCommand(id, text, false, false);
            m_Toolbar.Items.Add(button);
        }

        private void ShowSidePanel(int index)
        {
            // Controls.Clear removes the previous panel without disposing it.
            m_DockPane.Controls.Clear();
            // A panel that is not a Control comes back as null here, and the pane stays empty.
            Control panel = DockablePanelProxy.Instance.GetPanel(index) as Control;
            if (panel != null)
            {
                panel.Dock = DockStyle.Fill;
                m_DockPane.Controls.Add(panel);
            }
            // An index of -1, for a category that is not in Categories, unchecks every button.
            for (int i = 0; i < Categories.Length; i++)
            {
                ((ToolStripButton)m_Categories.Items[i]).Checked = i == index;
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // The panel asks the exit question (MainWindowProxy.Closing) and closes the window through Close(bool).
            if (!m_Closing && m_DesignPanel != null)
            {
                // First pass: the close is cancelled and handed to the panel, which asks its
                // questions and calls Close(bool) only if the user agrees.
                e.Cancel = true;
                m_DesignPanel.DoCommand((int)EnuCommandProgram.CloseApp, EnuCommandProgram.CloseApp.ToString(), false, false);
                return;
            }
            base.OnFormClosing(e);
        }

        #region IMainPanelStarter

        public void Init()
        {
            m_DesignPanel = DesignPanel.CreateInstance();
            // The position closes when the panel's closing (its checks, exit question) went through: part 001 shows the
            // errors recorded on the way and ends the order (AUFT_close).
            MainWindowProxy.Instance.Closing += (sender, e) =>
            {
                // Runs only when nothing cancelled the panel's closing; recorded errors are
                // evaluated before AUFT_close ends the order.
                if (!e.Cancel)
                {
                    short fehler = 0;
                    bool letztePosition = true;
                    if (Telbetra.Construction.Public50.xiFehlanz > 0)
                    {
                        Telbetra.Construction.erfz04.ALLG_FEHL_auswerten(ref fehler);
                    }
                    Telbetra.Construction.erfz99.AUFT_close(ref letztePosition);
                }
            };
            m_DesignPanel.Dock = DockStyle.Fill;
            m_PanelArea.Controls.Add(m_DesignPanel);
            m_DesignPanel.SetMainPanelActionsInterface(this);
            // Array.IndexOf gives -1 for a category that is not in Categories.
            m_DesignPanel.SelectCategory += (sender, e) => ShowSidePanel(Array.IndexOf(Categories, e.Category));
            m_DesignPanel.EnableCategory += (sender, e) =>
            {
                int index = Array.IndexOf(Categories, e.Category);
                // Categories that are not in the strip are ignored.
                if (index >= 0)
                {
                    m_Categories.Items[index].Enabled = e.Enable;
                }
            };
            m_DesignPanel.SetCategoryName += (sender, e) =>
            {
                int index = Array.IndexOf(Categories, e.Category);
                if (index >= 0)
                {
                    m_Categories.Items[index].Text = e.Name;
                }
            };
            m_DesignPanel.UpdateStatusBarText += (sender, e) => m_StatusText.Text = e.Text;
            m_DesignPanel.UpdateCommand += (sender, e) =>
            {
                foreach (ToolStripItem item in m_Toolbar.Items)
                {
                    // Only buttons with an int Tag match: the command buttons; the dialog and job
                    // drop-downs carry no such Tag.
                    if (item is ToolStripButton button && button.Tag is int id && id == e.UiElementData.ID)
                    {
                        // Enabled is taken only when the element reports it changed, while Checked
                        // is always copied.
                        if (e.UiElementData.EnabledChanged())
                        {
                            button.Enabled = e.UiElementData.Enabled;
                        }
                        button.Checked = e.UiElementData.Checked;
                    }
                }
            };
            // Registers this form as the error-handler proxy; its cookie methods return
            // IntPtr.Zero and keep no state.
            ErrorHandlerCookieProxy.SetErrorHandlerInterface(this);
        }

        public void EnsureMainPanel()
        {
            this.Show();
        }

        public void FinishTermination()
        {
            // Set before Close so that OnFormClosing lets this close through instead of cancelling
            // it again.
            m_Closing = true;
            this.Close();
        }

        #endregion

        #region IMainPanelActions

        public bool ShowDockablePane(bool pbShow)
        {
            m_DockPane.Visible = pbShow;
            return true;
        }

        public string Caption
        {
            get { return this.Text; }
            set { this.Text = value; }
        }

        public int Right
        {
            get { return this.Bounds.Right; }
            // Keeps Left and sets the width; for example, Left 100 and a value of 1200 give Width
            // 1100.
            set { this.Width = value - this.Left; }
        }

        public int Bottom
        {
            get { return this.Bounds.Bottom; }
            // Keeps Top and sets the height from the requested bottom edge.
            set { this.Height = value - this.Top; }
        }

        public FormWindowState State
        {
            get { return this.WindowState; }
            set { this.WindowState = value; }
        }

        public void Close(bool bForApplicationExit)
        {
            // Same two-pass rule as FinishTermination; bForApplicationExit is not used.
            m_Closing = true;
            this.Close();
        }

        public List<HelpBoxItem> GetCurrentAcceleratorKeys()
        {
            return new List<HelpBoxItem>();
        }

        public void ProvideCurrentAcceleratorKeys()
        {
        }

        public void DeleteCurrentAcceleratorKeys()
        {
        }

        public void SetAccelerator(int cmdId, int nativeKey, bool shift, bool ctrl, bool alt)
        {
        }

        public void AddExternPreTranslateMessageHandler(IntPtr ppkExternWnd, IntPtr pCBFunc, int piOptinalId, IntPtr ppOptionalPtr)
        {
        }

        public IntPtr GetCommandUpdateCallback()
        {
            return IntPtr.Zero;
        }

        public IntPtr GetCommandUpdateOptionalPtr()
        {
            return IntPtr.Zero;
        }

        public IntPtr GetStatusBarUpdateCallback()
        {
            return IntPtr.Zero;
        }

        public IntPtr GetStatusBarUpdateOptionalPtr()
        {
            return IntPtr.Zero;
        }

        public void SetSprachtextCallback(IntPtr cb)
        {
        }

        public void RefreshTexts()
        {
        }

        public int SendMessageToDesignPanel(int message, int wParam, int lParam)
        {
            return 0;
        }

        public void DesignPanelChildGotFocus()
        {
        }

        public void UpdateCmdUiElement(CmdUiElement ui)
        {
        }

        public void BeginMultipleGuiElementUpdates()
        {
            // Pairs with FinishMultipleGuiElementUpdates; calls must be balanced, or the layout
            // stays suspended.
            this.SuspendLayout();
        }

        public void FinishMultipleGuiElementUpdates()
        {
            this.ResumeLayout();
        }

        public void BeginGuiEventFromK3Tec()
        {
        }

        public void FinishGuiEventFromK3Tec()
        {
        }

        public void SetRibbonOnlyActiveCommandsVisible(bool pbSet)
        {
        }

        public bool DontDestroyMainPanelOnClose()
        {
            // False tells the panel that it may be destroyed when the window closes.
            return false;
        }

        #endregion

        #region IErrorHandlerProxy

        public IntPtr AddErrorHandlerCookie(bool pbSammelmodus, bool pbSilentmodus)
        {
            // Hands out no real cookie; RemoveErrorHandlerCookie ignores what it is given.
            return IntPtr.Zero;
        }

        public void RemoveErrorHandlerCookie(IntPtr pCookiePtr)
        {
        }

        #endregion
    }
}
