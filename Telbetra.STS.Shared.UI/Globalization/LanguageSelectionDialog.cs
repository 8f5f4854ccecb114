using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace Telbetra.STS.Shared.UI.Globalization
{
    /// <summary>
    /// Lets the user check the languages of a language filter out of the available ones.
    /// </summary>
    public class LanguageSelectionDialog : Form
    {
        private CheckedListBox m_CheckedListBoxLanguages;

        /// <summary>
        /// Initializes a new instance of the <see cref="LanguageSelectionDialog"/> class.
        /// </summary>
        /// <param name="availableLanguages">The languages offered.</param>
        /// <param name="selectedLanguages">The languages checked at start.</param>
        public LanguageSelectionDialog(CultureInfo[] availableLanguages, CultureInfo[] selectedLanguages)
        {
            m_CheckedListBoxLanguages = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, DisplayMember = "EnglishName" };
            foreach (CultureInfo availableLanguage in availableLanguages)
            {
                m_CheckedListBoxLanguages.Items.Add(availableLanguage, selectedLanguages.Contains(availableLanguage));
            }

            Button buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            Button buttonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            Panel panelButtons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            panelButtons.Controls.Add(buttonOk);
            panelButtons.Controls.Add(buttonCancel);

            this.Text = "Language selection";
            this.AcceptButton = buttonOk;
            this.CancelButton = buttonCancel;
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new System.Drawing.Size(260, 240);
            this.Controls.Add(m_CheckedListBoxLanguages);
            this.Controls.Add(panelButtons);
        }

        /// <summary>
        /// Gets the checked languages.
        /// </summary>
        public CultureInfo[] GetSelectedLanguages()
        {
            return m_CheckedListBoxLanguages.CheckedItems.Cast<CultureInfo>().ToArray();
        }
    }
}
