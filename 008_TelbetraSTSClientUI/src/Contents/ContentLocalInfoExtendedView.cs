/*
 * A WinForms user control that displays one local content record. The constructor builds the child
 * controls, then swaps in a translated label text if a Translator singleton exists. SetInfo passes
 * the record to an embedded details view and writes its Downloaded value into a read-only text
 * box. GetInfo returns whatever SetInfo last stored.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telbetra.Framework;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.UI;

namespace Telbetra.STS.Client.UI.Contents
{
    public class ContentLocalInfoExtendedView : UserControl
    {
        /// <summary>
        /// Holds the value last passed to SetInfo. It is null before the first call and again after
        /// SetInfo(null).
        /// </summary>
        private ContentLocalInfo m_Info = null;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Telbetra.STS.Shared.UI.Contents.ContentDetailsInfoExtendedView m_ContentDetailsInfoExtendedView;
        private System.Windows.Forms.Label m_LabelDownloaded;
        private System.Windows.Forms.TextBox m_TextBoxDownloaded;

        public ContentLocalInfoExtendedView()
        {
            InitializeComponent();

            // Translate
            if (SingletonBase<Translator>.HasInstance)
            {
                // This runs after InitializeComponent, so the translated text replaces the
                // designer default "Downloaded:". Without a Translator instance, the label keeps
                // that default.
                m_LabelDownloaded.Text = SingletonBase<Translator>.Instance.GetText("sts.shared.content.details.downloaded");
            }
        }

        public ContentLocalInfo GetInfo()
        {
            return m_Info;
        }

        public void SetInfo(ContentLocalInfo value)
        {
            m_Info = value;
            // The details view is updated before the null check, so it also receives null when
            // this view is cleared.
            m_ContentDetailsInfoExtendedView.SetInfo(value);

            if (value != null)
            {
                m_TextBoxDownloaded.Text = value.Downloaded.ToString();
            }
            else
            {
                // Clearing the box on null stops it from showing the Downloaded value of a
                // previously set record.
                m_TextBoxDownloaded.Text = string.Empty;
            }
        }

        /// <summary>
        /// Releases the unmanaged resources and optionally releases the managed resources used by this instance.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_ContentDetailsInfoExtendedView = new Telbetra.STS.Shared.UI.Contents.ContentDetailsInfoExtendedView();
            this.m_LabelDownloaded = new System.Windows.Forms.Label();
            this.m_TextBoxDownloaded = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // m_ContentDetailsInfoExtendedView
            // 
            this.m_ContentDetailsInfoExtendedView.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ContentDetailsInfoExtendedView.Location = new System.Drawing.Point(2, 3);
            this.m_ContentDetailsInfoExtendedView.Name = "m_ContentDetailsInfoExtendedView";
            this.m_ContentDetailsInfoExtendedView.Size = new System.Drawing.Size(542, 106);
            this.m_ContentDetailsInfoExtendedView.TabIndex = 0;
            // 
            // m_LabelDownloaded
            // 
            this.m_LabelDownloaded.AutoSize = true;
            this.m_LabelDownloaded.Location = new System.Drawing.Point(7, 132);
            this.m_LabelDownloaded.Name = "m_LabelDownloaded";
            this.m_LabelDownloaded.Size = new System.Drawing.Size(70, 13);
            this.m_LabelDownloaded.TabIndex = 1;
            this.m_LabelDownloaded.Text = "Downloaded:";
            // 
            // m_TextBoxDownloaded
            // 
            this.m_TextBoxDownloaded.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_TextBoxDownloaded.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.m_TextBoxDownloaded.Location = new System.Drawing.Point(121, 129);
            this.m_TextBoxDownloaded.Name = "m_TextBoxDownloaded";
            this.m_TextBoxDownloaded.ReadOnly = true;
            this.m_TextBoxDownloaded.Size = new System.Drawing.Size(420, 20);
            this.m_TextBoxDownloaded.TabIndex = 2;
            // 
            // ContentLocalInfoExtendedView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_TextBoxDownloaded);
            this.Controls.Add(this.m_LabelDownloaded);
            this.Controls.Add(this.m_ContentDetailsInfoExtendedView);
            this.Name = "ContentLocalInfoExtendedView";
            this.Size = new System.Drawing.Size(548, 156);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion Component Designer generated code
    }
}
