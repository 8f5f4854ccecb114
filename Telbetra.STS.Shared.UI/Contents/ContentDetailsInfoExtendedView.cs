/*
 * A read-only details panel: six label/text box pairs are laid out two per row in a four-column
 * table. SetInfo fills each box from a ContentDetailsInfo, or empties them all for null.
 */
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.UI.Contents
{
    /// <summary>
    /// Shows the details of one content: id, status, language, released, total size and files.
    /// </summary>
    public class ContentDetailsInfoExtendedView : UserControl
    {
        private TextBox m_TextBoxContentId;
        private TextBox m_TextBoxStatus;
        private TextBox m_TextBoxLanguage;
        private TextBox m_TextBoxReleased;
        private TextBox m_TextBoxSize;
        private TextBox m_TextBoxFiles;

        public ContentDetailsInfoExtendedView()
        {
            TableLayoutPanel table = new TableLayoutPanel();
            table.Dock = DockStyle.Top;
            table.AutoSize = true;
            table.ColumnCount = 4;
            // Each row holds label, value, label, value. The labels get fixed widths, and the two
            // value columns split the remaining width equally.
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 114F));
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            // The calls must alternate column 0 and column 2, because AddRow derives the row from
            // the controls already added. This gives Content/Status in row 0, Language/Released in
            // row 1 and Size/Files in row 2.
            m_TextBoxContentId = AddRow(table, "Content:", 0);
            m_TextBoxStatus = AddRow(table, "Status:", 2);
            m_TextBoxLanguage = AddRow(table, "Language:", 0);
            m_TextBoxReleased = AddRow(table, "Released:", 2);
            m_TextBoxSize = AddRow(table, "Size:", 0);
            m_TextBoxFiles = AddRow(table, "Files:", 2);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(table);
            this.Name = "ContentDetailsInfoExtendedView";
            this.Size = new System.Drawing.Size(542, 106);
        }

        private static TextBox AddRow(TableLayoutPanel table, string text, int column)
        {
            Label label = new Label { Text = text, AutoSize = true, Anchor = AnchorStyles.Left };
            TextBox textBox = new TextBox { ReadOnly = true, BorderStyle = BorderStyle.FixedSingle, Dock = DockStyle.Fill };
            // Each full row holds four controls. For the Language call, 4 controls already exist,
            // so the label goes to row 4/4 = 1.
            table.Controls.Add(label, column, table.Controls.Count / 4);
            // The label just added raised the count, so one is subtracted. For Status: 3 controls
            // exist after its label, and (3-1)/4 = 0 keeps the box on row 0.
            table.Controls.Add(textBox, column + 1, (table.Controls.Count - 1) / 4);
            return textBox;
        }

        /// <summary>
        /// Shows the given details; null clears the view.
        /// </summary>
        public void SetInfo(ContentDetailsInfo info)
        {
            m_TextBoxContentId.Text = info == null ? string.Empty : info.ContentId.ToString();
            m_TextBoxStatus.Text = info == null ? string.Empty : info.Status.Value.ToString();
            // LanguageId.Value is taken as a culture identifier, and the culture's English name is
            // shown.
            m_TextBoxLanguage.Text = info == null ? string.Empty : CultureInfo.GetCultureInfo(info.Status.LanguageId.Value).EnglishName;
            m_TextBoxReleased.Text = info == null ? string.Empty : info.Released.ToString();
            m_TextBoxSize.Text = info == null ? string.Empty : info.TotalSize.ToString(true);
            // File names are joined with ", ". A content without files shows an empty box.
            m_TextBoxFiles.Text = info == null ? string.Empty : string.Join(", ", info.GetFiles().Select(file => file.Name));
        }
    }
}
