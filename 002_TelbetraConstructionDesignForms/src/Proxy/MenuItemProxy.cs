/*
 * Describes one menu entry as a command UI element with a name, a nested collection of sub-items
 * and a Click event. The constructor that takes a text key reads the text from the default
 * resource manager. It cuts the text at the first '#' and trims trailing whitespace, so the mode
 * marker after it is left out of Text. The command-ID constructor only sets the inherited ID.
 */
using System;
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Framework.ApplicationServices.Resources;
using Microsoft.VisualBasic;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class MenuItemProxy : CmdUiElement
    {

        public event EventHandler<EventArgs> Click;

        public MenuItemProxy() { }
        public MenuItemProxy(string name) { m_Name = name; }
        public MenuItemProxy(string name, string textKey)
        {
            m_Name = name;

            // Alle Rubriken, die wissen FIM-interne Modes enthalten, entsprechend ignorieren
            string strValue = ResourceManager.Default.GetString(textKey);

            // InStr is 1-based and returns 0 when '#' is missing, so iPos is -1 then. Example:
            // "Copy #M" has '#' at position 6, so iPos is 5 and Substring plus TrimEnd gives
            // "Copy".
            int iPos = Strings.InStr(strValue, "#") - 1;

            // A '#' in the first position gives iPos 0, which fails this test, so the whole string
            // is kept.
            if (iPos > 0)
            {
                // Mode-Kennzeichnung abtrennen
                this.Text = strValue.Substring(0, iPos).TrimEnd();
            }
            else
            {
                this.Text = strValue;
            }
        }
        public MenuItemProxy(int cmdID) { this.ID = cmdID; }

        #region Properties

        public MenuItemCollectionProxy SubItems
        {
            get { return m_SubItems; }
        }

        public string Name
        {
            get { return m_Name; }
            set
            {
                // Null is refused and the field starts empty, so Name never reads as null.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Name = value;
            }
        }

        #endregion

        private void AvoidCompilerWarnings()
        {
            if (Click != null)
            {
                // Never done
            }
        }


        #region Fields

        /// <summary>
        /// Each menu item gets its own sub-item collection, and the property has only a getter, so
        /// callers fill it but can't replace it.
        /// </summary>
        MenuItemCollectionProxy m_SubItems = new MenuItemCollectionProxy();
        string m_Name = string.Empty;

        #endregion

    }

}
