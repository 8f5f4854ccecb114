using System;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared;
using Telbetra.UI.Interop;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Side panel of the glazing-bar tab (TabPage_6): bar list, Y and single-bar options, shape actions, the
    /// input fields with their F1 buttons, position/corner buttons and the bar picture. The logic sits in TabPage_6.
    /// </summary>
    public partial class PanelSprossen : UserControl, IPanel
    {
        #region Felder

        private INativeUserInterface m_NativeUserInterface;
        #endregion
        #region Konstruktoren

        public PanelSprossen()
                : base()
        {
            InitializeComponent();

            this.SetPanelBackColorFromTheme();
        }

        #endregion

        #region IPanel

        public INativeUserInterface NativeUserInterface
        {
            get
            {
                return this.m_NativeUserInterface;
            }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                this.m_NativeUserInterface = value;
            }
        }

        public void Create(INativeUserInterface nativeUserInterface)
        {
            this.NativeUserInterface = nativeUserInterface;
        }
        #endregion

        #region Eigenschaften
        /// <summary>
        /// The caption is mirrored to the front end's pane once the panel is joined to it.
        /// </summary>
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                if (this.NativeUserInterface != null)
                {
                    this.NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }
        #endregion

        /// <summary>
        /// Lets the panel's mnemonics (Alt+letter of a label or button) act on a key the drawing did not take.
        /// </summary>
        public bool ProcessMnemonicPublic(char charCode)
        {
            return this.ProcessMnemonic(charCode);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            DesignPanel.Instance.PerformKeyDown(e);
        }

        protected override Point ScrollToControl(System.Windows.Forms.Control activeControl)
        {
            if (this.ShouldScrollToControl(activeControl))
            {
                return base.ScrollToControl(activeControl);
            }
            return this.DisplayRectangle.Location;
        }
    }
}
