using Telbetra.Framework;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.UI.Contents
{
    partial class ContentPublicationView
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose( bool disposing )
        {
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_GroupBoxPublishedContents = new System.Windows.Forms.GroupBox();
            this.m_ContentReleaseInfoExtendedView = new Telbetra.STS.Shared.UI.Contents.ContentReleaseInfoExtendedView();
            this.m_ContentReleaseInfoListView = new Telbetra.STS.Shared.UI.Contents.ContentReleaseInfoListView();
            this.m_ButtonDownload = new System.Windows.Forms.Button();
            this.m_ButtonRefresh = new System.Windows.Forms.Button();
            this.m_GroupBoxPublishedContents.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_GroupBoxPublishedContents
            // 
            this.m_GroupBoxPublishedContents.Controls.Add( this.m_ButtonRefresh );
            this.m_GroupBoxPublishedContents.Controls.Add( this.m_ButtonDownload );
            this.m_GroupBoxPublishedContents.Controls.Add( this.m_ContentReleaseInfoExtendedView );
            this.m_GroupBoxPublishedContents.Controls.Add( this.m_ContentReleaseInfoListView );
            this.m_GroupBoxPublishedContents.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_GroupBoxPublishedContents.Location = new System.Drawing.Point( 0, 0 );
            this.m_GroupBoxPublishedContents.Name = "m_GroupBoxPublishedContents";
            this.m_GroupBoxPublishedContents.Size = new System.Drawing.Size( 868, 522 );
            this.m_GroupBoxPublishedContents.TabIndex = 0;
            this.m_GroupBoxPublishedContents.TabStop = false;
            this.m_GroupBoxPublishedContents.Tag = "sts.shared.content.published.caption";
            this.m_GroupBoxPublishedContents.Text = "&Published Contents";
            // 
            // m_ContentReleaseInfoExtendedView
            // 
            this.m_ContentReleaseInfoExtendedView.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left )
            | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.m_ContentReleaseInfoExtendedView.Location = new System.Drawing.Point( 6, 341 );
            this.m_ContentReleaseInfoExtendedView.Name = "m_ContentReleaseInfoExtendedView";
            this.m_ContentReleaseInfoExtendedView.Size = new System.Drawing.Size( 856, 177 );
            this.m_ContentReleaseInfoExtendedView.TabIndex = 1;
            // 
            // m_ContentReleaseInfoListView
            // 
            this.m_ContentReleaseInfoListView.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
            | System.Windows.Forms.AnchorStyles.Left )
            | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.m_ContentReleaseInfoListView.Location = new System.Drawing.Point( 6, 45 );
            this.m_ContentReleaseInfoListView.Name = "m_ContentReleaseInfoListView";
            this.m_ContentReleaseInfoListView.Size = new System.Drawing.Size( 856, 290 );
            this.m_ContentReleaseInfoListView.TabIndex = 0;
            // 
            // m_ButtonDownload
            // 
            this.m_ButtonDownload.Location = new System.Drawing.Point( 6, 16 );
            this.m_ButtonDownload.Name = "m_ButtonDownload";
            this.m_ButtonDownload.Size = new System.Drawing.Size( 88, 23 );
            this.m_ButtonDownload.TabIndex = 2;
            this.m_ButtonDownload.Tag = "sts.client.content.download";
            this.m_ButtonDownload.Text = "&Download";
            this.m_ButtonDownload.UseVisualStyleBackColor = true;
            this.m_ButtonDownload.Click += new System.EventHandler( this.m_ButtonDownload_Click );
            // 
            // m_ButtonRefresh
            // 
            this.m_ButtonRefresh.Location = new System.Drawing.Point( 100, 16 );
            this.m_ButtonRefresh.Name = "m_ButtonRefresh";
            this.m_ButtonRefresh.Size = new System.Drawing.Size( 88, 23 );
            this.m_ButtonRefresh.TabIndex = 3;
            this.m_ButtonRefresh.Tag = "sts.client.content.refresh";
            this.m_ButtonRefresh.Text = "&Refresh";
            this.m_ButtonRefresh.UseVisualStyleBackColor = true;
            this.m_ButtonRefresh.Click += new System.EventHandler( this.m_ButtonRefresh_Click );
            // 
            // ContentPublicationView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.m_GroupBoxPublishedContents );
            this.Name = "ContentPublicationView";
            this.Size = new System.Drawing.Size( 868, 522 );
            this.Load += new System.EventHandler( this.ContentView_Load );
            this.m_GroupBoxPublishedContents.ResumeLayout( false );
            this.ResumeLayout( false );

        }

        #endregion

        private System.Windows.Forms.GroupBox m_GroupBoxPublishedContents;
        private Shared.UI.Contents.ContentReleaseInfoListView m_ContentReleaseInfoListView;
        private Shared.UI.Contents.ContentReleaseInfoExtendedView m_ContentReleaseInfoExtendedView;
        private System.Windows.Forms.Button m_ButtonRefresh;
        private System.Windows.Forms.Button m_ButtonDownload;
    }
}
