using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Shared
{
    /// <summary>
    /// Delivers the image lists and bitmaps of the construction program by name. The artwork is not part of the
    /// program: the lists hold blank placeholders of the sizes and counts the screens use, the arrows are drawn.
    /// </summary>
    public sealed class ImageProvider : Singleton<ImageProvider>
    {
        /// <summary>
        /// Number of images per list (the highest index the screens use, plus one).
        /// </summary>
        private static readonly Dictionary<string, int> s_ImageCounts = new Dictionary<string, int>
        {
            { "imlProg", 109 },
            { "imlF1Bild", 19 },
            { "imlSprossenY", 4 },
            { "imlMassRolladen", 4 },
        };

        private readonly Dictionary<string, ImageList> m_ImageLists = new Dictionary<string, ImageList>();
        private readonly Dictionary<string, Bitmap> m_Bitmaps = new Dictionary<string, Bitmap>();

        private ImageProvider()
        {
        }

        /// <summary>
        /// The image list of the given name; the same list on every call.
        /// </summary>
        public ImageList GetImageList(string name)
        {
            ImageList list;
            if (!m_ImageLists.TryGetValue(name, out list))
            {
                list = new ImageList();
                list.ColorDepth = ColorDepth.Depth32Bit;
                list.ImageSize = new Size(16, 16);
                int count;
                s_ImageCounts.TryGetValue(name, out count);
                for (int i = 0; i < count; i++)
                {
                    Bitmap image = new Bitmap(16, 16);
                    using (Graphics g = Graphics.FromImage(image))
                    {
                        g.DrawRectangle(Pens.Gray, 2, 2, 11, 11);
                    }
                    list.Images.Add(image);
                }
                m_ImageLists[name] = list;
            }
            return list;
        }

        /// <summary>
        /// The images of the list of the given name as an array.
        /// </summary>
        public Image[] GetImages(string name)
        {
            ImageList list = GetImageList(name);
            Image[] images = new Image[list.Images.Count];
            for (int i = 0; i < images.Length; i++)
            {
                images[i] = list.Images[i];
            }
            return images;
        }

        /// <summary>
        /// The bitmap of the given name: "Up", "Down", "Left", "Right" are arrows, any other name a blank 32x32 image.
        /// </summary>
        public Bitmap GetBitmap(string name)
        {
            Bitmap bitmap;
            if (!m_Bitmaps.TryGetValue(name, out bitmap))
            {
                bitmap = new Bitmap(name == "Telbetra" ? 32 : 16, name == "Telbetra" ? 32 : 16);
                Point[] arrow = null;
                switch (name)
                {
                    case "Up": arrow = new[] { new Point(8, 3), new Point(13, 11), new Point(3, 11) }; break;
                    case "Down": arrow = new[] { new Point(3, 5), new Point(13, 5), new Point(8, 13) }; break;
                    case "Left": arrow = new[] { new Point(3, 8), new Point(11, 3), new Point(11, 13) }; break;
                    case "Right": arrow = new[] { new Point(5, 3), new Point(13, 8), new Point(5, 13) }; break;
                }
                if (arrow != null)
                {
                    using (Graphics g = Graphics.FromImage(bitmap))
                    {
                        g.SmoothingMode = SmoothingMode.AntiAlias;
                        g.FillPolygon(Brushes.Black, arrow);
                    }
                }
                m_Bitmaps[name] = bitmap;
            }
            return bitmap;
        }
    }
}
