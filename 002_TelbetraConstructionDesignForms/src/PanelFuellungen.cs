/*
 * Wraps the glass-filling controls built by InitializeComponent in a user control that a native
 * user interface hosts. Create must run first to store that interface. Until then, Text changes
 * stay local; afterwards they are also copied to its PanelContainer.
 */
using Telbetra.Construction.Design.Controls;
using Telbetra.Framework.Interop.Mfc;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    public partial class PanelFuellungen : UserControl, Telbetra.UI.Interop.IPanel
    {
        #region Member

        /// <summary>
        /// Stays null until Create runs. The private setter rejects null, so once set it can never
        /// go back to null.
        /// </summary>
        private Telbetra.UI.Interop.INativeUserInterface m_NativeUserInterface;

        #endregion Member

        #region Constructors

        public PanelFuellungen()
        {
            InitializeComponent();
            // Applied after InitializeComponent so the background uses the bar face color from
            // AfxGlobalData.
            this.BackColor = AfxGlobalData.ColorBarFace;
        }

        #endregion Constructors

        #region Public methods

        public Telbetra.UI.Interop.INativeUserInterface NativeUserInterface
        {
            get
            {
                return m_NativeUserInterface;
            }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                else
                {
                    m_NativeUserInterface = value;
                }
            }
        }

        public void Create(Telbetra.UI.Interop.INativeUserInterface nativeUserInterface)
        {
            // Assigning through the property makes a null argument throw ArgumentNullException and
            // keeps any earlier interface.
            this.NativeUserInterface = nativeUserInterface;
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                // Before Create there is no container yet, so the title is only stored on this
                // control.
                if (this.NativeUserInterface != null)
                {
                    this.NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }

        /// <summary>
        /// Returning the current scroll position keeps the panel where it is instead of bringing the
        /// focused control into view whenever ShouldScrollToControl declines.
        /// </summary>
        protected override Point ScrollToControl(Control activeControl)
        {
            if (this.ShouldScrollToControl(activeControl))
            {
                return base.ScrollToControl(activeControl);
            }
            else
            {
                return this.DisplayRectangle.Location;
            }
        }

        #endregion Public methods
    }
}
