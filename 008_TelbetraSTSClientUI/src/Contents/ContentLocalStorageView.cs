/*
 * Shows the contents stored locally for one schema endpoint and language set, with a details pane
 * and buttons to delete, save, open, validate and refresh. The caller sets SelectedSchemaEndpoint
 * and SelectedLanguages, then calls ReloadData, which fills, sorts and selects in the list. Each
 * selection change from the list enables or disables Delete, Save and Validate, fills the details
 * pane, and is re-raised to this control's listeners. The Delete, Save and Validate handlers act
 * through the endpoint on the first selected entry.
 */
using System;
using System.Collections.Generic;

using System.Net.Mime;
using System.Windows.Forms;

using Telbetra.Framework;

using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.UI.Contents
{
    public partial class ContentLocalStorageView : UserControl
    {
        public ContentLocalStorageView()
        {
            InitializeComponent();

            // The designer leaves Delete, Save and Validate disabled until this handler sees a
            // selection.
            m_ContentLocalInfoListView.SelectedIndexChanged += m_ContentLocalInfoListView_SelectedIndexChanged;
        }

        public IClientSchemaEndpoint SelectedSchemaEndpoint
        {
            get { return m_SelectedSchemaEndpoint; }
            set { m_SelectedSchemaEndpoint = value; }
        }

        public System.Globalization.CultureInfo[] SelectedLanguages
        {
            get { return m_SelectedLanguages; }
            set { m_SelectedLanguages = value; }
        }

        public void ReloadData()
        {
            IClientSchemaEndpoint selectedSchemaEndpoint = this.SelectedSchemaEndpoint;
            System.Globalization.CultureInfo[] selectedLanguages = this.SelectedLanguages;
            // Without both an endpoint and languages the method returns, and the list keeps
            // whatever it showed before.
            if( selectedSchemaEndpoint != null && selectedLanguages != null )
            {
                ContentLocal[] contents = this.SelectedSchemaEndpoint.GetLocalContents( selectedLanguages.GetLanguageIds() );

                m_ContentLocalInfoListView.Items.Clear();
                m_ContentLocalInfoListView.Items.AddRange( contents.GetInfos() );

                m_ContentLocalInfoListView.Sort();

                // Selecting the first row raises the list's SelectedIndexChanged, so the handler
                // below enables the buttons and fills the details pane.
                m_ContentLocalInfoListView.SelectItem();

                // With no rows SelectItem selects nothing, so the handler is not reached that way
                // and the buttons and details pane are reset here instead.
                if( contents.Length == 0 )
                {
                    m_ButtonDelete.Enabled = false;
                    m_ButtonSave.Enabled = false;
                    m_ButtonValidate.Enabled = false;

                    m_ContentLocalInfoDetailsView.SetInfo( null );
                }
            }
        }

        private void ContentView_Load( object sender, EventArgs e )
        {
            // Translation runs only when a Translator singleton exists; otherwise the designer's
            // English texts stay.
            if( SingletonBase<Translator>.HasInstance )
            {
                this.Translate( SingletonBase<Translator>.Instance );
            }
        }

        private void m_ContentLocalInfoListView_SelectedIndexChanged( object sender, EventArgs e )
        {
            ContentLocalInfo[] selectedInfos = m_ContentLocalInfoListView.GetSelectedItems();
            if( selectedInfos.Length > 0 )
            {
                m_ButtonDelete.Enabled = true;
                m_ButtonSave.Enabled = true;
                m_ButtonValidate.Enabled = true;
                m_ContentLocalInfoDetailsView.SetInfo( selectedInfos[ 0 ] );
            }
            else
            {
                m_ButtonDelete.Enabled = false;
                m_ButtonSave.Enabled = false;
                m_ButtonValidate.Enabled = false;
                m_ContentLocalInfoDetailsView.SetInfo( null );
            }

            // Raised after the buttons and details pane are updated, so listeners calling
            // GetSelectedInfos see the same selection.
            OnSelectedIndexChanged( EventArgs.Empty );
        }

        public event EventHandler SelectedIndexChanged;

        protected void OnSelectedIndexChanged( EventArgs e )
        {
            if( this.SelectedIndexChanged != null )
            {
                this.SelectedIndexChanged( this, e );
            }
        }


        public ContentLocalInfo[] GetSelectedInfos()
        {
            return m_ContentLocalInfoListView.GetSelectedItems();
        }

        public ContentLocalInfo[] GetInfos()
        {
            return m_ContentLocalInfoListView.Items.ToArray();
        }

        /// <summary>
        /// Unlike ReloadData, this neither sorts nor resets the buttons and details pane when infos
        /// is empty.
        /// </summary>
        public void SetInfos( ContentLocalInfo[] infos )
        {
            if( infos == null )
            {
                throw new ArgumentNullException( "infos" );
            }

            m_ContentLocalInfoListView.Items.Clear();
            m_ContentLocalInfoListView.Items.AddRange( infos );

            if( infos.Length > 0 )
            {
                m_ContentLocalInfoListView.SelectItem();
            }
        }

        private void m_ButtonDelete_Click( object sender, EventArgs e )
        {
            ContentLocalInfo[] selectedInfos = m_ContentLocalInfoListView.GetSelectedItems();
            if( selectedInfos.Length > 0 )
            {
                // Only the first selected entry is deleted. ReloadData then runs whether or not
                // anything was deleted, refilling the list from the endpoint.
                ContentId contentId = selectedInfos[ 0 ].ContentId;
                this.SelectedSchemaEndpoint.DeleteLocalContent( contentId );
            }
            this.ReloadData();
        }

        private void m_ButtonSave_Click( object sender, EventArgs e )
        {
            ContentLocalInfo[] selectedInfos = m_ContentLocalInfoListView.GetSelectedItems();
            if( selectedInfos.Length > 0 )
            {
                ContentId contentId = selectedInfos[ 0 ].ContentId;
                // The content is fetched before the folder dialog opens, so this fetch also
                // happens when the dialog is cancelled.
                ContentLocal contentLocal = this.SelectedSchemaEndpoint.GetLocalContent( contentId );

                using( FolderBrowserDialog folderDialog = new FolderBrowserDialog() )
                {
                    folderDialog.Description = "In Verzeichnis speichern...";
                    folderDialog.ShowNewFolderButton = true;
                    // Nothing is written unless the user confirms with OK. The using block
                    // disposes the dialog either way.
                    if( folderDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK )
                    {
                        contentLocal.StoreToDirectory( folderDialog.SelectedPath, true );
                    }
                }
            }
        }

        private void m_ButtonOpen_Click( object sender, EventArgs e )
        {
            // Mono's shell execute opens no folders; there the desktop's opener (xdg-open) is asked.
            if( Environment.OSVersion.Platform == PlatformID.Unix )
            {
                System.Diagnostics.Process.Start( "xdg-open", "\"" + this.SelectedSchemaEndpoint.StorageLocation + "\"" );
            }
            else
            {
                System.Diagnostics.Process.Start( this.SelectedSchemaEndpoint.StorageLocation );
            }
        }

        private void m_ButtonValidate_Click( object sender, EventArgs e )
        {
            ContentLocalInfo[] selectedInfos = m_ContentLocalInfoListView.GetSelectedItems();
            if( selectedInfos.Length > 0 )
            {
                ContentId contentId = selectedInfos[ 0 ].ContentId;
                bool resultValid = this.SelectedSchemaEndpoint.IsValid( contentId );

                string message = SingletonBase<Translator>.Instance.GetText( "sts.client.content.validation.message" );
                // The translated text is a format string whose first placeholder receives the
                // boolean, written as True or False under the invariant culture.
                message = string.Format( System.Globalization.CultureInfo.InvariantCulture, message, resultValid );
                // Both outcomes show the same text and caption; only the icon tells information
                // from warning.
                if( resultValid )
                {
                    MessageBox.Show( message, "STS - Check", MessageBoxButtons.OK, MessageBoxIcon.Information );
                }
                else
                {
                    MessageBox.Show( message, "STS - Check", MessageBoxButtons.OK, MessageBoxIcon.Warning );
                }
            }
        }

        private void m_ButtonRefresh_Click( object sender, EventArgs e )
        {
            this.ReloadData();
        }

        /// <summary>
        /// Stays null until the caller assigns an endpoint. ReloadData does nothing until both this
        /// field and the languages are set.
        /// </summary>
        private IClientSchemaEndpoint m_SelectedSchemaEndpoint;
        private System.Globalization.CultureInfo[] m_SelectedLanguages;
    }
}
