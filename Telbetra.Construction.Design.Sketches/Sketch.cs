using System.Windows.Forms;

namespace Telbetra.Construction.Design.Sketches
{
    /// <summary>
    /// A CAD sketch as an entry of the sketch list.
    /// </summary>
    public class Sketch : ListViewItem
    {
    }
}
