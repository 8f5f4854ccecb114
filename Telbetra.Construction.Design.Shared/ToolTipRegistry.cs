using System.Windows.Forms;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Shared
{
    /// <summary>
    /// One tooltip component for all controls of the construction program; remembers each control's text.
    /// </summary>
    public sealed class ToolTipRegistry : SingletonBase<ToolTipRegistry>
    {
        private readonly ToolTip m_ToolTip = new ToolTip();

        private ToolTipRegistry()
        {
        }

        public void SetText(Control control, string text)
        {
            m_ToolTip.SetToolTip(control, text);
        }

        public string GetText(Control control)
        {
            return m_ToolTip.GetToolTip(control);
        }
    }
}
