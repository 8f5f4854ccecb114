using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// F1 sketch list: a list head with icon buttons, an edit line and a scrolling area that holds the sketch
    /// picture. Scrolling the area raises Scroll of this control.
    /// </summary>
    public class F1ListeSkz : F1Liste
    {
        private readonly TextBox m_Edit = new TextBox();
        private readonly Panel m_Bereich = new Panel();

        public F1ListeSkz()
        {
            m_Edit.Dock = DockStyle.Top;
            m_Bereich.Dock = DockStyle.Fill;
            m_Bereich.AutoScroll = true;
            m_Bereich.Scroll += (sender, e) => this.OnScroll(e);
            this.Controls.Add(m_Bereich);
            this.Controls.Add(m_Edit);
            this.Controls.Add(this.Kopf);
        }

        public ImageList Imageliste
        {
            get { return this.Kopf.Imageliste; }
            set { this.Kopf.Imageliste = value; }
        }

        /// <summary>
        /// Puts a control into the scrolling area.
        /// </summary>
        public void Add(Control control)
        {
            m_Bereich.Controls.Add(control);
        }

        public void Remove(Control control)
        {
            m_Bereich.Controls.Remove(control);
        }

        /// <summary>
        /// Hides the edit line.
        /// </summary>
        public void HideEdit()
        {
            m_Edit.Visible = false;
        }

        /// <summary>
        /// Gives the focus to the content of the scrolling area.
        /// </summary>
        public void Fokus()
        {
            if (m_Bereich.Controls.Count > 0)
            {
                m_Bereich.Controls[0].Focus();
            }
            else
            {
                m_Bereich.Focus();
            }
        }
    }
}
