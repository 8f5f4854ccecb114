/*
 * Event payloads for combo box changes, each keyed by a command ID: AddTextEventArgs carries text
 * to add, RemoveTextEventArgs carries text plus an index, and SetSelectedEventArgs carries an
 * index to select. All setters are private, so every value is fixed once the constructor returns.
 * The text setters reject null, so constructing either text payload with a null text throws
 * ArgumentNullException.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Combo
{
    public class AddTextEventArgs : EventArgs
    {
        private int m_CmdID;
        private string m_Text;

        /// <summary>
        /// Text goes through the private setter, so a null text throws during construction, while
        /// an empty string is accepted.
        /// </summary>
        public AddTextEventArgs(int cmdID, string text)
        {
            CmdID = cmdID;
            Text = text;
        }

        public int CmdID
        {
            get
            {
                return m_CmdID;
            }
            private set
            {
                m_CmdID = value;
            }
        }

        public string Text
        {
            get
            {
                return m_Text;
            }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                m_Text = value;
            }
        }

        public override string ToString()
        {
            return "Add to CmdID " + m_CmdID + ":" + m_Text;
        }

    } //end of class

    public class RemoveTextEventArgs : EventArgs
    {
        private int m_CmdID;
        private string m_Text;
        /// <summary>
        /// The -1 start value is overwritten by the constructor, the only one, so callers always
        /// see the index they passed in.
        /// </summary>
        private int m_Idx = -1;

        public RemoveTextEventArgs(int cmdID, string text, int idx)
        {
            CmdID = cmdID;
            // The index is stored as given with no range check, so -1 or a value beyond the list
            // length reaches the handler unchanged.
            Idx = idx;
            Text = text;
        }

        public int CmdID
        {
            get
            {
                return m_CmdID;
            }
            private set
            {
                m_CmdID = value;
            }
        }

        public int Idx
        {
            get
            {
                return m_Idx;
            }
            private set
            {
                m_Idx = value;
            }
        }

        public string Text
        {
            get
            {
                return m_Text;
            }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                m_Text = value;
            }
        }

        public override string ToString()
        {
            return "ComboBox.RemoveText, CmdID " + m_CmdID + ":" + m_Text;
        }
    }

    /// <summary>
    /// Unlike the two payloads above, this one holds no text, so its constructor has no input that
    /// can throw.
    /// </summary>
    public class SetSelectedEventArgs : EventArgs
    {
        private int m_CmdID;
        private int m_idx;

        public SetSelectedEventArgs(int cmdID, int idx)
        {
            CmdID = cmdID;
            Idx = idx;
        }

        public int CmdID
        {
            get
            {
                return m_CmdID;
            }
            private set
            {
                m_CmdID = value;
            }
        }

        public int Idx
        {
            get
            {
                return m_idx;
            }
            private set
            {
                m_idx = value;
            }
        }

        public override string ToString()
        {
            return "SetSelected CmdID=" + m_CmdID + ":" + m_idx;
        }

    }//end of class
}
