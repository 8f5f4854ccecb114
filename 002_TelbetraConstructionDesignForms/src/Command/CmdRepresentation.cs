/*
 * Holds a command's display state (text, tooltip, image type and index), with one dirty flag per
 * item so a consumer can learn what changed since the last reset. Setters raise the flags and
 * SetUnChanged clears all three. Reading Text also clears its own flag, while the tooltip and
 * image flags clear only through SetUnChanged.
 */
using System;
using System.Linq;
using System.Text;
using System.Globalization;

namespace Telbetra.Construction.Design.Forms.Command
{
    public class CmdRepresentation
    {
        public CmdRepresentation()
        {
        }

        /// <summary>
        /// CmdUiElement.Update calls this after copying in values, so freshly loaded values are not
        /// reported as changes; the values themselves stay as they are.
        /// </summary>
        public void SetUnChanged()
        {
            m_TextChanged = false;
            m_ToolTipTextChanged = false;
            m_ImageIndexChanged = false;
        }

        private bool m_TextChanged = false;
        private string m_Text = string.Empty;

        public bool TextChanged()
        {
            return m_TextChanged;
        }

        public string Text
	    {
            get
	        { 
                // Reading the text resets its flag, so TextChanged() must be checked before the
                // read. For example, after Text = "A", TextChanged() is true, but once Text has
                // been read it is false.
                m_TextChanged = false;
                return m_Text;
	        }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                // Assigning an equal string leaves the flag untouched, so re-setting an unchanged
                // value does not mark the text dirty.
                if (m_Text != value)
                {
                    m_Text = value;
                    m_TextChanged = true;
                }
            }
	    }

        bool m_ToolTipTextChanged = false;
        string m_ToolTipText = string.Empty;

        public bool ToolTipTextChanged()
        {
            return m_ToolTipTextChanged;
        }

        public string ToolTipText
        {
            // Unlike the Text getter, this read leaves the tooltip's changed flag set.
            get
            { 
                return m_ToolTipText;
            }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                if (m_ToolTipText != value)
                {
                    m_ToolTipText = value;
                    m_ToolTipTextChanged = true;
                }
            }
        }

	    bool m_ImageIndexChanged = false;
        Enu_CmdImageType m_ImageType = Enu_CmdImageType.None;
        int m_ImageIndex = 0;

        public bool ImageChanged()
        {
            return m_ImageIndexChanged;
        }

        /// <summary>
        /// Unlike the text setters, there is no comparison with the stored values, so every call
        /// marks the image as changed, even with identical arguments.
        /// </summary>
        public void SetImageIndex(Enu_CmdImageType enuImageType, int imageIdx)
        {
            m_ImageType = enuImageType;
            m_ImageIndex = imageIdx;
            m_ImageIndexChanged = true;
        }

        public int GetImageIndex()
        {
            return m_ImageIndex;
        }
        
        /// <summary>
        /// Hands out the stored type and index only while the image flag is set; otherwise it
        /// returns false with None and 0. It does not clear the flag.
        /// </summary>
        public bool GetChangedImageIndex(out Enu_CmdImageType enuImageType_out, out int imageIndex_out)
        {
            if (m_ImageIndexChanged)
            {
                enuImageType_out = m_ImageType;
                imageIndex_out = m_ImageIndex;
                return true;
            }

            enuImageType_out = Enu_CmdImageType.None;
            imageIndex_out = 0;
            return false;
        }

        public override string ToString()
        {
            System.Text.StringBuilder stb = new System.Text.StringBuilder();

            if (!string.IsNullOrEmpty(m_Text))
            {
                stb.Append("Name=");
                stb.Append(m_Text);
                stb.Append(";");
            }

            if (!string.IsNullOrEmpty(m_ToolTipText))
            {
                stb.Append("Tooltip=");
                stb.Append(m_ToolTipText);
                stb.Append(";");
            }

            // An index of 0 counts as no image and is left out of the string. A non-zero index is
            // asserted, in debug builds only, to be of type New.
            if (m_ImageIndex != 0)
            {
                stb.Append("ImageIdx=");
                System.Diagnostics.Debug.Assert(m_ImageType == Enu_CmdImageType.New, "Fehler, Aufruf verwendet old image Imdex");
                stb.Append(m_ImageIndex.ToString(CultureInfo.InvariantCulture));
            }

            return stb.ToString();
        }
    }
}
