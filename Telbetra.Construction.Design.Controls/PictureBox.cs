using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Picture box in the manner of VB6: what is drawn with <see cref="Line"/>, <see cref="Rectangle"/>,
    /// <see cref="Print"/> and <see cref="PaintPicture"/> stays on a backing bitmap until <see cref="Clear"/>.
    /// Coordinates are world coordinates; with <see cref="TransformActive"/> they are scaled by
    /// <see cref="TransformScaleFactorFloat"/> around <see cref="TransformOriginX"/>/<see cref="TransformOriginY"/>
    /// and moved to <see cref="PointOfOrigin"/>.
    /// </summary>
    public class PictureBox : System.Windows.Forms.PictureBox, ISupportInitialize
    {
        private static readonly List<WeakReference> s_Instances = new List<WeakReference>();
        private static bool s_NoPaint;

        private Bitmap m_Backing;
        private Graphics m_PaintGraphics;
        private bool m_Selectable;

        public PictureBox()
        {
            this.DrawStyle = DashStyle.Solid;
            this.DrawWidth = 1;
            this.TransformScaleFactorFloat = 1f;
            lock (s_Instances)
            {
                s_Instances.RemoveAll(w => !w.IsAlive);
                s_Instances.Add(new WeakReference(this));
            }
        }

        /// <summary>
        /// Cursor shown while something is dragged from this picture.
        /// </summary>
        public Cursor DragIcon { get; set; }

        /// <summary>
        /// Line style of <see cref="Line"/> and <see cref="Rectangle"/>.
        /// </summary>
        public DashStyle DrawStyle { get; set; }

        /// <summary>
        /// Line width in pixels.
        /// </summary>
        public int DrawWidth { get; set; }

        /// <summary>
        /// Mouse cursor over the picture.
        /// </summary>
        public Cursor MouseIcon
        {
            get { return this.Cursor; }
            set { this.Cursor = value ?? Cursors.Default; }
        }

        /// <summary>
        /// Pixel position of the world origin.
        /// </summary>
        public Point PointOfOrigin { get; set; }

        /// <summary>
        /// Whether the picture takes the focus.
        /// </summary>
        public bool Selectable
        {
            get { return m_Selectable; }
            set
            {
                m_Selectable = value;
                this.SetStyle(ControlStyles.Selectable, value);
            }
        }

        public bool TransformActive { get; set; }

        public double TransformOriginX { get; set; }

        public double TransformOriginY { get; set; }

        public float TransformScaleFactorFloat { get; set; }

        public double TransformOffset { get; set; }

        public float ScaleLeft
        {
            get { return 0f; }
        }

        public float ScaleTop
        {
            get { return 0f; }
        }

        public float ScaleWidth
        {
            get { return this.ClientSize.Width; }
        }

        public float ScaleHeight
        {
            get { return this.ClientSize.Height; }
        }

        /// <summary>
        /// Stops (true) or resumes (false) the painting of every picture box, for many updates at once.
        /// </summary>
        public static void SetNoPaintAllInstances(bool noPaint)
        {
            s_NoPaint = noPaint;
            if (!noPaint)
            {
                lock (s_Instances)
                {
                    foreach (WeakReference w in s_Instances)
                    {
                        PictureBox box = w.Target as PictureBox;
                        if (box != null && !box.IsDisposed)
                        {
                            box.Invalidate();
                        }
                    }
                }
            }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>
        /// Makes the backing bitmap fit the picture again before a new drawing.
        /// </summary>
        public void ClipInit()
        {
            EnsureBacking();
        }

        /// <summary>
        /// Erases everything drawn.
        /// </summary>
        public void Clear()
        {
            Draw(g => g.Clear(this.BackColor));
        }

        public void Line(float x1, float y1, float x2, float y2, Color color)
        {
            Draw(g =>
            {
                using (Pen pen = CreatePen(color))
                {
                    g.DrawLine(pen, ToPixel(x1, y1), ToPixel(x2, y2));
                }
            });
        }

        /// <summary>
        /// Draws the box between the corners (x1, y1) and (x2, y2), filled when <paramref name="fill"/> is set.
        /// </summary>
        public void Rectangle(float x1, float y1, float x2, float y2, Color color, bool fill = false)
        {
            Draw(g =>
            {
                PointF a = ToPixel(x1, y1);
                PointF b = ToPixel(x2, y2);
                RectangleF r = RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y));
                if (fill)
                {
                    using (Brush brush = new SolidBrush(color))
                    {
                        g.FillRectangle(brush, r);
                    }
                }
                else
                {
                    using (Pen pen = CreatePen(color))
                    {
                        g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height);
                    }
                }
            });
        }

        /// <summary>
        /// Writes the text with its top left corner at (x, y).
        /// </summary>
        public void Print(string text, float x, float y)
        {
            Draw(g =>
            {
                using (Brush brush = new SolidBrush(this.ForeColor))
                {
                    g.DrawString(text, this.Font, brush, ToPixel(x, y));
                }
            });
        }

        /// <summary>
        /// Width of the text in world units.
        /// </summary>
        public float TextWidth(string text)
        {
            return GetLength_Inverse_Float(TextRenderer.MeasureText(text ?? string.Empty, this.Font).Width);
        }

        /// <summary>
        /// Draws the picture given as file bytes (JPEG, PNG, BMP …) stretched into the box.
        /// </summary>
        public void PaintPicture(short x, short y, short width, short height, byte[] data)
        {
            using (MemoryStream stream = new MemoryStream(data))
            using (Image image = Image.FromStream(stream))
            {
                Draw(g => g.DrawImage(image, x, y, width, height));
            }
        }

        /// <summary>
        /// A length in pixels as a length in world units.
        /// </summary>
        public int GetLength_Inverse(short pixels)
        {
            return (int)Math.Round(GetLength_Inverse_Float((float)pixels));
        }

        public float GetLength_Inverse_Float(short pixels)
        {
            return GetLength_Inverse_Float((float)pixels);
        }

        public float GetLength_Inverse_Float(float pixels)
        {
            if (this.TransformActive && this.TransformScaleFactorFloat != 0f)
            {
                return pixels / this.TransformScaleFactorFloat;
            }
            return pixels;
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            if (s_NoPaint)
            {
                return;
            }
            if (m_Backing != null)
            {
                pe.Graphics.DrawImageUnscaled(m_Backing, 0, 0);
            }
            m_PaintGraphics = pe.Graphics;
            try
            {
                base.OnPaint(pe);
            }
            finally
            {
                m_PaintGraphics = null;
            }
        }

        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            if (!s_NoPaint)
            {
                base.OnPaintBackground(pevent);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && m_Backing != null)
            {
                m_Backing.Dispose();
                m_Backing = null;
            }
            base.Dispose(disposing);
        }

        private PointF ToPixel(double x, double y)
        {
            if (this.TransformActive)
            {
                x = (x - this.TransformOriginX) * this.TransformScaleFactorFloat;
                y = (y - this.TransformOriginY) * this.TransformScaleFactorFloat;
            }
            return new PointF((float)(x + this.PointOfOrigin.X), (float)(y + this.PointOfOrigin.Y));
        }

        private Pen CreatePen(Color color)
        {
            Pen pen = new Pen(color, Math.Max(1, this.DrawWidth));
            pen.DashStyle = this.DrawStyle;
            return pen;
        }

        private void EnsureBacking()
        {
            Size size = new Size(Math.Max(1, this.ClientSize.Width), Math.Max(1, this.ClientSize.Height));
            if (m_Backing == null || m_Backing.Size != size)
            {
                Bitmap backing = new Bitmap(size.Width, size.Height);
                using (Graphics g = Graphics.FromImage(backing))
                {
                    g.Clear(this.BackColor);
                    if (m_Backing != null)
                    {
                        g.DrawImageUnscaled(m_Backing, 0, 0);
                        m_Backing.Dispose();
                    }
                }
                m_Backing = backing;
            }
        }

        /// <summary>
        /// Draws on the backing bitmap, and during a paint also on the screen (else the picture is invalidated).
        /// </summary>
        private void Draw(Action<Graphics> action)
        {
            EnsureBacking();
            using (Graphics g = Graphics.FromImage(m_Backing))
            {
                action(g);
            }
            if (m_PaintGraphics != null)
            {
                action(m_PaintGraphics);
            }
            else
            {
                this.Invalidate();
            }
        }
    }
}
