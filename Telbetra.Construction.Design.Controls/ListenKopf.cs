using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Controls
{
    /// <summary>
    /// Head of a list: a title and a row of icon buttons. <see cref="AufbauToolbar"/> gives the layout as
    /// "buttons/separators/separator positions" (e.g. "5/1/5": four buttons, a separator, one button; positions
    /// count buttons and separators from 1). <see cref="Tag"/> holds the buttons' text keys separated by "/";
    /// <see cref="TagAuswerten"/> turns them into tooltips. A click on button n sets Tag to "n" (its position)
    /// and raises Click.
    /// </summary>
    public class ListenKopf : UserControl
    {
        private readonly Label m_Titel = new Label();
        private readonly ToolStrip m_ToolStrip = new ToolStrip();
        private readonly Dictionary<int, int> m_Images = new Dictionary<int, int>();
        private string m_AufbauToolbar = string.Empty;

        public ListenKopf()
        {
            m_ToolStrip.Dock = DockStyle.Right;
            m_ToolStrip.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
            m_ToolStrip.GripStyle = ToolStripGripStyle.Hidden;
            m_ToolStrip.AutoSize = true;
            m_ToolStrip.ShowItemToolTips = true;
            m_Titel.Dock = DockStyle.Fill;
            m_Titel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Controls.Add(m_Titel);
            this.Controls.Add(m_ToolStrip);
        }

        /// <summary>
        /// Text left of the buttons.
        /// </summary>
        public string Titel
        {
            get { return m_Titel.Text; }
            set { m_Titel.Text = value; }
        }

        /// <summary>
        /// Layout of the buttons, "buttons/separators/positions of the separators".
        /// </summary>
        public string AufbauToolbar
        {
            get { return m_AufbauToolbar; }
            set
            {
                m_AufbauToolbar = value ?? string.Empty;
                BuildButtons();
            }
        }

        /// <summary>
        /// The images of the buttons.
        /// </summary>
        public ImageList Imageliste
        {
            get { return m_ToolStrip.ImageList; }
            set
            {
                m_ToolStrip.ImageList = value;
                foreach (KeyValuePair<int, int> pair in m_Images)
                {
                    SetButtonImage(pair.Key, pair.Value);
                }
            }
        }

        /// <summary>
        /// Gives a tooltip text for a text key.
        /// </summary>
        public Func<string, string> ToolTipDelegate { get; set; }

        /// <summary>
        /// Shows image <paramref name="image"/> of <see cref="Imageliste"/> on the button at position <paramref name="position"/>.
        /// </summary>
        public void ImageSetzen(int position, int image)
        {
            m_Images[position] = image;
            SetButtonImage(position, image);
        }

        /// <summary>
        /// Reads the text keys from Tag and sets the buttons' tooltips through <see cref="ToolTipDelegate"/>.
        /// </summary>
        public void TagAuswerten()
        {
            string tag = this.Tag as string;
            if (string.IsNullOrEmpty(tag) || this.ToolTipDelegate == null)
            {
                return;
            }
            string[] keys = tag.Split('/');
            int key = 0;
            foreach (ToolStripItem item in m_ToolStrip.Items)
            {
                if (item is ToolStripButton && key < keys.Length)
                {
                    item.ToolTipText = this.ToolTipDelegate(keys[key]);
                    key++;
                }
            }
        }

        private void BuildButtons()
        {
            m_ToolStrip.Items.Clear();
            string[] parts = m_AufbauToolbar.Split('/');
            int buttons;
            if (parts.Length == 0 || !int.TryParse(parts[0], out buttons))
            {
                return;
            }
            List<int> separators = new List<int>();
            if (parts.Length > 2)
            {
                foreach (string position in parts[2].Split(','))
                {
                    int value;
                    if (int.TryParse(position, out value))
                    {
                        separators.Add(value);
                    }
                }
            }
            int count = buttons + separators.Count;
            for (int position = 1; position <= count; position++)
            {
                if (separators.Contains(position))
                {
                    m_ToolStrip.Items.Add(new ToolStripSeparator());
                }
                else
                {
                    ToolStripButton button = new ToolStripButton();
                    button.DisplayStyle = ToolStripItemDisplayStyle.Image;
                    button.Tag = position.ToString();
                    button.Click += Button_Click;
                    m_ToolStrip.Items.Add(button);
                }
            }
            foreach (KeyValuePair<int, int> pair in m_Images)
            {
                SetButtonImage(pair.Key, pair.Value);
            }
        }

        private void SetButtonImage(int position, int image)
        {
            if (position >= 1 && position <= m_ToolStrip.Items.Count)
            {
                m_ToolStrip.Items[position - 1].ImageIndex = image;
            }
        }

        private void Button_Click(object sender, EventArgs e)
        {
            this.Tag = ((ToolStripItem)sender).Tag;
            this.OnClick(e);
        }
    }
}
