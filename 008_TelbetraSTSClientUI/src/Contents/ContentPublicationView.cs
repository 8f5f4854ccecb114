/*
 * Lists the released contents an endpoint offers for the selected languages, shows details of the
 * selected release, and downloads the selected releases. The SelectedSchemaEndpoint setter
 * subscribes to the endpoint's ContentDownloadCompleted event. Its handler returns to the UI
 * thread, re-raises the event as this view's own, reloads the list and re-enables the controls.
 * The Download button raises ContentDownloading, disables the controls and awaits each download in
 * turn. Refresh reloads while the same controls are disabled.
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
using Telbetra.STS.Shared.UI;

namespace Telbetra.STS.Client.UI.Contents
{
    public partial class ContentPublicationView : UserControl
    {
        public ContentPublicationView()
        {
            InitializeComponent();

            m_ContentReleaseInfoListView.SelectedIndexChanged += m_ContentReleaseInfoListView_SelectedIndexChanged;
        }

        public IClientSchemaEndpoint SelectedSchemaEndpoint
        {
            get { return m_SelectedSchemaEndpoint; }
            set 
            { 
                // The old endpoint is unsubscribed first so its completion events stop reaching
                // this view. Assigning the same endpoint again leaves one subscription.
                if( m_SelectedSchemaEndpoint != null )
                {
                    m_SelectedSchemaEndpoint.ContentDownloadCompleted -= this.OnContentDownloadCompleted;
                }
                m_SelectedSchemaEndpoint = value;
                if( value != null )
                {
                    m_SelectedSchemaEndpoint.ContentDownloadCompleted += this.OnContentDownloadCompleted;
                }
            }
        }

        public System.Globalization.CultureInfo[] SelectedLanguages
        {
            get { return m_SelectedLanguages; }
            set { m_SelectedLanguages = value; }
        }

        public void ReloadData()
        {
            // The list is cleared before the checks. Without an endpoint or languages, or after a
            // failed query, it stays empty.
            m_ContentReleaseInfoListView.Items.Clear();

            ContentReleaseInfo[] releaseInfos = null;
            IClientSchemaEndpoint selectedSchemaEndpoint = this.SelectedSchemaEndpoint;
            System.Globalization.CultureInfo[] selectedLanguages = SelectedLanguages;
            if( selectedSchemaEndpoint != null && selectedLanguages != null )
            {
                try
                {
                    Shared.Globalization.LanguageId[] languageIds = selectedLanguages.GetLanguageIds();
                    releaseInfos = selectedSchemaEndpoint.GetReleasedContents( languageIds, ContentTag.Empty );
                }
                catch( Exception error )
                {
                    // A failed query is only logged; the Download button and details pane keep
                    // their previous state.
                    error.Log();
                }

                if( releaseInfos != null )
                {
                    m_ContentReleaseInfoListView.Items.AddRange( releaseInfos );

                    m_ContentReleaseInfoListView.Sort();
                    m_ContentReleaseInfoListView.SelectItem();

                    // An empty result clears the details pane and disables Download here, since
                    // there is no row to select.
                    if( releaseInfos.Length == 0 )
                    {
                        m_ContentReleaseInfoExtendedView.SetInfo( null );
                        m_ButtonDownload.Enabled = false;
                    }
                    else
                    {
                        m_ButtonDownload.Enabled = true;
                    }
                }
            }
        }


        private void ContentView_Load( object sender, EventArgs e )
        {
            if( SingletonBase<Translator>.HasInstance )
            {
                this.Translate( SingletonBase<Translator>.Instance );
            }
        }

        private void m_ContentReleaseInfoListView_SelectedIndexChanged( object sender, EventArgs e )
        {
            // The first selected release fills the details pane and enables Download. No selection
            // clears the pane and disables Download.
            ContentReleaseInfo[] releaseInfo = m_ContentReleaseInfoListView.GetSelectedItems();
            if( releaseInfo.Length > 0 )
            {
                m_ContentReleaseInfoExtendedView.SetInfo( releaseInfo[ 0 ] );
                m_ButtonDownload.Enabled = true;
            }
            else
            {
                m_ContentReleaseInfoExtendedView.SetInfo( null );
                m_ButtonDownload.Enabled = false;
            }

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

        private void OnContentDownloadCompleted( object sender, ContentDownloadCompletedEventArgs e )
        {
            // The endpoint raises the event on its download thread; the view is changed on its own thread.
            if( this.InvokeRequired )
            {
                // BeginInvoke queues this same method with the same arguments on the UI thread and
                // returns at once. The return keeps the body from also running on the download
                // thread.
                this.BeginInvoke( new EventHandler<ContentDownloadCompletedEventArgs>( this.OnContentDownloadCompleted ), sender, e );
                return;
            }

            // Listeners get this view as sender and the endpoint's event arguments, before the
            // list is reloaded.
            if( this.ContentDownloadCompleted != null )
            {
                this.ContentDownloadCompleted( this, e );
            }

            this.ReloadData();

            // The wait cursor and controls are restored here as well as in the Download handler's
            // finally block.
            this.UseWaitCursor = false;
            this.EnableControls();
        }

        public ContentReleaseInfo[] GetSelectedInfos()
        {
            return m_ContentReleaseInfoListView.GetSelectedItems();
        }

        public ContentReleaseInfo[] GetInfos()
        {
            return m_ContentReleaseInfoListView.Items.ToArray();
        }

        /// <summary>
        /// An empty array leaves the list cleared and selects nothing; this method itself touches
        /// neither Download nor the details pane.
        /// </summary>
        public void SetInfos( ContentReleaseInfo[] infos )
        {
            if( infos == null )
            {
                throw new ArgumentNullException( "infos" );
            }

            m_ContentReleaseInfoListView.Items.Clear();
            m_ContentReleaseInfoListView.Items.AddRange( infos );

            if( infos.Length > 0 )
            {
                m_ContentReleaseInfoListView.SelectItem();
            }
        }

        /// <summary>
        /// Switches off both buttons, the list and the details pane. EnableControls switches the
        /// same four back on without regard to the selection.
        /// </summary>
        private void DisableControls()
        {
            m_ButtonDownload.Enabled = false;
            m_ButtonRefresh.Enabled = false;

            m_ContentReleaseInfoListView.Enabled = false;
            m_ContentReleaseInfoExtendedView.Enabled = false;
        }

        private void EnableControls()
        {
            m_ButtonDownload.Enabled = true;
            m_ButtonRefresh.Enabled = true;

            m_ContentReleaseInfoListView.Enabled = true;
            m_ContentReleaseInfoExtendedView.Enabled = true;
        }

        /// <summary>
        /// The action runs synchronously on the UI thread after the controls are disabled and the
        /// wait cursor set. The finally block restores both even when the action throws, and the
        /// exception still propagates.
        /// </summary>
        private void InvokeFrozen( Action action )
        {
            try
            {
                DisableControls();
                this.UseWaitCursor = true;

                action.Invoke();
            }
            finally
            {
                this.UseWaitCursor = false;
                EnableControls();
            }

        }

        /// <summary>
        /// Being async void, the handler returns to the message loop at the first await, so the UI
        /// stays responsive while each download runs. The continuations resume on the UI thread
        /// through the WinForms synchronization context.
        /// </summary>
        private async void m_ButtonDownload_Click( object sender, EventArgs e )
        {
            // Raised before any check, so listeners hear of it even when no endpoint, languages or
            // selection is present.
            if( this.ContentDownloading != null )
            {
                this.ContentDownloading( this, e );
            }

            try
            {
                IClientSchemaEndpoint selectedSchemaEndpoint = this.SelectedSchemaEndpoint;
                System.Globalization.CultureInfo[] selectedLanguages = this.SelectedLanguages;
                if( selectedSchemaEndpoint != null && selectedLanguages != null )
                {
                    this.DisableControls();
                    this.UseWaitCursor = true;

                    ContentReleaseInfo[] selectedInfos = this.GetSelectedInfos();
                    // Releases download one after another. A failure skips the rest and is logged,
                    // and the finally block still restores the controls.
                    foreach( ContentReleaseInfo selectedInfo in selectedInfos )
                    {
                        await selectedSchemaEndpoint.DownloadContentAsync( selectedInfo );
                    }
                }
            }
            catch( Exception error )
            {
                error.Log();
            }
            finally
            {
                this.UseWaitCursor = false;
                this.EnableControls();
            }
        }

        private void m_ButtonRefresh_Click( object sender, EventArgs e )
        {
            this.InvokeFrozen( () => this.ReloadData() );
        }

        /// <summary>
        /// ContentDownloading fires on each Download click. ContentDownloadCompleted fires once for
        /// each completion event from the endpoint, on the UI thread.
        /// </summary>
        public event EventHandler<EventArgs> ContentDownloading;
        public event EventHandler<EventArgs> ContentDownloadCompleted;

        private IClientSchemaEndpoint m_SelectedSchemaEndpoint;
        private System.Globalization.CultureInfo[] m_SelectedLanguages;
    }
}
