/*
 * Hosts a picture box and two list views as a panel inside a native user interface. The
 * constructor lays out the child controls and applies the bar face color. Create must then be
 * called to attach the native user interface, after which setting Text also renames the panel's
 * container.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Telbetra.Framework.Interop.Mfc;
using Telbetra.UI.Interop;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Overview panel
    /// </summary>
    public partial class PanelUebersicht : UserControl, IPanel
    {
        private INativeUserInterface m_NativeUserInterface;

        public PanelUebersicht()
        {
            InitializeComponent();
            // Replaces the SystemColors.Control back color set by InitializeComponent, so this
            // line must stay after that call.
            BackColor = AfxGlobalData.ColorBarFace;
        }

        public INativeUserInterface NativeUserInterface
        {
            get
            {
                return m_NativeUserInterface;
            }
            private set
            {
                // Rejecting null means that once Create succeeds the property stays non-null;
                // before Create it is null.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_NativeUserInterface = value;
            }
        }
		
        public virtual void Create(INativeUserInterface nativeUserInterface)
        {
            NativeUserInterface = nativeUserInterface;
        }

        /// <summary>
        /// Gets or sets the text associated with this control.
        /// </summary>
        /// <returns>
        /// The text associated with this control.
        /// </returns>
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                // Before Create, a new text is only stored on the control, and the container is
                // not updated later, so Text should be set after Create.
                if (NativeUserInterface != null)
                {
                    NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
        }

        protected override void OnScroll(ScrollEventArgs se)
        {
            base.OnScroll(se);
        }

        protected override Point ScrollToControl(Control activeControl)
        {
            if (this.ShouldScrollToControl(activeControl))
            {
                return base.ScrollToControl(activeControl);
            }
            else
            {
                // When scrolling is declined, the current scroll position is kept.
                return this.DisplayRectangle.Location;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // components can be null here because InitializeComponent never assigns it.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
