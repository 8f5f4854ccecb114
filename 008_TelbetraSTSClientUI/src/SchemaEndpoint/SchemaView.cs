using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Globalization;
using System.Windows.Forms;

using Telbetra.Framework;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.UI;
using Telbetra.STS.Shared.UI.Globalization;
using Telbetra.STS.Shared.UI.SchemaEndpoint;

namespace Telbetra.STS.Client.UI.SchemaEndpoint
{
    /// <summary>
    /// Hosts the schema picker, the language filter and the split publication and local storage
    /// views, and republishes their download events as its own.
    /// </summary>
    public class SchemaView : UserControl
    {
        #region Private fields

        private IClientSchemaEndpoint m_SelectedSchemaEndpoint;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private ComboBox m_ComboBoxSchemas;
        private Telbetra.STS.Client.UI.Contents.ContentPublicationView m_ContentPublicationView;
        private Telbetra.STS.Client.UI.Contents.ContentLocalStorageView m_ContentLocalStorageView;
        private System.Windows.Forms.SplitContainer m_SplitContainer;
        private System.Windows.Forms.Button m_ButtonLanguageSelection;
        private System.Windows.Forms.TextBox m_TextBoxLanguageFilter;

        #endregion Private fields
        #region Events

        /// <summary>
        /// Occurs when the selection of the <see cref="SchemaEndpoint"/> has changed.
        /// </summary>
        public event EventHandler<SelectionChangedEventArgs<IClientSchemaEndpoint>> SchemaEndpointSelectionChanged = null;

        /// <summary>
        /// Occurs when the downloading progress was changed.
        /// </summary>
        public event EventHandler<ContentDownloadProgressChangedEventArgs> ContentDownloadProgressChanged = null;

        /// <summary>
        /// Occurs when downloading of the content was begun.
        /// </summary>
        public event EventHandler<EventArgs> ContentDownloading = null;

        /// <summary>
        /// Occurs when downloading of the content was completed.
        /// </summary>
        public event EventHandler<EventArgs> ContentDownloadCompleted = null;

        #endregion Events
        #region Constructors

        public SchemaView()
        {
            InitializeComponent();
        }

        #endregion Constructors
        #region Event handling

        /// <summary>
        /// Handles the Load event of the control.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="System.EventArgs"/>. The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void SchemaView_Load(object sender, EventArgs e)
        {
            // Fill schema information
            IClientSchemaEndpoint[] availableSchemaEndpoints = SingletonBase<ClientSchemaHost>.Instance.GetAvailableEndpoints();
            // The first item is selected only after all are added, so SelectedIndexChanged fires
            // once with the complete list.
            m_ComboBoxSchemas.Items.AddRange(availableSchemaEndpoints);
            if (m_ComboBoxSchemas.Items.Count > 0)
            {
                // Setting the index raises SelectedIndexChanged, which runs the
                // SelectedSchemaEndpoint setter and loads both views.
                m_ComboBoxSchemas.SelectedIndex = 0;
            }

            // Connect event
            m_ContentPublicationView.ContentDownloading += m_ContentPublicationView_ContentDownloading;
            // These handlers are attached after the initial selection, so download events raised
            // while that first load runs are not forwarded.
            m_ContentPublicationView.ContentDownloadCompleted += m_ContentPublicationView_ContentDownloadCompleted;

            // Translation is skipped when no translator exists, leaving the designer texts.
            if (SingletonBase<Translator>.HasInstance)
            {
                this.Translate(SingletonBase<Translator>.Instance);
            }
        }

        /// <summary>
        /// Gets or sets <see cref="IClientSchemaEndpoint"/> which is selected in the view.
        /// </summary>
        public IClientSchemaEndpoint SelectedSchemaEndpoint
        {
            get { return m_SelectedSchemaEndpoint; }
            set
            {
                // Unsubscribe from ContentDownloadProgressChanged event of currently selected schema endpoint
                if (m_SelectedSchemaEndpoint != null)
                {
                    // Unsubscribing with a new delegate instance works because delegate removal
                    // compares target and method, not the instance.
                    m_SelectedSchemaEndpoint.ContentDownloadProgressChanged -= new EventHandler<ContentDownloadProgressChangedEventArgs>(SelectedSchemaEndpoint_ContentDownloadProgressChanged);
                }

                // Change selected schema endpoint
                m_SelectedSchemaEndpoint = value;

                // Subscribe to ContentDownloadProgressChanged event of now selected schema endpoint
                if (m_SelectedSchemaEndpoint != null)
                {
                    m_SelectedSchemaEndpoint.ContentDownloadProgressChanged += new EventHandler<ContentDownloadProgressChangedEventArgs>(SelectedSchemaEndpoint_ContentDownloadProgressChanged);

                    // Enable selction
                    m_ButtonLanguageSelection.Enabled = true;
                }

                // Controls are disabled during the load and re-enabled in finally, so an exception
                // from a child view cannot leave the screen locked.
                try
                {
                    DisableControls();
                    this.UseWaitCursor = true;

                    // Preselect languages
                    SelectedLanguages = PreSelectLanguages(value);

                    // Languages are set before the endpoint so both child views query with the new
                    // filter rather than the previous one.
                    m_ContentPublicationView.SelectedSchemaEndpoint = value;
                    m_ContentLocalStorageView.SelectedSchemaEndpoint = value;
                    m_ContentPublicationView.ReloadData();
                    m_ContentLocalStorageView.ReloadData();
                }
                finally
                {
                    this.UseWaitCursor = false;
                    EnableControls();
                }
            }
        }

        /// <summary>
        /// Holds the language filter.
        /// </summary>
        private CultureInfo[] m_SelectedLanguages = new CultureInfo[] { };

        /// <summary>
        /// Gets or sets an array of <see cref="CultureInfo"/> which represents the language filter.
        /// </summary>
        public CultureInfo[] SelectedLanguages
        {
            get { return m_SelectedLanguages; }
            set
            {
                // Null is rejected here, so the empty array is the only way to express "no
                // filter".
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                m_SelectedLanguages = value;
                try
                {
                    DisableControls();
                    this.UseWaitCursor = true;

                    // Both child views receive the same array instance; changing it afterwards
                    // changes their filter too.
                    m_ContentPublicationView.SelectedLanguages = value;
                    m_ContentLocalStorageView.SelectedLanguages = value;

                    // Update UI
                    if (value != null)
                    {
                        m_TextBoxLanguageFilter.Text = string.Empty;
                        // Builds "de; en" style text; an empty array leaves the box empty.
                        foreach (CultureInfo cultureInfo in m_SelectedLanguages)
                        {
                            m_TextBoxLanguageFilter.Text += cultureInfo.TwoLetterISOLanguageName;
                            m_TextBoxLanguageFilter.Text += "; ";
                        }
                        // Trim last separator, because we added one each run
                        m_TextBoxLanguageFilter.Text = m_TextBoxLanguageFilter.Text.TrimEnd("; ".ToCharArray());
                    }
                    else
                    {
                        m_TextBoxLanguageFilter.Text = "---";
                    }
                }
                finally
                {
                    this.UseWaitCursor = false;
                    EnableControls();
                }
            }
        }

        /// <summary>
        /// Gets all content release informations related to the content publication which are selected.
        /// </summary>
        /// <returns>An array of type <see cref="ContentReleaseInfo"/> for all selected content publication infos.</returns>
        public ContentReleaseInfo[] GetInfos()
        {
            return m_ContentPublicationView.GetInfos();
        }

        /// <summary>
        /// Sets the content release information which shoud be selected in next query.
        /// </summary>
        /// <param name="infos">An array of type <see cref="ContentReleaseInfo"/> for all infos which shoud be selected.</param>
        public void SetInfos(ContentReleaseInfo[] infos)
        {
            m_ContentPublicationView.SetInfos(infos);
        }

        /// <summary>
        /// Disables <see cref="Control"/>s during long running operation.
        /// </summary>
        private void DisableControls()
        {
            m_ComboBoxSchemas.Enabled = false;
            m_ContentPublicationView.Enabled = false;
            m_ContentLocalStorageView.Enabled = false;
        }

        /// <summary>
        /// Enables <see cref="Control"/>s after long running operation finished.
        /// </summary>
        private void EnableControls()
        {
            m_ComboBoxSchemas.Enabled = true;
            m_ContentPublicationView.Enabled = true;
            m_ContentLocalStorageView.Enabled = true;
        }

        /// <summary>
        /// Gets all <see cref="CultureInfo"/> which should be preselected with given schema endpoint.
        /// </summary>
        /// <param name="schemaEndpoint">The <see cref="IClientSchemaEndpoint"/> whose supported languages should be preselected.</param>
        /// <returns>The preselected <see cref="CultureInfo"/>s.</returns>
        private CultureInfo[] PreSelectLanguages(IClientSchemaEndpoint schemaEndpoint)
        {
            // Returns at most one language: German when the endpoint supports it, otherwise the
            // first supported one, and none when the endpoint is null, lookup fails or returns
            // nothing.
            List<CultureInfo> preSelectlanguages = new List<CultureInfo>();

            // Get available languages from client database
            if (schemaEndpoint != null)
            {
                LanguageId[] availableLanguages = null;
                try
                {
                    availableLanguages = schemaEndpoint.GetSupportedLanguages();
                }
                catch (Exception ex)
                {
                    // A failing lookup is logged and treated as no languages, so selecting an
                    // endpoint never throws from here.
                    ex.Log();
                }

                if ((availableLanguages != null) && (availableLanguages.Length > 0))
                {
                    // Select "german" as default language
                    LanguageId preSelectedLanguage = availableLanguages[0];
                    foreach (LanguageId availableLanguage in availableLanguages)
                    {
                        // LCID 1031 is German (Germany); a match ends the search, otherwise the
                        // first entry stays selected.
                        if (availableLanguage.Value == CultureInfo.GetCultureInfo(1031).LCID)
                        {
                            preSelectedLanguage = availableLanguage;
                            break;
                        }
                    }
                    preSelectlanguages.Add(CultureInfo.GetCultureInfo(preSelectedLanguage.Value));
                }
            }

            return preSelectlanguages.ToArray();
        }

        /// <summary>
        /// Handles the SelectedIndexChanged event of the m_ComboBoxSchemas control.
        /// Raises the <see cref="SchemaEndpointSelectionChanged"/> event.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="System.EventArgs"/>. The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void m_ComboBoxSchemas_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The previous endpoint is read before assignment so the event carries both old and
            // new values.
            IClientSchemaEndpoint oldSelectedSchemaEndpoint = SelectedSchemaEndpoint;
            IClientSchemaEndpoint newSelectedSchemaEndpoint = m_ComboBoxSchemas.SelectedItem as IClientSchemaEndpoint;
            SelectionChangedEventArgs<IClientSchemaEndpoint> selectionChangedEventArgs = new SelectionChangedEventArgs<IClientSchemaEndpoint>(oldSelectedSchemaEndpoint, newSelectedSchemaEndpoint);

            // Assigned before raising the event, so subscribers already see the new selection
            // through SelectedSchemaEndpoint.
            SelectedSchemaEndpoint = newSelectedSchemaEndpoint;

            if (SchemaEndpointSelectionChanged != null)
            {
                // The combo box is passed as sender, unlike the other forwarded events, which pass
                // this view.
                SchemaEndpointSelectionChanged(sender, selectionChangedEventArgs);
            }
        }

        /// <summary>
        /// Handles the ContentDownloading event of the m_ContentPublicationView control.
        /// Raises the public event <see cref="ContentDownloading"/>.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="System.EventArgs"/>. The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void m_ContentPublicationView_ContentDownloading(object sender, EventArgs e)
        {
            if (ContentDownloading != null)
            {
                // Re-raised with this view as sender so callers need not know the inner
                // publication view.
                ContentDownloading(this, e);
            }
        }

        /// <summary>
        /// Handles the ContentDownloadCompleted event of the m_ContentPublicationView control.
        /// Raises the public event <see cref="ContentDownloadCompleted"/>.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="System.EventArgs"/>. The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void m_ContentPublicationView_ContentDownloadCompleted(object sender, EventArgs e)
        {
            if (ContentDownloadCompleted != null)
            {
                ContentDownloadCompleted(this, e);
            }
        }

        /// <summary>
        /// Handles the ContentDownloadProgressChanged event of the selected schema endpoint.
        /// Raises the public event <see cref="ContentDownloadProgressChanged"/>.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="ContentDownloadProgressChangedEventArgs"/>. The <see cref="ContentDownloadProgressChangedEventArgs"/> instance containing the event data.</param>
        private void SelectedSchemaEndpoint_ContentDownloadProgressChanged(object sender, ContentDownloadProgressChangedEventArgs e)
        {
            if (ContentDownloadProgressChanged != null)
            {
                // Only progress of the currently selected endpoint arrives here, because the
                // setter moves the subscription.
                ContentDownloadProgressChanged(this, e);
            }
        }

        /// <summary>
        /// Handles the Click event of the m_ButtonLanguageSelection control.
        /// Lets the user choose the language filter from the languages supported by the selected schema endpoint.
        /// </summary>
        /// <param name="sender"><see cref="System.Object"/>. The source of the event.</param>
        /// <param name="e"><see cref="System.EventArgs"/>. The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void m_ButtonLanguageSelection_Click(object sender, EventArgs e)
        {
            LanguageId[] supportedLanguages = null;
            try
            {
                DisableControls();
                this.UseWaitCursor = true;

                // The button is enabled only once an endpoint has been selected, so this call
                // assumes a non-null selection.
                supportedLanguages = SelectedSchemaEndpoint.GetSupportedLanguages();
                CultureInfo[] availableLanguages = supportedLanguages.GetCultureInfos();
                availableLanguages.SortAscendent();

                using (LanguageSelectionDialog languageSelectionDialog = new LanguageSelectionDialog(availableLanguages, SelectedLanguages))
                {
                    DialogResult dialogResult = languageSelectionDialog.ShowDialog();
                    if (dialogResult == DialogResult.OK)
                    {
                        // The setter disables and re-enables controls itself; the outer finally
                        // runs afterwards, so they end enabled.
                        SelectedLanguages = languageSelectionDialog.GetSelectedLanguages();
                        // Explicit reload because, unlike endpoint changes, a language change
                        // alone is followed by a data refresh here.
                        m_ContentLocalStorageView.ReloadData();
                        m_ContentPublicationView.ReloadData();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including from the dialog, is logged and swallowed so the click
                // never crashes the form.
                ex.Log();
            }
            finally
            {
                this.UseWaitCursor = false;
                EnableControls();
            }
        }

        #endregion Event handling
        #region Dispose pattern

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


        #endregion Dispose pattern

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_ContentPublicationView = new Telbetra.STS.Client.UI.Contents.ContentPublicationView();
            this.m_SplitContainer = new System.Windows.Forms.SplitContainer();
            this.m_ContentLocalStorageView = new Telbetra.STS.Client.UI.Contents.ContentLocalStorageView();
            this.m_ComboBoxSchemas = new Telbetra.STS.Client.UI.SchemaEndpoint.ComboBox();
            this.m_ButtonLanguageSelection = new System.Windows.Forms.Button();
            this.m_TextBoxLanguageFilter = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.m_SplitContainer)).BeginInit();
            this.m_SplitContainer.Panel1.SuspendLayout();
            this.m_SplitContainer.Panel2.SuspendLayout();
            this.m_SplitContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_ContentPublicationView
            // 
            this.m_ContentPublicationView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_ContentPublicationView.Location = new System.Drawing.Point(0, 0);
            this.m_ContentPublicationView.Name = "m_ContentPublicationView";
            this.m_ContentPublicationView.SelectedLanguages = null;
            this.m_ContentPublicationView.SelectedSchemaEndpoint = null;
            this.m_ContentPublicationView.Size = new System.Drawing.Size(893, 249);
            this.m_ContentPublicationView.TabIndex = 1;
            // 
            // m_SplitContainer
            // 
            this.m_SplitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_SplitContainer.Location = new System.Drawing.Point(0, 30);
            this.m_SplitContainer.Name = "m_SplitContainer";
            this.m_SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // m_SplitContainer.Panel1
            // 
            this.m_SplitContainer.Panel1.Controls.Add(this.m_ContentPublicationView);
            // 
            // m_SplitContainer.Panel2
            // 
            this.m_SplitContainer.Panel2.Controls.Add(this.m_ContentLocalStorageView);
            this.m_SplitContainer.Size = new System.Drawing.Size(893, 498);
            this.m_SplitContainer.SplitterDistance = 249;
            this.m_SplitContainer.TabIndex = 3;
            // 
            // m_ContentLocalStorageView
            // 
            this.m_ContentLocalStorageView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_ContentLocalStorageView.Location = new System.Drawing.Point(0, 0);
            this.m_ContentLocalStorageView.Name = "m_ContentLocalStorageView";
            this.m_ContentLocalStorageView.SelectedLanguages = null;
            this.m_ContentLocalStorageView.SelectedSchemaEndpoint = null;
            this.m_ContentLocalStorageView.Size = new System.Drawing.Size(893, 245);
            this.m_ContentLocalStorageView.TabIndex = 2;
            // 
            // m_ComboBoxSchemas
            // 
            this.m_ComboBoxSchemas.AutoSize = true;
            this.m_ComboBoxSchemas.DropDownWidth = 209;
            this.m_ComboBoxSchemas.FlatStyle = System.Windows.Forms.FlatStyle.Standard;
            this.m_ComboBoxSchemas.FormatInfo = null;
            this.m_ComboBoxSchemas.FormatString = "";
            this.m_ComboBoxSchemas.FormattingEnabled = true;
            this.m_ComboBoxSchemas.IntegralHeight = true;
            this.m_ComboBoxSchemas.ItemHeight = 13;
            this.m_ComboBoxSchemas.Location = new System.Drawing.Point(3, 3);
            this.m_ComboBoxSchemas.MaxDropDownItems = 8;
            this.m_ComboBoxSchemas.MaxLength = 0;
            this.m_ComboBoxSchemas.Name = "m_ComboBoxSchemas";
            this.m_ComboBoxSchemas.SelectedIndex = -1;
            this.m_ComboBoxSchemas.Size = new System.Drawing.Size(207, 21);
            this.m_ComboBoxSchemas.TabIndex = 0;
            this.m_ComboBoxSchemas.SelectedIndexChanged += new System.EventHandler(this.m_ComboBoxSchemas_SelectedIndexChanged);
            // 
            // m_ButtonLanguageSelection
            // 
            this.m_ButtonLanguageSelection.Enabled = false;
            this.m_ButtonLanguageSelection.Location = new System.Drawing.Point(216, 3);
            this.m_ButtonLanguageSelection.Name = "m_ButtonLanguageSelection";
            this.m_ButtonLanguageSelection.Size = new System.Drawing.Size(129, 23);
            this.m_ButtonLanguageSelection.TabIndex = 4;
            this.m_ButtonLanguageSelection.Tag = "sts.client.language_selection";
            this.m_ButtonLanguageSelection.Text = "&Language selection...";
            this.m_ButtonLanguageSelection.UseVisualStyleBackColor = true;
            this.m_ButtonLanguageSelection.Click += new System.EventHandler(this.m_ButtonLanguageSelection_Click);
            // 
            // m_TextBoxLanguageFilter
            // 
            this.m_TextBoxLanguageFilter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_TextBoxLanguageFilter.Location = new System.Drawing.Point(351, 5);
            this.m_TextBoxLanguageFilter.Name = "m_TextBoxLanguageFilter";
            this.m_TextBoxLanguageFilter.ReadOnly = true;
            this.m_TextBoxLanguageFilter.Size = new System.Drawing.Size(446, 20);
            this.m_TextBoxLanguageFilter.TabIndex = 5;
            // 
            // SchemaView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_TextBoxLanguageFilter);
            this.Controls.Add(this.m_ButtonLanguageSelection);
            this.Controls.Add(this.m_SplitContainer);
            this.Controls.Add(this.m_ComboBoxSchemas);
            this.Name = "SchemaView";
            this.Size = new System.Drawing.Size(896, 531);
            this.Load += new System.EventHandler(this.SchemaView_Load);
            this.m_SplitContainer.Panel1.ResumeLayout(false);
            this.m_SplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_SplitContainer)).EndInit();
            this.m_SplitContainer.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion Component Designer generated code
    }
}
