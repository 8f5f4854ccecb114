/*
 * Hosts the designer-built frame panel on a user control painted in the bar-face color and serving
 * as an IPanel. Create must run first to store the native user interface; before that, Text
 * changes stay local, and afterwards they are also copied to its panel container. Key presses go
 * to the shared DesignPanel instance.
 */
#pragma warning disable CS1591

using Telbetra.Framework.Interop.Mfc;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    public partial class PanelRahmen : UserControl, Telbetra.UI.Interop.IPanel
    {
        private Telbetra.UI.Interop.INativeUserInterface m_NativeUserInterface;

        public PanelRahmen() : base()
        {
            InitializeComponent();
            BackColor = AfxGlobalData.ColorBarFace;
        }

        #region IPanel-Implementierung
        public Telbetra.UI.Interop.INativeUserInterface NativeUserInterface
        {
            get { return m_NativeUserInterface;}
            private set
            {
                // Create(null) throws here and keeps any previously stored interface.
                if (value == null) { throw new ArgumentNullException("value"); }
                m_NativeUserInterface = value;
            }
        }

        public void Create(Telbetra.UI.Interop.INativeUserInterface nativeUserInterface)
        {
            NativeUserInterface = nativeUserInterface;
        }
        #endregion

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                // Text can be set before Create has run, so the container exists only afterwards.
                if (NativeUserInterface != null)
                {
                    NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // base.OnKeyDown is not called, so KeyDown subscribers on this control are not raised.
            DesignPanel.Instance.PerformKeyDown(e);
        }

        protected override Point ScrollToControl(Control activeControl)
        {
            // Nicht zu einem Control im überscrollbaren Bereich scrollen (weil dadurch das gesamt Panel
            // verschoben wird, was weder mit dem K3D noch mit unserem gewünschten Hochmanagement (in 1 Klick
            // auf 2 Ebene) kompatibel ist.
            if (this.ShouldScrollToControl(activeControl))
                return base.ScrollToControl(activeControl);

            // Returning the current position leaves the scroll offset unchanged.
            return this.AutoScrollPosition;
        }
    }
}
#pragma warning restore CS1591
