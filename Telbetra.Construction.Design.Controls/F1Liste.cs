using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Common part of the F1 lists: the list head with its icon buttons on top.
    /// </summary>
    public abstract class F1Liste : UserControl
    {
        protected F1Liste()
        {
            this.Kopf.Dock = DockStyle.Top;
            this.Kopf.Height = 24;
        }

        /// <summary>
        /// The head of the list; added to the controls by the derived list after its content.
        /// </summary>
        protected ListenKopf Kopf { get; } = new ListenKopf();

        public Func<string, string> ToolTipDelegate
        {
            get { return this.Kopf.ToolTipDelegate; }
            set { this.Kopf.ToolTipDelegate = value; }
        }

        public void ImageSetzen(int position, int image)
        {
            this.Kopf.ImageSetzen(position, image);
        }

        /// <summary>
        /// Takes the text keys from Tag into the head's tooltips.
        /// </summary>
        public void TagAuswerten()
        {
            this.Kopf.Tag = this.Tag;
            this.Kopf.TagAuswerten();
        }
    }
}
