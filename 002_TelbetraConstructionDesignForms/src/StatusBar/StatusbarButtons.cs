/*
 * Defines the event-argument classes for status bar updates: a button's enabled state, a screen
 * number, an image for a status bar entry, plain text, and a tooltip for an entry. Every string
 * value is rejected when null, while empty strings pass. The image and tooltip classes keep their
 * entry settable after construction; the image class also lets the image and its IsEmpty flag be
 * changed.
 */
using System;
using System.Text;

namespace Telbetra.Construction.Design.Forms.StatusBar
{
    /// <summary>
    /// Carries one enabled flag that can only be set through the constructor.
    /// </summary>
    public class StatusBarButtonEventArgs: System.EventArgs
    {
        private bool m_Enabled;

        public StatusBarButtonEventArgs(bool enabled)
        {
            Enabled = enabled;
        }
        public bool Enabled
        {
            get { return m_Enabled; }
            private set { m_Enabled = value; }
        }
        public override string ToString()
        {
            // Produces Enabled="True" or Enabled="False", with the quotes included.
            StringBuilder sb = new StringBuilder();
            sb.Append("Enabled=\"");
            sb.Append(Enabled.ToString());
            sb.Append("\"");
            return sb.ToString();
        }
    }
    /// <summary>
    /// The screen number can only be set through the constructor.
    /// </summary>
    public class UpdateStatusBarBildschirmNrEventArgs: System.EventArgs
    {
        private string m_BildschirmNr;

        public UpdateStatusBarBildschirmNrEventArgs(string bildschirmNr)
        {
            BildschirmNr = bildschirmNr;
        }

        public string BildschirmNr
        {
            get { return m_BildschirmNr; }
            // A null value throws ArgumentNullException, reported under the name "value", so a
            // null argument makes construction fail. An empty string is kept.
            private set { if (value == null)
                {
                    throw new ArgumentNullException( "value");
                } m_BildschirmNr = value; }
        }
        public override string ToString()
        {
            return m_BildschirmNr;
        }
    }
    /// <summary>
    /// All three properties are public and settable, so a handler can change them after the event
    /// is raised.
    /// </summary>
    public class UpdateStatusBarImageEventArgs : System.EventArgs
    {
        private Shared.Enums.Enu_Statuszeile m_EnuStatuszeile;
        private Shared.Enums.Enu_ImageNrProg m_EnuImageNrProg;
        /// <summary>
        /// The constructor never sets this, so it starts false until assigned.
        /// </summary>
        private bool m_IsEmpty;

        public UpdateStatusBarImageEventArgs(Shared.Enums.Enu_Statuszeile statusBarEntry, Shared.Enums.Enu_ImageNrProg imageNr)
        {
            m_EnuStatuszeile = statusBarEntry;
            m_EnuImageNrProg = imageNr;
        }
        public Shared.Enums.Enu_Statuszeile StatuszeileEntry
        {
            get { return m_EnuStatuszeile; }
            set { m_EnuStatuszeile = value; }
        }
        public Shared.Enums.Enu_ImageNrProg ImageNr
        {
            get { return m_EnuImageNrProg; }
            set { m_EnuImageNrProg = value; }
        }
        public bool IsEmpty
        {
            get { return m_IsEmpty; }
            set { m_IsEmpty=value; }
        }
        public override string ToString()
        {
            // Joins the enum member names of the entry and the image with "=".
            return(m_EnuStatuszeile.ToString()+"="+m_EnuImageNrProg.ToString());
        }
    }

    /// <summary>
    /// The status bar text can only be set through the constructor, and null is rejected.
    /// </summary>
    public class UpdateStatusBarTextEventArgs : System.EventArgs
    {
        private string m_Text;

        public UpdateStatusBarTextEventArgs(string text)
        {
            Text=text;
        }
        public string Text
        {
            get { return m_Text; }
            private set {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Text = value; }
        }
        public override string ToString()
        {
            // Returns the stored text unchanged, so an empty text gives an empty string.
            return (Text);
        }
    }

    /// <summary>
    /// Pairs a status bar entry with its tooltip. The entry stays settable, while the tooltip is
    /// fixed at construction.
    /// </summary>
    public class UpdateStatusBarTooltipEventArgs : System.EventArgs
    {
        private Shared.Enums.Enu_Statuszeile m_StatuszeileEntry;
        private string m_Tooltiptext;
        public UpdateStatusBarTooltipEventArgs(Shared.Enums.Enu_Statuszeile statuszeileEntry, string tooltipText)
        {
            m_StatuszeileEntry=statuszeileEntry;
            // Goes through the private setter, so a null tooltip throws ArgumentNullException and
            // construction fails.
            Tooltiptext=tooltipText;
        }
        public Shared.Enums.Enu_Statuszeile StatuszeileEntry
        {
            get { return m_StatuszeileEntry; }
            set { m_StatuszeileEntry = value; }
        }

        public string Tooltiptext
        {
            get { return m_Tooltiptext; }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Tooltiptext = value;
            }
        }
        public override string ToString()
        {
            return (Tooltiptext);
        }
    }

}
