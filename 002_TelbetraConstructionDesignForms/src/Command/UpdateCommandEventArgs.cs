/*
 * Event payload carrying the CmdUiElement whose state changed. The element is held by reference,
 * so readers see its current values rather than a copy. ToString returns an empty string when the
 * element is null.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Command
{
    public class UpdateCommandEventArgs : EventArgs
    {
        private CmdUiElement m_CmdUiElement;

        public UpdateCommandEventArgs (CmdUiElement elem)
        {
            m_CmdUiElement = elem;
        }

        public CmdUiElement UiElementData
        { 
            get
            {
                return m_CmdUiElement;
            }
        }

        public override string ToString()
        {
            if (m_CmdUiElement != null)
            {
                return m_CmdUiElement.ToString();
            }
            return string.Empty;
        }
    }
}
