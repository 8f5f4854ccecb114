/*
 * Represents one command's UI state under an integer ID, built from a CmdStatus and a
 * CmdRepresentation that are each created on first use. Property setters store into these parts
 * and then pass this element to DesignPanel.Instance.DoUpdateCommand, so each change is pushed out
 * at once, but only when a panel exists and the ID is non-zero. The *Changed queries return false
 * while the matching part does not exist yet, and they do not create it. Update loads all values
 * in one step and clears the change flags without notifying the panel.
 */
using System;
using System.Linq;
using System.Text;
using Telbetra.Construction.Design.Shared.Enums;
using Telbetra.Construction.Design.Forms.MainPanel;
using System.Globalization;

namespace Telbetra.Construction.Design.Forms.Command
{
    public class CmdUiElement
    {
        /// <summary>
        /// An ID of 0, the default from the parameterless constructor, makes NotifyDesignPanel and
        /// UpdateFromUIFramework do nothing for this element.
        /// </summary>
        private int m_ID;

        public CmdUiElement()
        {
        }

        public CmdUiElement(int cmdID)
        {
            m_ID = cmdID;
        }

        public int ID
        {
            get
            {
                return m_ID;
            }
            set
            {
                m_ID = value;
            }
        }

        private int m_ID2;

        public int ID2
        {
            get
            {
                return m_ID2;
            }
            set
            {
                m_ID2 = value;
            }
        }

        public bool EnabledChanged()
        {
            // Does not create the status, so an element whose status was never touched reports no
            // change.
            if ((m_Status == null) || (!m_Status.EnabledChanged()))
                return false;
            return true;
        }

        public bool Enabled
        {
            get
            {
                // The getter creates the status if needed, and because CmdStatus clears the
                // enabled flag on read, EnabledChanged() is false right after this getter runs;
                // Visible and Checked behave the same way.
                AssumeStatus();
                return m_Status.Enabled;
            }
            set
            {
                AssumeStatus();
                // The value is stored before the panel is told, so DoUpdateCommand receives this
                // element with the new value already in place.
                m_Status.Enabled = value;
                NotifyDesignPanel();
            }
        }

        public bool VisibleChanged()
        {
            if ((m_Status == null) || (!m_Status.VisibleChanged()))
                return false;
            return true;
        }

        public bool Visible
        {
            get
            {
                AssumeStatus();
                return m_Status.Visible;
            }
            set
            {
                AssumeStatus();
                m_Status.Visible = value;
                NotifyDesignPanel();
            }
        }

        public bool CheckedChanged()
        {
            if ((m_Status == null) || (!m_Status.CheckedChanged()))
                return false;

            return true;
        }

        public virtual bool Checked
        {
            get
            {
                AssumeStatus();
                return m_Status.Checked;
            }
            set
            {
                AssumeStatus();
                m_Status.Checked = value;
                NotifyDesignPanel();
            }
        }

        public bool TextChanged()
        {
            if ((m_Representation == null) 
                || (!m_Representation.TextChanged())
                )
            {
                return false;
            }
            return true;
        }

        public virtual string Text
        {
            get
            {
                AssumeRepresentation();
                return m_Representation.Text;
            }
            set
            {
                AssumeRepresentation();
                m_Representation.Text = value;
                NotifyDesignPanel();
            }
        }

        public bool ToolTipTextChanged()
        {
            if ((m_Representation == null)
                || (!m_Representation.ToolTipTextChanged())
                )
            {
                return false;
            }
            return true;
        }

        public virtual string ToolTipText
        {
            get
            {
                AssumeRepresentation();
                // Before the stored tooltip is returned, the main panel actions interface is asked
                // to update this element; GetToolTipText skips that step.
                UpdateFromUIFramework();
                return m_Representation.ToolTipText;
            }
            set
            {
                AssumeRepresentation();
                //HACK: Ohne diesen Trick bleibt die GUI stehen
                //da das gleichlautend sein muss, wie der Wert,
                //der in CWndCom steht
                int i = value.IndexOf("[");
                // Everything from the first '[' onward is cut off, so "Find [Ctrl+F]" is stored as
                // "Find " with its trailing space. A '[' at position 0 gives i = 0, and the value
                // is then stored whole.
                if (i > 0)
                {
                    m_Representation.ToolTipText = value.Substring(0, i);//5C20(FORMATE_WERTE_TAB ~ SUCHEN_UND_ERSETZEN) StrG387
                }
                else
                {
                    m_Representation.ToolTipText = value;
                }

                NotifyDesignPanel();
            }
        }

        /// <summary>
        /// Returns the stored tooltip without the UI framework refresh that the ToolTipText getter
        /// performs.
        /// </summary>
        public string GetToolTipText()
        {
            AssumeRepresentation();
            return m_Representation.ToolTipText;
        }

        public bool ImageChanged()
        {
            if ((m_Representation == null)
                || (!m_Representation.ImageChanged())
                )
            {
                return false;
            }
            return true;
        }

        public void SetImageIndex(Enu_CmdImageType enuImageType, int imageIdx)
        {
            AssumeRepresentation();
            m_Representation.SetImageIndex(enuImageType, imageIdx);
            NotifyDesignPanel();
        }

        public bool GetChangedImageIndex(out Enu_CmdImageType enuImageType_out, out int imageIndex_out)
        {
            AssumeRepresentation();
            return m_Representation.GetChangedImageIndex(out enuImageType_out, out imageIndex_out);
        }

        public int GetImageNr()
        {
            AssumeRepresentation();
            return m_Representation.GetImageIndex();
        }

        /// <summary>
        /// The raw stored index is cast straight to Enu_ImageNrProg, whatever image type it was set
        /// with.
        /// </summary>
        public Enu_ImageNrProg GetImageNrProgram()
        {
            AssumeRepresentation();
            return (Enu_ImageNrProg) m_Representation.GetImageIndex();
        }

        public override string ToString()
        {
            System.Text.StringBuilder stb = new System.Text.StringBuilder();
            stb.Append("CmdID=");
            stb.Append(m_ID.ToString(CultureInfo.InvariantCulture));
            stb.Append("; ");


            if (m_Representation != null)
            {
                stb.Append(m_Representation.ToString());
                stb.Append("; ");
            }

            if (m_Status != null)
            {
                // CmdStatus defines no ToString of its own in the code shown, so this appends the
                // default object text for the status.
                stb.Append(m_Status.ToString());
                stb.Append("; ");
            }

            return stb.ToString();
        }

        /// <summary>
        /// Stores all five values, then clears both parts' change flags so the loaded state counts
        /// as unchanged. Unlike the property setters, it sends no design panel notification and
        /// does not cut the tooltip at '['. A null text or tooltip throws ArgumentNullException
        /// from CmdRepresentation.
        /// </summary>
        public void Update(string pText, string pTooltipText, bool pbVisible, bool pbEnabled, bool pbChecked)
        {
            this.AssumeRepresentation();
            this.m_Representation.Text = pText;
            this.m_Representation.ToolTipText = pTooltipText;

            m_Representation.SetUnChanged();

            this.AssumeStatus();
            this.m_Status.Visible = pbVisible;
            this.m_Status.Enabled = pbEnabled;
            this.m_Status.Checked = pbChecked;

            this.m_Status.SetUnChanged();
        }

        /// <summary>
        /// Runs only from getters, setters and Update; the change queries never call it, so they
        /// stay false until one of those has run.
        /// </summary>
        private void AssumeStatus()
        {
            if (m_Status == null)
            {
                //Wenn gesetzt, dann muss auch aktualisiert sein
                m_Status = new CmdStatus();
            }
        }

        CmdStatus m_Status = null;

        private void AssumeRepresentation()
        {
            if (m_Representation == null)
            {
                m_Representation = new CmdRepresentation();
            }
        }

        CmdRepresentation m_Representation = null;

        private void NotifyDesignPanel()
        {
            // Nothing is sent when no design panel exists or the element has ID 0.
            if (DesignPanel.Instance != null)
            {
                if (m_ID != 0)
                {
                    DesignPanel.Instance.DoUpdateCommand(this);
                }
            }
        }

        private void UpdateFromUIFramework()
        {
            if (DesignPanel.Instance != null)
            {
                if (m_ID != 0)
                {
                    IMainPanelActions mainPanelActions = DesignPanel.Instance.GetMainPanelActionsInterface();
                    // When the panel returns no actions interface, the tooltip is read without a
                    // refresh.
                    if (mainPanelActions != null)
                    {
                        mainPanelActions.UpdateCmdUiElement(this);
                    }
                }               
            }
        }
    }
}
