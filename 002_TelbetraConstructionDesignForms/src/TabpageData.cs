using System;
using System.Linq;
using System.Windows.Forms;

using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Base tab page; derived pages override GetCanvas to supply their drawing surface, and the
    /// null default makes enter, style and dispose calls no-ops.
    /// </summary>
    public class TabPageData : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Parameterless constructor kept for derived classes; Index then stays 0.
        /// </summary>
        protected TabPageData()
        {
        }

        public TabPageData(int index)
        {
            this.Index = index;
        }

        /// <summary>
        /// Hides the Component Dispose; calls through a base-typed reference skip this method but
        /// still reach the override below.
        /// </summary>
        public void Dispose()
        {
            // this is done to remove deterministicly remove cross references
            Dispose(true);
            // Take yourself off the Finalization queue 
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }

        protected override void Dispose(bool disposing)
        {
            // Guard makes repeated Dispose calls harmless, so the canvas is disposed at most once.
            if (!this.IsDisposed)
            {
                base.Dispose(disposing);

                if (disposing)
                {
                    // Runs after base disposal, so GetCanvas overrides must not rely on child
                    // controls still being usable.
                    Canvas c = GetCanvas();
                    if (c != null)
                    {
                        c.Dispose();
                    }
                }
            }
        }


        /// <summary>
        /// True when more than half a second has passed since <paramref name="klickZeit"/>, the DateAndTime.Timer of
        /// the last accepted list-header click, or when midnight lies between (the timer starts again at 0).
        /// </summary>
        protected static bool KlickPauseVorbei(float klickZeit)
        {
            double jetzt = Microsoft.VisualBasic.DateAndTime.Timer;
            return jetzt - klickZeit > 0.5 || jetzt < klickZeit;
        }

        /// <summary>
        /// Set only by the constructor; it cannot change afterwards.
        /// </summary>
        public int Index { get; private set; }

        [System.Security.Permissions.UIPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Window = System.Security.Permissions.UIPermissionWindow.AllWindows)]
        protected override bool ProcessTabKey(bool forward)
        {
            return base.ProcessTabKey(forward);
        }

        public virtual void Initialize()
        {
        }

        public virtual Canvas GetCanvas()
        {
            return null;
        }

        public virtual SplitContainer GetSplitter()
        {
            return null;
        }

        /// <summary>
        /// Hides Control.OnEnter(EventArgs) by signature only; it is not raised by focus events and
        /// must be called explicitly.
        /// </summary>
        public virtual void OnEnter()
        {
            Canvas c = GetCanvas();
            if (c != null)
            {
                c.OnEnter();
            }
        }

        /// <summary>
        /// Does nothing when the page has no canvas.
        /// </summary>
        public virtual void AddK3TecStyles()
        {
            Canvas c = GetCanvas();
            if (c != null)
            {
                DesignPanel.CanvasTakeTextstyles(c);
            }
        }

    }
}
