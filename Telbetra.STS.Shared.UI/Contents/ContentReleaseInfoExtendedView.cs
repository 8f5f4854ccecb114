using System.Windows.Forms;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Shared.UI.Contents
{
    /// <summary>
    /// Shows the details of one released content.
    /// </summary>
    public class ContentReleaseInfoExtendedView : UserControl
    {
        private ContentDetailsInfoExtendedView m_ContentDetailsInfoExtendedView;

        public ContentReleaseInfoExtendedView()
        {
            m_ContentDetailsInfoExtendedView = new ContentDetailsInfoExtendedView();
            m_ContentDetailsInfoExtendedView.Dock = DockStyle.Fill;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(m_ContentDetailsInfoExtendedView);
            this.Name = "ContentReleaseInfoExtendedView";
        }

        /// <summary>
        /// Shows the given release; null clears the view.
        /// </summary>
        public void SetInfo(ContentReleaseInfo info)
        {
            m_ContentDetailsInfoExtendedView.SetInfo(info);
        }
    }
}
