/*
 * Lets a handler drive the main panel window. IMainPanelHandler receives it through
 * SetMainPanelActionsInterface and can use it for placement, state, caption, accelerator keys,
 * native callback pointers and batched GUI updates.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Forms.Command;

namespace Telbetra.Construction.Design.Forms.MainPanel
{
    /// <summary>
    /// Diese Schnittstelle wird übergeben, um unsere MainPanel-Forms zu verwalten
    /// </summary>
    public interface IMainPanelActions
    {
        IntPtr Handle { get; }

        bool Visible { get; set; }

        bool ShowDockablePane(bool pbShow);

        string Caption { get; set; }

        int Left { get; set; }

        int Top { get; set; }

        int Right { get; set; }

        int Bottom { get; set; }

        System.Windows.Forms.FormWindowState State { get; set; }

        bool Enabled { get; set; }

        void Close(bool bForApplicationExit);

        List<HelpBoxItem> GetCurrentAcceleratorKeys();
        void ProvideCurrentAcceleratorKeys();
        void DeleteCurrentAcceleratorKeys();
        /// <summary>
        /// Binds a command id to a native key code, with shift, ctrl and alt each given as a
        /// separate flag.
        /// </summary>
        void SetAccelerator(int cmdId, int nativeKey, bool shift, bool ctrl, bool alt);

        void AddExternPreTranslateMessageHandler(IntPtr ppkExternWnd, IntPtr pCBFunc, int piOptinalId, IntPtr ppOptionalPtr);

        /// <summary>
        /// The callbacks and optional pointers are raw IntPtr values that come in pairs: one pair
        /// for command updates and one for the status bar.
        /// </summary>
        IntPtr GetCommandUpdateCallback();
        IntPtr GetCommandUpdateOptionalPtr();

        IntPtr GetStatusBarUpdateCallback();
        IntPtr GetStatusBarUpdateOptionalPtr();

        void SetSprachtextCallback(IntPtr cb);

        void RefreshTexts();

        int SendMessageToDesignPanel(int message, int wParam, int lParam);

        void DesignPanelChildGotFocus();

        void UpdateCmdUiElement(CmdUiElement ui);

        /// <summary>
        /// The Begin and Finish methods are declared as pairs that bracket either a batch of GUI
        /// element updates or a GUI event from K3Tec.
        /// </summary>
        void BeginMultipleGuiElementUpdates();
        void FinishMultipleGuiElementUpdates();

        void BeginGuiEventFromK3Tec();
        void FinishGuiEventFromK3Tec();

        void SetRibbonOnlyActiveCommandsVisible(bool pbSet);

        bool DontDestroyMainPanelOnClose();
    }
}
