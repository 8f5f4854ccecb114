using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Telbetra.Telbetra3d.Base;
using Telbetra.Telbetra3d.Interface;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Drawing surface of a tab page: a drawing area above a short-help bar. The WinForms kinds of
    /// <see cref="EnuDrawingAreaType"/> draw on a <see cref="PictureBox"/> (<see cref="DrawingArea"/>); the K3Tec
    /// kinds stand for a canvas of the 3D/CAD engine, which is not part of the program: they show an empty
    /// <see cref="K3TecDrawingArea"/> and have no DrawingArea. The drawing data (a blob of the engine) and the
    /// text styles are kept per canvas.
    /// </summary>
    public class Canvas : UserControl
    {
        /// <summary>
        /// Kind of drawing area. Each tab names its 3D-engine kind and its WinForms kind under its own names.
        /// </summary>
        public enum EnuDrawingAreaType
        {
            // WinForms drawing areas
            GDI,
            Standard,
            PictureBox,
            NONE,
            Proportional,
            HsdDrawingArea,
            Windows,
            VbDrawingArea,
            canvasGenerateAndUse,
            // 3D/CAD engine canvases
            Telbetra3d,
            K3Tec,
            CanvasK3Tec,
            Viewer3d,
            DRAWING,
            K3TecDrawingArea,
            canvasK3Tec,
            CleanContainer,
            K3TecGeneric,
            AreaSketch
        }

        public enum EnuCadGridSnapSettings
        {
            HideGridWhenSnapping,
            CannotSnap
        }

        public enum EnuCadComponent
        {
            Top,
            Left,
            Bottom,
            EnuCadComponentToolbarTop,
            EnuCadComponentToolbarLeft,
            EnuCadComponentFixmasstable
        }

        private static readonly List<WeakReference> s_Instances = new List<WeakReference>();

        private readonly bool m_IsK3Tec;
        private readonly PictureBox m_DrawingArea;
        private readonly K3TecDrawingArea m_DrawingAreaK3Tec;
        private readonly HelpBox m_HelpBar = new HelpBox();
        private readonly Dictionary<string, Tuple<string, double, bool>> m_TextStyles = new Dictionary<string, Tuple<string, double, bool>>();
        private bool m_ShowHelp = true;
        private int m_HelpGap;
        private bool m_DoInvalidate = true;
        private int m_DrawWidth = 1;
        private uint m_ChangeFlags;
        private byte[] m_DrawingData;
        private byte[] m_PositionSketchCfg;

        public Canvas(EnuDrawingAreaType type, bool withScroller, bool sketchAreaComponents)
        {
            m_IsK3Tec = type >= EnuDrawingAreaType.Telbetra3d;
            if (m_IsK3Tec)
            {
                m_DrawingAreaK3Tec = new K3TecDrawingArea();
                m_DrawingAreaK3Tec.Dock = DockStyle.Fill;
                this.Controls.Add(m_DrawingAreaK3Tec);
            }
            else
            {
                m_DrawingArea = new PictureBox();
                this.Controls.Add(m_DrawingArea);
            }
            this.Controls.Add(m_HelpBar);
            m_HelpBar.BringToFront();
            lock (s_Instances)
            {
                s_Instances.RemoveAll(w => !w.IsAlive);
                s_Instances.Add(new WeakReference(this));
            }
        }

        public Canvas(EnuDrawingAreaType type, bool hScrollBarEnabled, bool vScrollBarEnabled, int _ = 0)
            : this(type, hScrollBarEnabled || vScrollBarEnabled, true)
        {
        }

        /// <summary>
        /// The WinForms drawing area; null for a 3D-engine canvas.
        /// </summary>
        public PictureBox DrawingArea
        {
            get { return m_DrawingArea; }
        }

        /// <summary>
        /// The area of the 3D-engine canvas; null for a WinForms canvas.
        /// </summary>
        public K3TecDrawingArea DrawingAreaK3Tec
        {
            get { return m_DrawingAreaK3Tec; }
        }

        public HelpBox HelpBar
        {
            get { return m_HelpBar; }
        }

        /// <summary>
        /// Shows or hides the short-help bar; the drawing area takes the room of a hidden bar.
        /// </summary>
        public bool ShowHelp
        {
            get { return m_ShowHelp; }
            set
            {
                if (m_ShowHelp != value && m_DrawingArea != null)
                {
                    if (value)
                    {
                        m_DrawingArea.Height = m_HelpBar.Top - m_HelpGap - m_DrawingArea.Top;
                    }
                    else
                    {
                        m_HelpGap = m_HelpBar.Top - m_DrawingArea.Bottom;
                        m_DrawingArea.Height = m_HelpBar.Bottom - m_DrawingArea.Top;
                    }
                }
                m_ShowHelp = value;
                m_HelpBar.Visible = value;
            }
        }

        /// <summary>
        /// Scale of the dash patterns in the 3D-engine canvas.
        /// </summary>
        public double DashStyleScale { get; set; }

        public int DrawWidth
        {
            get { return m_DrawingArea != null ? m_DrawingArea.DrawWidth : m_DrawWidth; }
        }

        public bool IsK3Tec()
        {
            return m_IsK3Tec;
        }

        public void SetDrawWidth(int width)
        {
            m_DrawWidth = width;
            if (m_DrawingArea != null)
            {
                m_DrawingArea.DrawWidth = width;
            }
        }

        public void SetCursor(Cursor cursor)
        {
            DrawingControl().Cursor = cursor;
        }

        public void SetFocus()
        {
            DrawingControl().Focus();
        }

        /// <summary>
        /// Called when the tab is entered.
        /// </summary>
        public void OnEnter()
        {
        }

        public bool IsReadyToDraw()
        {
            return this.IsHandleCreated && !this.IsDisposed;
        }

        public void InvalidateDrawingArea(bool invalidateChildren)
        {
            if (m_DoInvalidate)
            {
                DrawingControl().Invalidate(invalidateChildren);
            }
        }

        public bool IsDoInvalidate()
        {
            return m_DoInvalidate;
        }

        public void SetDoInvalidate(bool doInvalidate)
        {
            m_DoInvalidate = doInvalidate;
        }

        /// <summary>
        /// Erases the drawing; with <paramref name="resetChanges"/> it also forgets the user's changes.
        /// </summary>
        public void ClearDrawingArea(bool resetChanges)
        {
            if (m_DrawingArea != null)
            {
                m_DrawingArea.Clear();
            }
            m_DrawingData = null;
            if (resetChanges)
            {
                m_ChangeFlags = 0;
            }
            DrawingControl().Invalidate();
        }

        public void SetCADElementListChanged(bool changed)
        {
            SetChangeFlag(1u, changed);
        }

        public void SetDrawingStylesChangedByUser(bool changed)
        {
            SetChangeFlag(2u, changed);
        }

        public bool IsDrawingChangedByUser()
        {
            return m_ChangeFlags != 0;
        }

        /// <summary>
        /// The drawing data when the user changed the drawing (the change flags in <paramref name="changeFlags"/>), else null.
        /// </summary>
        public byte[] GetDrawingIfChangedByUser(ref uint changeFlags)
        {
            changeFlags = m_ChangeFlags;
            return m_ChangeFlags != 0 ? (m_DrawingData ?? new byte[0]) : null;
        }

        /// <summary>
        /// Takes stored drawing data; it counts as unchanged.
        /// </summary>
        public void SetDrawingData(byte[] data)
        {
            m_DrawingData = data;
            m_ChangeFlags = 0;
        }

        public byte[] GetPositionSketchCfgBinary()
        {
            return m_PositionSketchCfg;
        }

        public void SetPositionSketchCfgBinary(byte[] data)
        {
            m_PositionSketchCfg = data;
        }

        /// <summary>
        /// Adds or replaces a text style.
        /// </summary>
        public void AddTextStyle(string name, string font, double height, bool heightFixed)
        {
            m_TextStyles[name ?? string.Empty] = Tuple.Create(font, height, heightFixed);
        }

        /// <summary>
        /// Reads a text style; an unknown name leaves the values as they are.
        /// </summary>
        public void GetTextStyleData(string name, ref string font, ref double height, ref bool heightFixed)
        {
            Tuple<string, double, bool> style;
            if (m_TextStyles.TryGetValue(name ?? string.Empty, out style))
            {
                font = style.Item1;
                height = style.Item2;
                heightFixed = style.Item3;
            }
        }

        /// <summary>
        /// A length in screen pixels as a length in drawing units (the canvas draws 1:1).
        /// </summary>
        public double GetLaenge_echtkoord(int pixels)
        {
            return pixels;
        }

        /// <summary>
        /// The user's own drawing elements for the position sketch; the WinForms canvas has none.
        /// </summary>
        public List<ZElement> GetAdditionalElementsForSketch()
        {
            return new List<ZElement>();
        }

        /// <summary>
        /// The user's own drawing elements in stored drawing data of the overview, for the position sketch.
        /// </summary>
        public static List<ZElement> GetAdditionalElementsForSketch(byte[] drawingData, byte[] positionSketchCfg)
        {
            return new List<ZElement>();
        }

        /// <summary>
        /// Sets the background colour of every drawing area.
        /// </summary>
        public static void SetColorDrawingBackground(Color color)
        {
            lock (s_Instances)
            {
                foreach (WeakReference w in s_Instances)
                {
                    Canvas canvas = w.Target as Canvas;
                    if (canvas != null && !canvas.IsDisposed)
                    {
                        canvas.DrawingControl().BackColor = color;
                    }
                }
            }
        }

        /// <summary>
        /// Steps over the canvas with the Tab key: when the focus is inside a canvas of the container, the next
        /// control after the canvas is selected. Returns whether the focus was moved.
        /// </summary>
        public static bool ProcessTabKeyStepOverCanvas(bool forward, ContainerControl container)
        {
            for (Control control = container.ActiveControl; control != null && control != container; control = control.Parent)
            {
                if (control is Canvas)
                {
                    return container.SelectNextControl(control, forward, true, true, true);
                }
            }
            return false;
        }

        // Settings and commands of the 3D/CAD engine; the WinForms canvas has no engine behind it.

        public void SetK3TecMouseEventInterface(IK3TecMouseEvents events)
        {
        }

        public void SetK3TecViewEventInterface(IK3TecViewEvents events)
        {
        }

        public void SetK3TecKeyEventInterface(IK3TecKeyEvents events)
        {
        }

        public void SetViewMaxExtents(double left, double right, double bottom, double top)
        {
        }

        public void SetCADComponentVisibility(EnuCadComponent component, bool visible)
        {
        }

        public void SetOutputUnitInch(bool inch, bool withFoot)
        {
        }

        public void SetScrollbars(bool show)
        {
        }

        public void SetAutoZoomAll(bool autoZoom)
        {
        }

        public void CalcScreenWorldFactor()
        {
        }

        public void ReflectUserElements()
        {
        }

        public bool Has3dConstruction()
        {
            return false;
        }

        public bool ShowSketchSettingsDialog()
        {
            return false;
        }

        public bool ShowTextstylesDialog()
        {
            return false;
        }

        public static void CancelActiveCadCommand()
        {
        }

        public static void SetDimensionStylename(string name)
        {
        }

        private Control DrawingControl()
        {
            return m_DrawingArea != null ? (Control)m_DrawingArea : m_DrawingAreaK3Tec;
        }

        private void SetChangeFlag(uint flag, bool set)
        {
            m_ChangeFlags = set ? m_ChangeFlags | flag : m_ChangeFlags & ~flag;
        }
    }

    /// <summary>
    /// The area of a 3D-engine canvas; without the engine it stays empty.
    /// </summary>
    public class K3TecDrawingArea : Control
    {
        /// <summary>
        /// Redraws the drawing.
        /// </summary>
        public void InvalidateZeichnung()
        {
            this.Invalidate();
        }
    }
}
