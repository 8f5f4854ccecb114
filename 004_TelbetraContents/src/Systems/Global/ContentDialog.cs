/*
 * Shows a dialog that lists content releases available for download in five list-view groups
 * (updates, hotfixes, E-Control, prerequisites, licenses), next to labels with the current
 * installed status. The constructor places the form over the owner window and localizes its texts
 * through ResourceManager.Default. It then turns each non-null release into a checkable
 * ListViewItem whose Tag holds the release object and whose group comes from its SchemaId or, for
 * updates, from the overload used. When an item is checked, the ItemChecked handler unchecks the
 * other items in its group and keeps an update from being checked together with any other content.
 * After the dialog closes, callers read the choices through the GetSelected methods, which filter
 * CheckedItems by group and turn each Tag back into its release type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using Telbetra.Contents.Systems.EControl;
using Telbetra.Contents.Systems.Hotfixes;
using Telbetra.Contents.Systems.Prerequisites;
using Telbetra.Contents.Systems.Updates;
using Telbetra.Framework.ApplicationServices.Resources;
using Telbetra.Framework.Interop.Win32;
using Telbetra.STS.Client;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Sequences;



namespace Telbetra.Contents.Systems.Global
{
    /// <summary>
    /// Provides information about and allows to select pending contents to download.
    /// </summary>
    /// <remarks>
    /// <para>
    /// Since this class inherits from <see cref="Form" /> it has itself to mimic
    /// standard dialog modality. Therefore it is required to always pass in a valid owner window when
    /// initiating the instance. This will also be used to determine the position of this dialog.
    /// </para>
    /// </remarks>
    public class ContentDialog : Form
    {
        // private fields
        // --------------

        private IWin32Window m_OwnerWindow = null;

        /// <summary>
        /// The five groups are created in the constructor. ToListViewItem and the GetSelected
        /// methods compare against these exact instances, so they must not be replaced once items
        /// exist.
        /// </summary>
        private ListViewGroup m_ListViewGroupUpdates = null;
        private ListViewGroup m_ListViewGroupHotfixes = null;
        private ListViewGroup m_ListViewGroupEControl = null;
        private ListViewGroup m_ListViewGroupPrerequisites = null;
        private ListViewGroup m_ListViewGroupLicenses = null;
        /// <summary>
        /// Designer container, disposed in Dispose only when it is not null.
        /// </summary>
        private IContainer components = null;
        private Button m_ButtonCancel;
        private Button m_ButtonDownload;
        private GroupBox m_GroupBoxCurrentStatus;
        private Label m_LabelUpdatesStatus;
        private Label m_LabelHotfixesStatus;
        private Label m_LabelEControlStatus;
        private Label m_LabelPrerequisitesStatus;
        /// <summary>
        /// Value labels next to the captions, filled by the constructor from the ContentStatus
        /// arguments.
        /// </summary>
        private Label m_LabelUpdatesStatusValue;
        private Label m_LabelHotfixesStatusValue;
        private Label m_LabelPrerequisitesStatusValue;
        private Label m_LabelEControlStatusValue;
        /// <summary>
        /// A checkbox list holding one item per release; each item's Tag is the release object the
        /// GetSelected methods return.
        /// </summary>
        private ListView m_ListViewContents;
        private Label m_LabelHints;



        // ctors/dtor
        // ----------

        /// <summary>
        /// Creates and initializes a new instance of the <see cref="ContentDialog" /> class.
        /// </summary>
        /// <param name="ownerWindow">The owner <see cref="IWin32Window" /> that is used to determine the position of this dialog. <c>null</c> will center this dialog the screen.</param>
        /// <param name="statusUpdates">A <see cref="ContentStatus" /> object that specifies the current version of the software.</param>
        /// <param name="statusHotfixes">A <see cref="ContentStatus" /> object that specifies the current version of the hotfix information (<see cref="SchemaId.Hotfixes" />).</param>
        /// <param name="statusEControl">A <see cref="ContentStatus" /> object that specifies the current version of the E-Control library information (<see cref="SchemaId.EControl" />).</param>
        /// <param name="statusPrerequisites">A <see cref="ContentStatus" /> object that specifies the current version of the prerequisites information (<see cref="SchemaId.Prerequisites" />).</param>
        /// <param name="statusLicenses">A <see cref="ContentStatus" /> object that specifies the current state of the licenses information (<see cref="SchemaId.Licenses" />).</param>
        /// <param name="releasedUpdates">An enumerable set of <see cref="UpdateContentReleaseInfo" /> objects that specifies the updates available for download along with some metadata.</param>
        /// <param name="releasedHotfixes">An enumerable set of <see cref="HotfixContentReleaseInfo" /> objects that specifies the hotfixes available for download along with some metadata. Optional, can be <c>null</c>.</param>
        /// <param name="releasedEControl">An enumerable set of <see cref="EControlContentReleaseInfo" /> objects that specifies the E-Control version available for download along with some metadata. Optional, can be <c>null</c>.</param>
        /// <param name="releasedPrerequisites">An enumerable set of <see cref="PrerequisitesContentReleaseInfo" /> objects that specifies the prerequisites information available for download along with some metadata. Optional, can be <c>null</c>.</param>
        /// <param name="releasedLicenses">An enumerable set of <see cref="ContentReleaseInfo" /> objects that specifies the licenses information available for download along with some metadata. Optional, can be <c>null</c>.</param>
        public ContentDialog(IWin32Window ownerWindow,
            ContentStatus statusUpdates, ContentStatus statusHotfixes, ContentStatus statusEControl, ContentStatus statusPrerequisites, ContentStatus statusLicenses,
            IEnumerable <UpdateContentReleaseInfo> releasedUpdates, IEnumerable <HotfixContentReleaseInfo> releasedHotfixes, IEnumerable <EControlContentReleaseInfo> releasedEControl, IEnumerable <PrerequisitesContentReleaseInfo> releasedPrerequisites, IEnumerable <ContentReleaseInfo> releasedLicenses)
        {
            // Must run first, because every control field used below stays null until the designer
            // code creates it.
            InitializeComponent();

            // The private setter means the owner can only be set here; it is exposed read-only
            // through OwnerWindow.
            this.OwnerWindow = ownerWindow;

            if (ownerWindow != null)
            {
                System.Drawing.Rectangle location = System.Drawing.Rectangle.Empty;

                // User32.GetWindowRect is asked for the owner's rectangle. When it returns false,
                // the primary screen's working area serves as the reference area instead.
                if (!User32.GetWindowRect(ownerWindow.Handle, ref location))
                {
                    location = Screen.PrimaryScreen.WorkingArea;
                }

                int parentWidth = location.Width;
                int parentHeight = location.Height;

                // Centres the dialog over the reference area using integer division. For example,
                // Left 100, Width 800 and a dialog Width of 720 give 400 + 100 - 360 = 140.
                int left = parentWidth / 2 + location.Left - (this.Width / 2);
                int top = parentHeight / 2 + location.Top - (this.Height / 2);

                // This position takes effect because the designer code sets StartPosition to
                // Manual.
                this.Location = new Point(left, top);
            }
            else
            {
                // Without an owner, the Manual start position is replaced so that Windows centres
                // the form on the screen.
                this.StartPosition = FormStartPosition.CenterScreen;
            }

            // Create list view groups
            m_ListViewGroupUpdates = new ListViewGroup(ResourceManager.Default.GetString("KC_UPDATES_INFO"));
            // Group headers come from resource strings, so their text follows the resource
            // language.
            m_ListViewGroupHotfixes = new ListViewGroup(ResourceManager.Default.GetString("KC_HOTFIXES_INFO"));
            m_ListViewGroupEControl = new ListViewGroup(ResourceManager.Default.GetString("KC_ECONTROL_INFO"));
            m_ListViewGroupPrerequisites = new ListViewGroup(ResourceManager.Default.GetString("KC_PREREQUISITES_INFO"));
            m_ListViewGroupLicenses = new ListViewGroup(ResourceManager.Default.GetString("KC_LICENSES_INFO"));

            // All five headers use the same left alignment.
            m_ListViewGroupUpdates.HeaderAlignment = HorizontalAlignment.Left;
            m_ListViewGroupHotfixes.HeaderAlignment = HorizontalAlignment.Left;
            m_ListViewGroupEControl.HeaderAlignment = HorizontalAlignment.Left;
            m_ListViewGroupPrerequisites.HeaderAlignment = HorizontalAlignment.Left;
            m_ListViewGroupLicenses.HeaderAlignment = HorizontalAlignment.Left;

            // Update dialog texts
            this.Text = ResourceManager.Default.GetString("KC_CONTENT_DIALOG_TEXT");
            // These overwrite the designer's texts, which only works because InitializeComponent
            // has already run.
            m_ButtonCancel.Text = ResourceManager.Default.GetString("KC_CONTENT_DIALOG_CANCEL");
            m_ButtonDownload.Text = ResourceManager.Default.GetString("KC_CONTENT_DIALOG_DOWNLOAD");
            m_GroupBoxCurrentStatus.Text = ResourceManager.Default.GetString("KC_CONTENT_DIALOG_CURRENT_STATUS");
            m_LabelHints.Text = ResourceManager.Default.GetString("KC_CONTENT_DIALOG_HINT");

            // Each caption gets a colon appended to the resource string.
            m_LabelPrerequisitesStatus.Text = ResourceManager.Default.GetString("KC_PREREQUISITES") + ':';
            m_LabelEControlStatus.Text = ResourceManager.Default.GetString("KC_ECONTROL") + ':';
            m_LabelHotfixesStatus.Text = ResourceManager.Default.GetString("KC_HOTFIXES") + ':';
            m_LabelUpdatesStatus.Text = ResourceManager.Default.GetString("KC_UPDATES") + ':';

            // Add all groups to list view
            m_ListViewContents.Groups.Add(m_ListViewGroupUpdates);
            // The order of adding sets the order in which the groups are shown: updates, hotfixes,
            // E-Control, prerequisites, licenses.
            m_ListViewContents.Groups.Add(m_ListViewGroupHotfixes);
            m_ListViewContents.Groups.Add(m_ListViewGroupEControl);
            m_ListViewContents.Groups.Add(m_ListViewGroupPrerequisites);
            m_ListViewContents.Groups.Add(m_ListViewGroupLicenses);


            // These `as` casts give null for any other value type. The hotfix, E-Control and
            // prerequisite results are dereferenced below without a check, so callers must pass
            // those types.
            var hotfixesVersionSequenceElement = statusHotfixes.Value as PatchVersionSequenceElement;
            var eControlVersionSequenceElement = statusEControl.Value as PatchVersionSequenceElement;
            var prerequisiteVersionSequenceElement = statusPrerequisites.Value as VersionSequenceElement;
            var updatesVersionSequenceElement = statusUpdates.Value as VersionSequenceElement;
            var licensesDateTimeSequenceElement = statusLicenses.Value as DateTimeSequenceElement;

            // The updates label shows the raw ToString of the status value rather than the cast
            // element.
            m_LabelUpdatesStatusValue.Text = statusUpdates.Value.ToString();

            // Patch is nullable. A missing patch shows "-"; otherwise only the patch number is
            // shown, so Patch 2 appears as "2".
            if (!hotfixesVersionSequenceElement.Value.Patch.HasValue)
            {
                m_LabelHotfixesStatusValue.Text = "-";
            }
            else
            {
                m_LabelHotfixesStatusValue.Text = hotfixesVersionSequenceElement.Value.Patch.ToString();
            }

            // Same rule as for hotfixes: "-" when there is no patch, otherwise the patch number.
            if (!eControlVersionSequenceElement.Value.Patch.HasValue)
            {
                m_LabelEControlStatusValue.Text = "-";
            }
            else
            {
                m_LabelEControlStatusValue.Text = eControlVersionSequenceElement.Value.Patch.ToString();
            }

            m_LabelPrerequisitesStatusValue.Text = prerequisiteVersionSequenceElement.Value.ToString(3);

            // Update group contents
            foreach (UpdateContentReleaseInfo releasedUpdateInfo in releasedUpdates)
            {
                // Null entries are skipped rather than letting ToListViewItem throw.
                // releasedUpdates itself is enumerated without a null check, unlike the four
                // optional sets below.
                if (releasedUpdateInfo != null)
                {
                    // Putting the status first picks the update-specific overload, which
                    // calculates the size and always uses the updates group.
                    m_ListViewContents.Items.Add(ToListViewItem(updatesVersionSequenceElement, releasedUpdateInfo));
                }
            }

            // A null set simply leaves its group empty.
            if (releasedHotfixes != null)
            {
                foreach (HotfixContentReleaseInfo releasedHotfixInfo in releasedHotfixes)
                {
                    if (releasedHotfixInfo != null)
                    {
                        // Hotfixes are checked for local availability against the program's
                        // version element, not the hotfix status.
                        m_ListViewContents.Items.Add(ToListViewItem(releasedHotfixInfo, updatesVersionSequenceElement));
                    }
                }
            }

            if (releasedEControl != null)
            {
                foreach (EControlContentReleaseInfo releasedEControlInfo in releasedEControl)
                {
                    if (releasedEControlInfo != null)
                    {
                        // E-Control releases use the same program version element for the local
                        // check.
                        m_ListViewContents.Items.Add(ToListViewItem(releasedEControlInfo, updatesVersionSequenceElement));
                    }
                }
            }

            if (releasedPrerequisites != null)
            {
                foreach (PrerequisitesContentReleaseInfo releasedPrerequisitesInfo in releasedPrerequisites)
                {
                    if (releasedPrerequisitesInfo != null)
                    {
                        // Prerequisite releases also take the program version element for the
                        // local marker.
                        m_ListViewContents.Items.Add(ToListViewItem(releasedPrerequisitesInfo, updatesVersionSequenceElement));
                    }
                }
            }

            if (releasedLicenses != null)
            {
                foreach (ContentReleaseInfo releasedLicensesInfo in releasedLicenses)
                {
                    if (releasedLicensesInfo != null)
                    {
                        // No version element is passed, so license items never get the local
                        // marker.
                        m_ListViewContents.Items.Add(ToListViewItem(releasedLicensesInfo));
                    }
                }
            }
        }
        #region public methods
        /// <summary>
        /// Returns the <see cref="UpdateContentReleaseInfo" /> objects belonging to checked items in the main view.
        /// </summary>
        public UpdateContentReleaseInfo[] GetSelectedUpdates()
        {
            // Walks CheckedItems and keeps only items whose group is the updates group instance.
            // The result is an empty array, never null, when nothing is checked.
            List <UpdateContentReleaseInfo> returnValue = new List <UpdateContentReleaseInfo>();

            foreach (ListViewItem currentItem in m_ListViewContents.CheckedItems)
            {
                if (currentItem.Group == m_ListViewGroupUpdates)
                {
                    // The hard cast holds because only the update overload creates items in this
                    // group, always with an UpdateContentReleaseInfo Tag.
                    returnValue.Add((UpdateContentReleaseInfo) currentItem.Tag);
                }
            }

            // Because the ItemChecked handler unchecks the others, this array holds at most one
            // element.
            return returnValue.ToArray();
        }

        /// <summary>
        /// Returns the <see cref="HotfixContentReleaseInfo" /> objects belonging to checked items in the main view.
        /// </summary>
        public HotfixContentReleaseInfo[] GetSelectedHotfixes()
        {
            // Same filtering as GetSelectedUpdates, restricted to the hotfixes group.
            List <HotfixContentReleaseInfo> returnValue = new List <HotfixContentReleaseInfo>();

            foreach (ListViewItem currentItem in m_ListViewContents.CheckedItems)
            {
                if (currentItem.Group == m_ListViewGroupHotfixes)
                {
                    returnValue.Add((HotfixContentReleaseInfo) currentItem.Tag);
                }
            }

            return returnValue.ToArray();
        }

        /// <summary>
        /// Returns the <see cref="EControlContentReleaseInfo" /> objects belonging to checked items in the main view.
        /// </summary>
        public EControlContentReleaseInfo[] GetSelectedEControl()
        {
            // Filters checked items down to the E-Control group; any other check state is ignored.
            List <EControlContentReleaseInfo> returnValue = new List <EControlContentReleaseInfo>();

            foreach (ListViewItem currentItem in m_ListViewContents.CheckedItems)
            {
                if (currentItem.Group == m_ListViewGroupEControl)
                {
                    returnValue.Add((EControlContentReleaseInfo) currentItem.Tag);
                }
            }

            return returnValue.ToArray();
        }

        /// <summary>
        /// Returns the <see cref="PrerequisitesContentReleaseInfo" /> objects belonging to checked items in the main view.
        /// </summary>
        public PrerequisitesContentReleaseInfo[] GetSelectedPrerequisites()
        {
            // Filters checked items down to the prerequisites group.
            List <PrerequisitesContentReleaseInfo> returnValue = new List <PrerequisitesContentReleaseInfo>();

            foreach (ListViewItem currentItem in m_ListViewContents.CheckedItems)
            {
                if (currentItem.Group == m_ListViewGroupPrerequisites)
                {
                    returnValue.Add((PrerequisitesContentReleaseInfo) currentItem.Tag);
                }
            }

            return returnValue.ToArray();
        }

        /// <summary>
        /// Returns the <see cref="ContentReleaseInfo" /> objects belonging to checked items in the main view.
        /// </summary>
        public ContentReleaseInfo[] GetSelectedLicenses()
        {
            // Filters checked items down to the licenses group.
            List <ContentReleaseInfo> returnValue = new List <ContentReleaseInfo>();

            foreach (ListViewItem currentItem in m_ListViewContents.CheckedItems)
            {
                if (currentItem.Group == m_ListViewGroupLicenses)
                {
                    // Unlike the other getters, this uses `as`, so a Tag of another type would add
                    // a null entry instead of throwing.
                    returnValue.Add(currentItem.Tag as ContentReleaseInfo);
                }
            }

            return returnValue.ToArray();
        }

        #endregion
        #region private methods
        /// <summary>
        /// Converts the specified <see cref="ContentReleaseInfo" /> object to an associated
        /// <see cref="ListViewItem" /> object with correct <see cref="ListViewGroup" />.
        /// </summary>
        /// <param name="releasedContent">Released content to convert.</param>
        /// <param name="status">Current program version used to check for locally available content. Optional, can be <c>null</c>.</param>
        private ListViewItem ToListViewItem(ContentReleaseInfo releasedContent, VersionSequenceElement status = null)
        {
            // The constructor already skips null entries, so this only guards direct calls.
            if (releasedContent == null)
            {
                throw new ArgumentNullException("releasedContent");
            }

            // The item text is built as "status (size)", with an optional local marker appended.
            StringBuilder stringBuilder = new StringBuilder(releasedContent.Status.Value.ToString());

            stringBuilder.Append(" (");
            stringBuilder.Append(releasedContent.TotalSize.ToString(true));
            stringBuilder.Append(")");

            // The marker is added only when a version element was given and
            // DownloadConfiguration.IsLocal reports the release as available locally.
            if (status!=null &&  DownloadConfiguration.IsLocal(status.Value, releasedContent))
            {
                stringBuilder.Append(" – ");
                stringBuilder.Append(ResourceManager.Default.GetString("KC_CONTENT_DIALOG_LOCAL"));
            }

            // Stays null when SchemaId matches none of the five ids. Such an item is added without
            // a group, and none of the GetSelected methods can return it.
            ListViewGroup listViewGroup = null;

            if (releasedContent.SchemaId == SchemaId.Updates)
            {
                listViewGroup = m_ListViewGroupUpdates;
            }
            else if (releasedContent.SchemaId == SchemaId.Hotfixes)
            {
                listViewGroup = m_ListViewGroupHotfixes;
            }
            else if (releasedContent.SchemaId == SchemaId.EControl)
            {
                listViewGroup = m_ListViewGroupEControl;
            }
            else if (releasedContent.SchemaId == SchemaId.Prerequisites)
            {
                listViewGroup = m_ListViewGroupPrerequisites;
            }
            else if (releasedContent.SchemaId == SchemaId.Licenses)
            {
                listViewGroup = m_ListViewGroupLicenses;
            }

            // The Tag keeps the release so the GetSelected methods can recover it from the checked
            // items.
            return new ListViewItem(stringBuilder.ToString(), listViewGroup) { Tag = releasedContent };
        }

        /// <summary>
        /// Update-specific overload: the size comes from CalculateSize instead of TotalSize, and
        /// status is dereferenced without a null check, so the constructor must supply the updates
        /// version element.
        /// </summary>
        private ListViewItem ToListViewItem(VersionSequenceElement status, UpdateContentReleaseInfo releasedContent)
        {
            if (releasedContent == null)
            {
                throw new ArgumentNullException("releasedContent");
            }

            StringBuilder stringBuilder = new StringBuilder(releasedContent.Status.Value.ToString());

            stringBuilder.Append(" (");
            stringBuilder.Append(releasedContent.CalculateSize().ToString(true, true));
            stringBuilder.Append(")");

            // Marks the update as locally available when DownloadConfiguration.IsLocal says so for
            // the given program version.
            if (DownloadConfiguration.IsLocal(status.Value, releasedContent))
            {
                stringBuilder.Append(" - ");
                stringBuilder.Append(ResourceManager.Default.GetString("KC_CONTENT_DIALOG_LOCAL"));
            }

            // The group is fixed to updates here, whatever the release's SchemaId is.
            ListViewItem listViewItem = new ListViewItem(stringBuilder.ToString(), m_ListViewGroupUpdates);
            listViewItem.Tag = releasedContent;

            return listViewItem;
        }
        #endregion
        #region eventhandler
        /// <summary>
        /// Raised for every check change, including the unchecks done below. Those re-enter with
        /// Checked false and only recompute the button state.
        /// </summary>
        private void m_ListViewContents_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            ListViewItem listViewItem = e.Item;

            // Only checking applies the exclusivity rules; unchecking leaves the other items as
            // they are. For example, with a hotfix and an E-Control item checked, checking an
            // update clears both; checking a prerequisite afterwards clears the update.
            if (listViewItem.Checked)
            {
                foreach (ListViewItem currentItem in m_ListViewContents.Items)
                {
                    // The item that was just checked is skipped so it stays checked.
                    if (currentItem != listViewItem)
                    {
                        if (listViewItem.Group == m_ListViewGroupUpdates)
                        {
                            // automatically uncheck everything else if selecting a program
                            currentItem.Checked = false;
                        }

                        if (currentItem.Group == m_ListViewGroupUpdates)
                        {
                            // automatically uncheck all programs if selecting any other content
                            currentItem.Checked = false;
                        }

                        if (currentItem.Group == listViewItem.Group)
                        {
                            // uncheck other items in group
                            currentItem.Checked = false;
                        }
                    }
                }
            }

            // The Download button carries DialogResult.OK, so the dialog can close with OK only
            // while at least one item is checked.
            m_ButtonDownload.Enabled = (m_ListViewContents.CheckedItems.Count > 0);

            // Repaints the form right away so the changed check marks and button state appear
            // together.
            Refresh();
        }

        #endregion
        #region	polymorphism


        /// <summary>
        /// Runs once when the form is first shown, after the base class has raised the Shown event.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            try
            {
                // Any exception from forcing the foreground window is ignored, so showing the
                // dialog never fails at this step.
                Helper.SetForegroundWindowForced(this.Handle);
            }
            catch
            {
                // intentionally swallow exception
            }

            // Runs whether or not the forced foreground call succeeded.
            this.BringToFront();
        }
        /// <summary>
        /// Standard designer disposal: the components container is released only on explicit
        /// disposal, then the base class cleans up the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion
        #region properties
        /// <summary>
        /// Gets the <see cref="IWin32Window" /> reference used to determine the position of this dialog.
        /// </summary>
        public IWin32Window OwnerWindow
        {
            // Returns the owner passed to the constructor, which may be null when the dialog was
            // centred on the screen.
            get
            {
                return m_OwnerWindow;
            }

            // Private, so the value is set only by the constructor.
            private set
            {
                m_OwnerWindow = value;
            }
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ContentDialog));
            this.m_ButtonCancel = new System.Windows.Forms.Button();
            this.m_ButtonDownload = new System.Windows.Forms.Button();
            this.m_GroupBoxCurrentStatus = new System.Windows.Forms.GroupBox();
            this.m_LabelPrerequisitesStatusValue = new System.Windows.Forms.Label();
            this.m_LabelEControlStatusValue = new System.Windows.Forms.Label();
            this.m_LabelHotfixesStatusValue = new System.Windows.Forms.Label();
            this.m_LabelUpdatesStatusValue = new System.Windows.Forms.Label();
            this.m_LabelPrerequisitesStatus = new System.Windows.Forms.Label();
            this.m_LabelEControlStatus = new System.Windows.Forms.Label();
            this.m_LabelHotfixesStatus = new System.Windows.Forms.Label();
            this.m_LabelUpdatesStatus = new System.Windows.Forms.Label();
            this.m_ListViewContents = new System.Windows.Forms.ListView();
            this.m_LabelHints = new System.Windows.Forms.Label();
            this.m_GroupBoxCurrentStatus.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_ButtonCancel
            // 
            this.m_ButtonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_ButtonCancel.Location = new System.Drawing.Point(606, 496);
            this.m_ButtonCancel.Name = "m_ButtonCancel";
            this.m_ButtonCancel.Size = new System.Drawing.Size(101, 23);
            this.m_ButtonCancel.TabIndex = 0;
            this.m_ButtonCancel.Text = "&Abbrechen";
            this.m_ButtonCancel.UseVisualStyleBackColor = true;
            // 
            // m_ButtonDownload
            // 
            this.m_ButtonDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonDownload.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_ButtonDownload.Enabled = false;
            this.m_ButtonDownload.Location = new System.Drawing.Point(434, 496);
            this.m_ButtonDownload.Name = "m_ButtonDownload";
            this.m_ButtonDownload.Size = new System.Drawing.Size(166, 23);
            this.m_ButtonDownload.TabIndex = 1;
            this.m_ButtonDownload.Text = "&Herunterladen";
            this.m_ButtonDownload.UseVisualStyleBackColor = true;
            // 
            // m_GroupBoxCurrentStatus
            // 
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelPrerequisitesStatusValue);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelEControlStatusValue);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelHotfixesStatusValue);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelUpdatesStatusValue);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelPrerequisitesStatus);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelEControlStatus);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelHotfixesStatus);
            this.m_GroupBoxCurrentStatus.Controls.Add(this.m_LabelUpdatesStatus);
            this.m_GroupBoxCurrentStatus.Location = new System.Drawing.Point(12, 12);
            this.m_GroupBoxCurrentStatus.Name = "m_GroupBoxCurrentStatus";
            this.m_GroupBoxCurrentStatus.Size = new System.Drawing.Size(265, 118);
            this.m_GroupBoxCurrentStatus.TabIndex = 2;
            this.m_GroupBoxCurrentStatus.TabStop = false;
            this.m_GroupBoxCurrentStatus.Text = "Aktueller Status";
            // 
            // m_LabelPrerequisitesStatusValue
            // 
            this.m_LabelPrerequisitesStatusValue.AutoSize = true;
            this.m_LabelPrerequisitesStatusValue.Location = new System.Drawing.Point(175, 93);
            this.m_LabelPrerequisitesStatusValue.Name = "m_LabelPrerequisitesStatusValue";
            this.m_LabelPrerequisitesStatusValue.Size = new System.Drawing.Size(46, 13);
            this.m_LabelPrerequisitesStatusValue.TabIndex = 7;
            this.m_LabelPrerequisitesStatusValue.Text = "1.28.3.0";
            // 
            // m_LabelEControlStatusValue
            // 
            this.m_LabelEControlStatusValue.AutoSize = true;
            this.m_LabelEControlStatusValue.Location = new System.Drawing.Point(175, 71);
            this.m_LabelEControlStatusValue.Name = "m_LabelEControlStatusValue";
            this.m_LabelEControlStatusValue.Size = new System.Drawing.Size(13, 13);
            this.m_LabelEControlStatusValue.TabIndex = 6;
            this.m_LabelEControlStatusValue.Text = "5";
            // 
            // m_LabelHotfixesStatusValue
            // 
            this.m_LabelHotfixesStatusValue.AutoSize = true;
            this.m_LabelHotfixesStatusValue.Location = new System.Drawing.Point(175, 48);
            this.m_LabelHotfixesStatusValue.Name = "m_LabelHotfixesStatusValue";
            this.m_LabelHotfixesStatusValue.Size = new System.Drawing.Size(13, 13);
            this.m_LabelHotfixesStatusValue.TabIndex = 5;
            this.m_LabelHotfixesStatusValue.Text = "2";
            // 
            // m_LabelUpdatesStatusValue
            // 
            this.m_LabelUpdatesStatusValue.AutoSize = true;
            this.m_LabelUpdatesStatusValue.Location = new System.Drawing.Point(175, 26);
            this.m_LabelUpdatesStatusValue.Name = "m_LabelUpdatesStatusValue";
            this.m_LabelUpdatesStatusValue.Size = new System.Drawing.Size(55, 13);
            this.m_LabelUpdatesStatusValue.TabIndex = 4;
            this.m_LabelUpdatesStatusValue.Text = "7.9.4.0.25";
            // 
            // m_LabelPrerequisitesStatus
            // 
            this.m_LabelPrerequisitesStatus.Location = new System.Drawing.Point(23, 93);
            this.m_LabelPrerequisitesStatus.Name = "m_LabelPrerequisitesStatus";
            this.m_LabelPrerequisitesStatus.Size = new System.Drawing.Size(70, 13);
            this.m_LabelPrerequisitesStatus.TabIndex = 3;
            this.m_LabelPrerequisitesStatus.Text = "Prerequisites:";
            this.m_LabelPrerequisitesStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // m_LabelEControlStatus
            // 
            this.m_LabelEControlStatus.Location = new System.Drawing.Point(40, 71);
            this.m_LabelEControlStatus.Name = "m_LabelEControlStatus";
            this.m_LabelEControlStatus.Size = new System.Drawing.Size(53, 13);
            this.m_LabelEControlStatus.TabIndex = 2;
            this.m_LabelEControlStatus.Text = "E-Control:";
            this.m_LabelEControlStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // m_LabelHotfixesStatus
            // 
            this.m_LabelHotfixesStatus.Location = new System.Drawing.Point(49, 48);
            this.m_LabelHotfixesStatus.Name = "m_LabelHotfixesStatus";
            this.m_LabelHotfixesStatus.Size = new System.Drawing.Size(43, 13);
            this.m_LabelHotfixesStatus.TabIndex = 1;
            this.m_LabelHotfixesStatus.Text = "Hotfixe:";
            this.m_LabelHotfixesStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // m_LabelUpdatesStatus
            // 
            this.m_LabelUpdatesStatus.Location = new System.Drawing.Point(6, 26);
            this.m_LabelUpdatesStatus.Name = "m_LabelUpdatesStatus";
            this.m_LabelUpdatesStatus.Size = new System.Drawing.Size(86, 13);
            this.m_LabelUpdatesStatus.TabIndex = 0;
            this.m_LabelUpdatesStatus.Text = "Telbetra-Programm:";
            this.m_LabelUpdatesStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // m_ListViewContents
            // 
            this.m_ListViewContents.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ListViewContents.CheckBoxes = true;
            this.m_ListViewContents.LabelWrap = false;
            this.m_ListViewContents.Location = new System.Drawing.Point(12, 136);
            this.m_ListViewContents.Name = "m_ListViewContents";
            this.m_ListViewContents.Size = new System.Drawing.Size(694, 354);
            this.m_ListViewContents.TabIndex = 4;
            this.m_ListViewContents.UseCompatibleStateImageBehavior = false;
            this.m_ListViewContents.View = System.Windows.Forms.View.SmallIcon;
            this.m_ListViewContents.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.m_ListViewContents_ItemChecked);
            // 
            // m_LabelHints
            // 
            this.m_LabelHints.Location = new System.Drawing.Point(283, 23);
            this.m_LabelHints.Name = "m_LabelHints";
            this.m_LabelHints.Size = new System.Drawing.Size(423, 107);
            this.m_LabelHints.TabIndex = 5;
            this.m_LabelHints.Text = "<Hinweise>";
            // 
            // ContentDialog
            // 
            this.AcceptButton = this.m_ButtonDownload;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.m_ButtonCancel;
            this.ClientSize = new System.Drawing.Size(718, 531);
            this.Controls.Add(this.m_LabelHints);
            this.Controls.Add(this.m_ListViewContents);
            this.Controls.Add(this.m_GroupBoxCurrentStatus);
            this.Controls.Add(this.m_ButtonDownload);
            this.Controls.Add(this.m_ButtonCancel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "ContentDialog";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Telbetra-Aktualisierungen";
            this.m_GroupBoxCurrentStatus.ResumeLayout(false);
            this.m_GroupBoxCurrentStatus.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
