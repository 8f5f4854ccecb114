using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Sketches.Forms
{
    /// <summary>
    /// How the sketch list shows its entries.
    /// </summary>
    public enum SketchView
    {
        List,
        Details,
        LargeIcon
    }

    /// <summary>
    /// The list of CAD sketches to pick from: Return or a double click accepts the selection, Escape cancels.
    /// </summary>
    public class SketchListView : ListView
    {
        /// <summary>
        /// Raised when the user takes the selected sketch.
        /// </summary>
        public event EventHandler Accept;

        /// <summary>
        /// Raised when the user leaves the list without a choice.
        /// </summary>
        public event EventHandler Cancel;

        public SketchListView()
        {
            this.MultiSelect = false;
            this.FullRowSelect = true;
        }

        public new SketchView View
        {
            get
            {
                switch (base.View)
                {
                    case System.Windows.Forms.View.Details: return SketchView.Details;
                    case System.Windows.Forms.View.LargeIcon: return SketchView.LargeIcon;
                    default: return SketchView.List;
                }
            }
            set
            {
                switch (value)
                {
                    case SketchView.Details: base.View = System.Windows.Forms.View.Details; break;
                    case SketchView.LargeIcon: base.View = System.Windows.Forms.View.LargeIcon; break;
                    default: base.View = System.Windows.Forms.View.List; break;
                }
            }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Return && this.SelectedItems.Count > 0)
            {
                Accept?.Invoke(this, EventArgs.Empty);
                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Escape)
            {
                Cancel?.Invoke(this, EventArgs.Empty);
                e.Handled = true;
            }
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (this.SelectedItems.Count > 0)
            {
                Accept?.Invoke(this, EventArgs.Empty);
            }
        }
    }
}
