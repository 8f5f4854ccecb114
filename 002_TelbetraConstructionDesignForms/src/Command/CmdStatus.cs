namespace Telbetra.Construction.Design.Forms.Command
{
    /// <summary>
    /// Unlike CmdRepresentation, each setter marks a change even for an equal value, and each
    /// getter clears its flag. Defaults are disabled, visible and unchecked.
    /// </summary>
    public class CmdStatus
    {
        public CmdStatus()
        {
        }

        public void SetUnChanged()
        {
            m_EnabledChanged = false;
            m_VisibleChanged = false;
            m_CheckedChanged = false;
        }

        private bool m_EnabledChanged = false;
        private bool m_Enabled = false;

        public bool EnabledChanged()
        {
            return m_EnabledChanged;
        }

        public bool Enabled
        {
            // Reading Enabled after a set hides that change from EnabledChanged until the next
            // set.
            get
            {
                m_EnabledChanged = false;
                return m_Enabled;
            }
            set
            {
                m_Enabled = value;
                m_EnabledChanged = true;
            }
        }

        private bool m_VisibleChanged = false;
        private bool m_Visible = true;

        public bool VisibleChanged()
        {
            return m_VisibleChanged;
        }

        public bool Visible
        {
            get
            {
                m_VisibleChanged = false;
                return m_Visible;
            }
            set
            { 
                m_Visible = value;
                m_VisibleChanged = true;
            }
        }

        private bool m_CheckedChanged = false;
        private bool m_Checked = false;

        public bool CheckedChanged()
        {
            return m_CheckedChanged;
        }

        public bool Checked
        {
            get
            {
                m_CheckedChanged = false;
                return m_Checked;
            }
            set
            {
                m_Checked = value;
                m_CheckedChanged = true;
            }
        }
    }
}
