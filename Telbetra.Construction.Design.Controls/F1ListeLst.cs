using System;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// F1 pick list: a list head with icon buttons over a list of entries. Key and mouse events of the list are
    /// raised as events of this control.
    /// </summary>
    public class F1ListeLst : F1Liste
    {
        private readonly System.Windows.Forms.ListView m_Liste = new System.Windows.Forms.ListView();

        public F1ListeLst()
        {
            m_Liste.Dock = DockStyle.Fill;
            m_Liste.View = View.Details;
            m_Liste.FullRowSelect = true;
            m_Liste.HideSelection = false;
            m_Liste.KeyDown += (sender, e) => this.OnKeyDown(e);
            m_Liste.KeyUp += (sender, e) => this.OnKeyUp(e);
            m_Liste.Click += (sender, e) => this.OnClick(e);
            m_Liste.DoubleClick += (sender, e) => this.OnDoubleClick(e);
            m_Liste.MouseDown += (sender, e) => this.OnMouseDown(e);
            m_Liste.MouseMove += (sender, e) => this.OnMouseMove(e);
            m_Liste.MouseUp += (sender, e) => this.OnMouseUp(e);
            this.Controls.Add(m_Liste);
            this.Controls.Add(this.Kopf);
        }

        /// <summary>
        /// Pictures of the entries.
        /// </summary>
        public ImageList Imageliste
        {
            get { return m_Liste.SmallImageList; }
            set { m_Liste.SmallImageList = value; }
        }

        /// <summary>
        /// Images of the head's buttons.
        /// </summary>
        public ImageList ImagelisteSpalten
        {
            get { return this.Kopf.Imageliste; }
            set { this.Kopf.Imageliste = value; }
        }

    }
}
