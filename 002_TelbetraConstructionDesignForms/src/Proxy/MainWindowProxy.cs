using System;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Forms.MainPanel;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    /// <summary>
    /// The virtual main window of the construction program: the tab control with its 13 pages, one toolbar per
    /// tab (commands of the tab's EnuCommand* enum, with the tab's combo boxes and drop-down buttons), the status
    /// bar and the option menus. Window properties and closing go to the front end through
    /// <see cref="IMainPanelActions"/>, taken from the panel when needed, because the proxy is made before the
    /// front end hands its interface in.
    /// </summary>
    public class MainWindowProxy : Singleton<MainWindowProxy>, IWin32Window, IDisposable
    {
        #region Fields

        /// <summary>
        /// The commands of each toolbar, by tab index (13: the 2D drawing window of the ribbon).
        /// </summary>
        private static readonly Type[] s_ToolBarCommands =
        {
            typeof(EnuCommandOverview), typeof(EnuCommandLayout), typeof(EnuCommandDimension), typeof(EnuCommandFitting),
            typeof(EnuCommandSash), typeof(EnuCommandFrame), typeof(EnuCommandSashbar), typeof(EnuCommandPanel),
            typeof(EnuCommandAdditionalUnit), typeof(EnuCommandTradeType), typeof(EnuCommandConstructionRef),
            typeof(EnuCommandCAD), typeof(EnuCommand3d), typeof(EnuCommandDrawWnd)
        };

        private static readonly EnuCommandOptions[] s_PlacedOptions =
        {
            EnuCommandOptions.DimensionViewInInch, EnuCommandOptions.DimensionViewInFootInch,
            EnuCommandOptions.OnlyActiveCommandsVisible, EnuCommandOptions.CAD, EnuCommandOptions.CADTopToolbarVisible,
            EnuCommandOptions.CADLeftToolbarVisible, EnuCommandOptions.CADBottomToolbarVisible,
            EnuCommandOptions.CADSketchIntegrated, EnuCommandOptions.CADClickFocus2Input
        };

        private readonly TabControlProxy m_TabControl;
        private readonly ToolBarProxy[] m_ToolBars = new ToolBarProxy[s_ToolBarCommands.Length];
        private readonly StatusBarProxy m_StatusBar = new StatusBarProxy();
        private readonly MenuItemProxy m_Options = new MenuItemProxy("Options");
        private readonly MenuItemProxy m_OptionsSashBar = new MenuItemProxy("OptionsSashBar");
        private readonly MenuItemProxy m_Help = new MenuItemProxy("Help");
        private Icon m_Icon;

        #endregion

        #region Events

        /// <summary>
        /// Raised before the window closes; a handler may cancel.
        /// </summary>
        public event EventHandler<FormClosingEventArgs> Closing;

        /// <summary>
        /// Raised when the window closes.
        /// </summary>
        public event EventHandler<EventArgs> Closed;

        #endregion

        private MainWindowProxy()
        {
            for (int i = 0; i < m_ToolBars.Length; i++)
            {
                ToolBarProxy toolBar = new ToolBarProxy(i);
                int position = 0;
                foreach (int cmdID in Enum.GetValues(s_ToolBarCommands[i]))
                {
                    if (cmdID != 0)
                    {
                        toolBar.Buttons.Add(position++, new ToolBarButtonProxy(cmdID));
                    }
                }
                m_ToolBars[i] = toolBar;
            }
            m_ToolBars[1].ComboBoxes.Add("comKoppeln", new ToolBarComboBoxProxy((int)EnuCommandLayout.MaterialComboBox, "comKoppeln"));
            m_ToolBars[4].ComboBoxes.Add("comFluegel", new ToolBarComboBoxProxy((int)EnuCommandSash.SashComboBox, "comFluegel"));
            m_ToolBars[5].ComboBoxes.Add("comRahmen", new ToolBarComboBoxProxy((int)EnuCommandFrame.FrameComboBox, "comRahmen"));
            m_ToolBars[8].ComboBoxes.Add("comAnbaute", new ToolBarComboBoxProxy((int)EnuCommandAdditionalUnit.ChooserComboBox, "comAnbaute"));
            m_ToolBars[8].ComboBoxes.Add("comRolladen", new ToolBarComboBoxProxy((int)EnuCommandAdditionalUnit.DimensionReferenceComboBox, "comRolladen"));
            m_ToolBars[6].DropDownButtons.Add(0, new ToolBarDropDownButtonProxy((int)EnuCommandSashbar.BemBezugDropDownButton));
            m_ToolBars[6].DropDownButtons.Add(1, new ToolBarDropDownButtonProxy((int)EnuCommandSashbar.BemLageDropDownButton));

            // Status bar: the text and file name panes, then the program state and short-text panes.
            m_StatusBar.Labels.Add(Enu_Statuszeile.TEXT, new StatusBarLabelProxy(Enu_Statuszeile.TEXT));
            m_StatusBar.Labels.Add(Enu_Statuszeile.DATEINAME, new StatusBarLabelProxy(Enu_Statuszeile.DATEINAME));
            m_StatusBar.Labels.Add(new StatusBarLabelProxy((Enu_Statuszeile)m_StatusBar.Labels.Count));
            m_StatusBar.Labels.Add(new StatusBarLabelProxy((Enu_Statuszeile)m_StatusBar.Labels.Count));
            foreach (int cmdID in Enum.GetValues(typeof(EnuCommandStatusBar)))
            {
                m_StatusBar.Buttons.Add(new StatusBarButtonProxy(cmdID));
            }

            // Options menu: the unit and CAD options at the positions the panel sets them (28 to 36), the
            // other option commands around them; glazing-bar options: the single-bar kinds with their 8 steps.
            for (int i = 0; i < s_PlacedOptions.Length; i++)
            {
                m_Options.SubItems.Add(28 + i, new MenuItemProxy((int)s_PlacedOptions[i]));
            }
            int option = 0;
            foreach (EnuCommandOptions cmd in Enum.GetValues(typeof(EnuCommandOptions)))
            {
                if (cmd != EnuCommandOptions.None && Array.IndexOf(s_PlacedOptions, cmd) < 0)
                {
                    option += option == 28 ? s_PlacedOptions.Length : 0;
                    m_Options.SubItems.Add(option++, new MenuItemProxy((int)cmd));
                }
            }
            for (int i = 0; i < 10; i++)
            {
                MenuItemProxy kind = new MenuItemProxy("mnuOptSpr" + i);
                for (int step = 1; step <= 8; step++)
                {
                    kind.SubItems.Add(new MenuItemProxy("mnuOptSpr" + i + "_" + step));
                }
                m_OptionsSashBar.SubItems.Add(kind);
            }
            foreach (int cmdID in Enum.GetValues(typeof(EnuCommandHelp)))
            {
                if (cmdID != 0)
                {
                    m_Help.SubItems.Add(new MenuItemProxy(cmdID));
                }
            }

            m_TabControl = new TabControlProxy();
        }

        #region Properties

        public TabControlProxy TabControl
        {
            get { return m_TabControl; }
        }

        public ToolBarProxy[] ToolBars
        {
            get { return m_ToolBars; }
        }

        public StatusBarProxy StatusBar
        {
            get { return m_StatusBar; }
        }

        public MenuItemProxy Options
        {
            get { return m_Options; }
        }

        public MenuItemProxy OptionsSashBar
        {
            get { return m_OptionsSashBar; }
        }

        public MenuItemProxy Help
        {
            get { return m_Help; }
        }

        /// <summary>
        /// The button that Return clicks in the panel; none when null.
        /// </summary>
        public Button AcceptButton { get; set; }

        /// <summary>
        /// The button that Escape clicks in the panel; none when null.
        /// </summary>
        public Button CancelButton { get; set; }

        /// <summary>
        /// The icon the dialogs show.
        /// </summary>
        public Icon Icon
        {
            get { return m_Icon; }
            set { m_Icon = value; }
        }

        public IntPtr Handle
        {
            get { return Actions != null ? Actions.Handle : IntPtr.Zero; }
        }

        public bool Visible
        {
            get { return Actions != null && Actions.Visible; }
            set
            {
                if (Actions != null)
                {
                    Actions.Visible = value;
                }
            }
        }

        public string Text
        {
            get { return Actions != null ? Actions.Caption : string.Empty; }
            set
            {
                if (Actions != null)
                {
                    Actions.Caption = value;
                }
            }
        }

        public int Left
        {
            get { return Actions != null ? Actions.Left : 0; }
        }

        public int Top
        {
            get { return Actions != null ? Actions.Top : 0; }
        }

        public int Width
        {
            get { return Actions != null ? Actions.Right - Actions.Left : 0; }
        }

        public int Height
        {
            get { return Actions != null ? Actions.Bottom - Actions.Top : 0; }
        }

        public FormWindowState WindowState
        {
            get { return Actions != null ? Actions.State : FormWindowState.Normal; }
        }

        private static IMainPanelActions Actions
        {
            get { return DesignPanel.Instance != null ? DesignPanel.Instance.GetMainPanelActionsInterface() : null; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Sends the state of every command of the toolbars, status bar and menus to the front end.
        /// </summary>
        public void InitCommands()
        {
            DesignPanel panel = DesignPanel.Instance;
            foreach (ToolBarProxy toolBar in m_ToolBars)
            {
                foreach (ToolBarButtonProxy button in toolBar.Buttons)
                {
                    panel.DoUpdateCommand(button);
                }
                foreach (ToolBarDropDownButtonProxy button in toolBar.DropDownButtons)
                {
                    panel.DoUpdateCommand(button);
                }
            }
            panel.DoUpdateCommand(m_ToolBars[1].ComboBoxes["comKoppeln"]);
            panel.DoUpdateCommand(m_ToolBars[4].ComboBoxes["comFluegel"]);
            panel.DoUpdateCommand(m_ToolBars[5].ComboBoxes["comRahmen"]);
            panel.DoUpdateCommand(m_ToolBars[8].ComboBoxes["comAnbaute"]);
            panel.DoUpdateCommand(m_ToolBars[8].ComboBoxes["comRolladen"]);
            foreach (StatusBarButtonProxy button in m_StatusBar.Buttons)
            {
                panel.DoUpdateCommand(button);
            }
            foreach (MenuItemProxy item in m_Options.SubItems)
            {
                panel.DoUpdateCommand(item);
            }
            foreach (MenuItemProxy item in m_Help.SubItems)
            {
                panel.DoUpdateCommand(item);
            }
        }

        /// <summary>
        /// Closes the window: Closing may cancel; else Closed is raised and the front end closes its window.
        /// </summary>
        public void DoClose(bool bForApplicationExit)
        {
            FormClosingEventArgs args = new FormClosingEventArgs(bForApplicationExit ? CloseReason.ApplicationExitCall : CloseReason.UserClosing, false);
            Closing?.Invoke(this, args);
            if (args.Cancel)
            {
                return;
            }
            Closed?.Invoke(this, EventArgs.Empty);
            if (Actions != null)
            {
                Actions.Close(bForApplicationExit);
            }
        }

        public void Close(bool bForApplicationExit)
        {
            DoClose(bForApplicationExit);
        }

        public void Dispose()
        {
            m_TabControl.Dispose();
        }

        #endregion
    }
}
