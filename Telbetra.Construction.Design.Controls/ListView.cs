namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// List of the construction program's panels.
    /// </summary>
    public class ListView : System.Windows.Forms.ListView
    {
    }
}
