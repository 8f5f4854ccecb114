/*
 * An endless progress ring: a WinForms timer moves a position index around twelve segments, and
 * each tick repaints the control. The paint pass draws every segment as a short rounded line from
 * an inner to an outer radius. Each segment's opacity depends on how many steps it trails the
 * current position. The timer runs only while the control is visible and is disposed with the
 * control.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Telbetra.Framework.UI
{
    /// <summary>
    /// An endless progress indicator: a ring of segments, one of them highlighted, turning while the control is
    /// visible.
    /// </summary>
    public class RingProgressControl : Control
    {
        private const int SegmentCount = 12;
        private readonly Timer m_Timer;
        private int m_Position;
        private Color m_SegmentColor = Color.SteelBlue;

        /// <summary>
        /// A turning ring.
        /// </summary>
        public RingProgressControl()
        {
            // Double buffering with all painting done in OnPaint keeps the repaint on every tick
            // from flickering.
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
            // With 80 ms per step and 12 segments, one full turn takes 960 ms.
            m_Timer = new Timer { Interval = 80 };
            m_Timer.Tick += delegate
            {
                // The modulo wraps the position from 11 back to 0, so it stays in 0..11.
                m_Position = (m_Position + 1) % SegmentCount;
                Invalidate();
            };
        }

        /// <summary>The colour of the highlighted segment; the others fade from it.</summary>
        public Color SegmentColor
        {
            get { return m_SegmentColor; }
            set
            {
                m_SegmentColor = value;
                Invalidate();
            }
        }

        /// <inheritdoc/>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // A hidden control neither ticks nor repaints; showing it again resumes from the last
            // position.
            m_Timer.Enabled = Visible;
        }

        /// <inheritdoc/>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            // The ring fits the smaller side. For a 40x60 client: size 40, outer 19, inner 10.45,
            // width max(2, 4.18) = 4.18.
            float size = Math.Min(ClientSize.Width, ClientSize.Height);
            float outer = size / 2f - 1f;
            float inner = outer * 0.55f;
            float width = Math.Max(2f, outer * 0.22f);
            var center = new PointF(ClientSize.Width / 2f, ClientSize.Height / 2f);
            for (int i = 0; i < SegmentCount; i++)
            {
                // Adding SegmentCount keeps the left side non-negative before the modulo. For
                // position 3, segment 3 has age 0 and segment 4 has age (3-4+12)%12 = 11.
                int age = (m_Position - i + SegmentCount) % SegmentCount;
                // Integer arithmetic: age 0 gives 255, and age 11 gives 255 - 2200/12 = 255 - 183
                // = 72, so no segment fully vanishes.
                int alpha = 255 - age * 200 / SegmentCount;
                // Segments lie 30 degrees apart. Because screen y grows downward, rising angles
                // run clockwise.
                double angle = 2 * Math.PI * i / SegmentCount;
                var from = new PointF(center.X + (float)(Math.Cos(angle) * inner), center.Y + (float)(Math.Sin(angle) * inner));
                // The end point is pulled in by half the pen width, so the round cap ends at the
                // outer radius.
                var to = new PointF(center.X + (float)(Math.Cos(angle) * (outer - width / 2)), center.Y + (float)(Math.Sin(angle) * (outer - width / 2)));
                using (var pen = new Pen(Color.FromArgb(alpha, m_SegmentColor), width) { StartCap = LineCap.Round, EndCap = LineCap.Round })
                {
                    e.Graphics.DrawLine(pen, from, to);
                }
            }
        }

        /// <inheritdoc/>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The timer is released only on explicit disposal, not during finalization.
                m_Timer.Dispose();
            }

            base.Dispose(disposing);
        }
    }
}
