using System.Windows.Forms;
namespace Telbetra.STS.Client.UI.Contents
{
    partial class ContentLocalInfoListView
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
            m_Underlying = new System.Windows.Forms.ListView();

            m_ColumnHeaderStatus = new System.Windows.Forms.ColumnHeader();
            m_ColumnHeaderReleased = new System.Windows.Forms.ColumnHeader();
            
            m_ColumnHeaderName = new System.Windows.Forms.ColumnHeader();
            m_ColumnHeaderLanguage = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // m_Underlying
            // 
            this.m_Underlying.Columns.AddRange( new System.Windows.Forms.ColumnHeader[] {
            m_ColumnHeaderStatus,
            m_ColumnHeaderReleased,
            m_ColumnHeaderName,
            m_ColumnHeaderLanguage} );
            this.m_Underlying.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_Underlying.FullRowSelect = true;
            this.m_Underlying.GridLines = true;
            this.m_Underlying.HideSelection = false;
            this.m_Underlying.Location = new System.Drawing.Point( 0, 0 );
            this.m_Underlying.MultiSelect = false;
            this.m_Underlying.Name = "m_Underlying";
            this.m_Underlying.Size = new System.Drawing.Size( 667, 464 );
            this.m_Underlying.TabIndex = 0;
            this.m_Underlying.UseCompatibleStateImageBehavior = false;
            this.m_Underlying.View = System.Windows.Forms.View.Details;
            this.m_Underlying.SelectedIndexChanged += new System.EventHandler( this.m_Underlying_SelectedIndexChanged );
            // 
            // m_ColumnHeaderStatus
            // 
            this.m_ColumnHeaderStatus.Tag = "sts.shared.content.list_view.status";
            this.m_ColumnHeaderStatus.Text = "Status";
            this.m_ColumnHeaderStatus.Width = 170;
            // 
            // m_ColumnHeaderReleased
            // 
            this.m_ColumnHeaderReleased.Tag = "sts.shared.content.list_view.released";
            this.m_ColumnHeaderReleased.Text = "Released";
            this.m_ColumnHeaderReleased.Width = 146;
            // 
            // m_ColumnHeaderName
            // 
            this.m_ColumnHeaderName.Tag = "sts.shared.content.list_view.name";
            this.m_ColumnHeaderName.Text = "Name";
            this.m_ColumnHeaderName.Width = 148;
            // 
            // m_ColumnHeaderLanguage
            // 
            this.m_ColumnHeaderLanguage.Tag = "sts.shared.content.list_view.language";
            this.m_ColumnHeaderLanguage.Text = "Language";
            this.m_ColumnHeaderLanguage.Width = 195;
            // 
            // ContentReleaseInfoListView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.m_Underlying );
            this.Name = "ContentReleaseInfoListView";
            this.Size = new System.Drawing.Size( 667, 464 );
            this.ResumeLayout( false );

        }

        #endregion

        private ListView m_Underlying;
        private ColumnHeader m_ColumnHeaderStatus;
        private ColumnHeader m_ColumnHeaderReleased;
        
        private ColumnHeader m_ColumnHeaderName;
        private ColumnHeader m_ColumnHeaderLanguage;

        private ContentLocalInfoListViewCollection m_Items;
    }

}
