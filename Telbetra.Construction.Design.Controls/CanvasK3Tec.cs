using System;
using System.Drawing;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Canvas of the 3D/CAD engine for the CAD and 3D tabs; the engine is not part of the program, the area stays empty.
    /// </summary>
    public class CanvasK3Tec : Canvas
    {
        private static Color s_DrawingBackgroundColor = Color.White;

        public CanvasK3Tec(EnuDrawingAreaType type, bool withScroller)
            : base(type, withScroller, false)
        {
        }

        public static Color GetDrawingBackgroundColor()
        {
            return s_DrawingBackgroundColor;
        }

        public static void SetDrawingBackgroundColor(Color color)
        {
            s_DrawingBackgroundColor = color;
            SetColorDrawingBackground(color);
        }

        public static void SetMainWindowHandle(IntPtr handle)
        {
        }

        public static void SetProjectDir(string path)
        {
        }

        public void SetUseCursorForK3Tec(bool use)
        {
        }

        public void SetCADGridSnapSettings(EnuCadGridSnapSettings settings)
        {
        }

        public void Use3dConstructionWindow()
        {
        }
    }
}
