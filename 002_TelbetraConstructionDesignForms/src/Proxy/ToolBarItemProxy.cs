/*
 * Base toolbar item that keeps its own plain Text and a Tag, and passes the base element the text
 * with the tag appended. Both setters reject null.
 */
using System;
using Telbetra.Construction.Design.Forms.Command;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public abstract class ToolBarItemProxy : CmdUiElement
    {

        #region Properties

        public override string Text
        {
            get { return m_Text; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Text = value;
                // Example: Text "Zoom" with Tag "_x" gives the base "Zoom_x". The tag is read only
                // here, so Tag must be set before Text for it to reach the base text.
                string txt = m_Text + m_Tag;
                base.Text = txt;
            }
        }

        public string Tag
        {
            get { return m_Tag; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Tag = value;
            }
        }

        #endregion


        #region Fields
        string m_Text = string.Empty;
        /// <summary>
        /// Starts empty, so without a tag the base text equals Text.
        /// </summary>
        string m_Tag = string.Empty;
        #endregion

        protected ToolBarItemProxy() { }

    }

}
