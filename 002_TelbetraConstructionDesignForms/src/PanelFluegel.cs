using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Construction.Design.Shared;
using Telbetra.UI.Interop;
using Telbetra.UI.Interop.Mfc;

namespace Telbetra.Construction.Design.Forms
{
    public partial class PanelFluegel : UserControl, IPanel
    {
        #region Felder

        private INativeUserInterface m_NativeUserInterface;
        #endregion
        #region Konstruktoren

        public PanelFluegel()
                : base()
        {
            //Dieser Aufruf ist für den Designer erforderlich.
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
                // Because of this check, Create(null) throws ArgumentNullException and keeps the
                // previously assigned interface.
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
        /// Gets or sets the current text associated with this controlCaption.
        /// The main text of the Control is mirrored to the native user interface.
        /// This could be shown in case of an undocked panel window without caption
        /// wenn the native user interface is showing a MDI window caption as 
        /// a replacement.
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
                // Until Create has run, the interface is null. A caption set before then stays on
                // this control and is not mirrored to the container.
                if (this.NativeUserInterface != null)
                {
                    this.NativeUserInterface.PanelContainer.Text = value;
                }
            }
        }
        #endregion

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // base.OnKeyDown is not called, so KeyDown handlers attached to this panel are never
            // raised. Every key goes to DesignPanel.Instance instead.
            DesignPanel.Instance.PerformKeyDown(e);
        }

        protected override Point ScrollToControl(System.Windows.Forms.Control activeControl)
        {
            Point result;

            //Required for listbox items so that the ScrollableControl does not
            //change the VerticalScroll.Value of the list containers!
            //Changing VerticalScroll.Value causes the "first visible index"
            //of the list box to scroll to the top of the list box.
            if (this.ShouldScrollToControl(activeControl))
            {
                // Only controls accepted by ShouldScrollToControl get the standard
                // scroll-into-view position.
                result = base.ScrollToControl(activeControl);
            }
            else
            {
                result = this.DisplayRectangle.Location;
            }
            return result;
        }
    }
}
