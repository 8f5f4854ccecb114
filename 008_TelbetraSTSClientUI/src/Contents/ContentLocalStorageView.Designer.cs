using Telbetra.Framework;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.UI.Contents
{
    partial class ContentLocalStorageView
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
            this.m_GroupBoxLocalStorage = new System.Windows.Forms.GroupBox();
            this.m_ButtonRefresh = new System.Windows.Forms.Button();
            this.m_ButtonValidate = new System.Windows.Forms.Button();
            this.m_ButtonOpen = new System.Windows.Forms.Button();
            this.m_ButtonSave = new System.Windows.Forms.Button();
            this.m_ButtonDelete = new System.Windows.Forms.Button();
            this.m_ContentLocalInfoDetailsView = new ContentLocalInfoExtendedView();
            this.m_ContentLocalInfoListView = new ContentLocalInfoListView();
            this.m_GroupBoxLocalStorage.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_GroupBoxLocalStorage
            // 
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ButtonRefresh );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ButtonValidate );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ButtonOpen );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ButtonSave );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ButtonDelete );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ContentLocalInfoDetailsView );
            this.m_GroupBoxLocalStorage.Controls.Add( this.m_ContentLocalInfoListView );
            this.m_GroupBoxLocalStorage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_GroupBoxLocalStorage.Location = new System.Drawing.Point( 0, 0 );
            this.m_GroupBoxLocalStorage.Name = "m_GroupBoxLocalStorage";
            this.m_GroupBoxLocalStorage.Size = new System.Drawing.Size( 868, 531 );
            this.m_GroupBoxLocalStorage.TabIndex = 0;
            this.m_GroupBoxLocalStorage.TabStop = false;
            this.m_GroupBoxLocalStorage.Tag = "sts.shared.content.local_storage.caption";
            this.m_GroupBoxLocalStorage.Text = "&Local Storage";
            // 
            // m_ButtonRefresh
            // 
            this.m_ButtonRefresh.Location = new System.Drawing.Point( 330, 19 );
            this.m_ButtonRefresh.Name = "m_ButtonRefresh";
            this.m_ButtonRefresh.Size = new System.Drawing.Size( 75, 23 );
            this.m_ButtonRefresh.TabIndex = 6;
            this.m_ButtonRefresh.Tag = "sts.client.content.refresh";
            this.m_ButtonRefresh.Text = "&Refresh";
            this.m_ButtonRefresh.UseVisualStyleBackColor = true;
            this.m_ButtonRefresh.Click += new System.EventHandler( this.m_ButtonRefresh_Click );
            // 
            // m_ButtonValidate
            // 
            this.m_ButtonValidate.Enabled = false;
            this.m_ButtonValidate.Location = new System.Drawing.Point( 249, 19 );
            this.m_ButtonValidate.Name = "m_ButtonValidate";
            this.m_ButtonValidate.Size = new System.Drawing.Size( 75, 23 );
            this.m_ButtonValidate.TabIndex = 5;
            this.m_ButtonValidate.Tag = "sts.client.content.validate";
            this.m_ButtonValidate.Text = "&Validate";
            this.m_ButtonValidate.UseVisualStyleBackColor = true;
            this.m_ButtonValidate.Click += new System.EventHandler( this.m_ButtonValidate_Click );
            // 
            // m_ButtonOpen
            // 
            this.m_ButtonOpen.Location = new System.Drawing.Point( 168, 19 );
            this.m_ButtonOpen.Name = "m_ButtonOpen";
            this.m_ButtonOpen.Size = new System.Drawing.Size( 75, 23 );
            this.m_ButtonOpen.TabIndex = 4;
            this.m_ButtonOpen.Tag = "sts.client.content.open";
            this.m_ButtonOpen.Text = "&Open";
            this.m_ButtonOpen.UseVisualStyleBackColor = true;
            this.m_ButtonOpen.Click += new System.EventHandler( this.m_ButtonOpen_Click );
            // 
            // m_ButtonSave
            // 
            this.m_ButtonSave.Enabled = false;
            this.m_ButtonSave.Location = new System.Drawing.Point( 87, 19 );
            this.m_ButtonSave.Name = "m_ButtonSave";
            this.m_ButtonSave.Size = new System.Drawing.Size( 75, 23 );
            this.m_ButtonSave.TabIndex = 3;
            this.m_ButtonSave.Tag = "sts.client.content.save";
            this.m_ButtonSave.Text = "&Save";
            this.m_ButtonSave.UseVisualStyleBackColor = true;
            this.m_ButtonSave.Click += new System.EventHandler( this.m_ButtonSave_Click );
            // 
            // m_ButtonDelete
            // 
            this.m_ButtonDelete.Enabled = false;
            this.m_ButtonDelete.Location = new System.Drawing.Point( 6, 19 );
            this.m_ButtonDelete.Name = "m_ButtonDelete";
            this.m_ButtonDelete.Size = new System.Drawing.Size( 75, 23 );
            this.m_ButtonDelete.TabIndex = 2;
            this.m_ButtonDelete.Tag = "sts.client.content.delete";
            this.m_ButtonDelete.Text = "&Delete";
            this.m_ButtonDelete.UseVisualStyleBackColor = true;
            this.m_ButtonDelete.Click += new System.EventHandler( this.m_ButtonDelete_Click );
            // 
            // m_ContentLocalInfoDetailsView
            // 
            this.m_ContentLocalInfoDetailsView.Anchor = ( ( System.Windows.Forms.AnchorStyles )( ( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left )
            | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.m_ContentLocalInfoDetailsView.Location = new System.Drawing.Point( 3, 368 );
            this.m_ContentLocalInfoDetailsView.Name = "m_ContentLocalInfoDetailsView";
            this.m_ContentLocalInfoDetailsView.Size = new System.Drawing.Size( 859, 159 );
            this.m_ContentLocalInfoDetailsView.TabIndex = 1;
            // 
            // m_ContentLocalInfoListView
            // 
            this.m_ContentLocalInfoListView.Anchor = ( ( System.Windows.Forms.AnchorStyles )( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
            | System.Windows.Forms.AnchorStyles.Left )
            | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.m_ContentLocalInfoListView.Location = new System.Drawing.Point( 6, 48 );
            this.m_ContentLocalInfoListView.Name = "m_ContentLocalInfoListView";
            this.m_ContentLocalInfoListView.Size = new System.Drawing.Size( 856, 314 );
            this.m_ContentLocalInfoListView.TabIndex = 0;
            // 
            // ContentLocalStorageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.m_GroupBoxLocalStorage );
            this.Name = "ContentLocalStorageView";
            this.Size = new System.Drawing.Size( 868, 531 );
            this.Load += new System.EventHandler( this.ContentView_Load );
            this.m_GroupBoxLocalStorage.ResumeLayout( false );
            this.ResumeLayout( false );

        }

        #endregion

        private System.Windows.Forms.GroupBox m_GroupBoxLocalStorage;
        private ContentLocalInfoListView m_ContentLocalInfoListView;
        private ContentLocalInfoExtendedView m_ContentLocalInfoDetailsView;
        private System.Windows.Forms.Button m_ButtonSave;
        private System.Windows.Forms.Button m_ButtonDelete;
        private System.Windows.Forms.Button m_ButtonRefresh;
        private System.Windows.Forms.Button m_ButtonValidate;
        private System.Windows.Forms.Button m_ButtonOpen;
    }
}
