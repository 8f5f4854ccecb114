/*
 * A WinForms dialog that lists downloaded message contents as links in a left column and shows the
 * selected message's index.htm in an embedded browser on the right. The constructor copies the
 * contents and requires the schema endpoint and message service, and the Load handler builds one
 * link per content, styling each as read or unread by asking the service, then selects the first.
 * Selecting a link makes it the only open link, points the browser at that content's appendix,
 * sets the window title from the download time and marks the message read through the service.
 * Each MessageLinkLabel restyles itself whenever its open or visited flag changes.
 */
using Telbetra.Contents.Systems.Messaging.Services;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Globalization;
using Telbetra.Framework.Interop.Win32;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared.Contents;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Telbetra.Contents.Systems.Messaging
{
  public class MessageDialog : Form
  {
    private List<ContentLocal> m_LocalContents = new List<ContentLocal>();
    private IClientSchemaEndpoint m_SchemaEndpoint;
    private ShowMessagesService m_ShowMessageService;
    /// <summary>
    /// Holds every link built in the Load handler, so that SelectMessage can close the previously
    /// open link; cleared in Dispose.
    /// </summary>
    private List<MessageLinkLabel> m_LinkLabels = new List<MessageLinkLabel>();
    private IContainer components;
    private Button m_ButtonOk;
    private WebBrowser m_WebBrowser;
    private TableLayoutPanel m_TableLayoutPanel;
    private TableLayoutPanel m_TableLayoutPanelLinks;

    public MessageDialog(IEnumerable<ContentLocal> localContents, IClientSchemaEndpoint schemaEndpoint, ShowMessagesService showMessageService)
    {
      // Only this argument is checked before InitializeComponent; the other two are rejected later
      // by their property setters.
      if (localContents == null) {
        throw new ArgumentNullException("localContents");
      }
      InitializeComponent();
      // Replaces the designer's "&OK" caption with the localized text.
      m_ButtonOk.Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("KC_MESSAGE_DIALOG_OK");
      LocalContents.AddRange(localContents);
      SchemaEndpoint = schemaEndpoint;
      ShowMessageService = showMessageService;
    }

    private List<ContentLocal> LocalContents {
      get { return m_LocalContents; }
    }

    private IClientSchemaEndpoint SchemaEndpoint {
      get { return m_SchemaEndpoint; }
      set {
        if (value == null) {
          throw new ArgumentNullException("value");
        }
        m_SchemaEndpoint = value;
      }
    }

    private ShowMessagesService ShowMessageService {
      get { return m_ShowMessageService; }
      set {
        if (value == null) {
          throw new ArgumentNullException();
        }
        m_ShowMessageService = value;
      }
    }

    private void MessageDialog_Load(object sender, EventArgs e)
    {
      int count = LocalContents.Count;
      // With no contents the designer's single row stays, no link is built and the browser is
      // never navigated.
      if (count > 0) {
        m_TableLayoutPanelLinks.RowCount = LocalContents.Count;
      }
      for (int index = 0; index < count; index++) {
        ContentLocal local = LocalContents[index];
        ContentId id = local.Info.ContentId;
        MessageLinkLabel link = new MessageLinkLabel();
        link.Tag = local;
        // A visited link stands for a read message; unread ones are drawn in italics by
        // MessageLinkLabel.Refresh.
        link.LinkVisited = !ShowMessageService.IsMessageUnread(id);
        link.Width = m_TableLayoutPanelLinks.ClientRectangle.Width;
        // The caption is the first file's name without its extension; First throws if the content
        // has no files.
        link.Text = Path.GetFileNameWithoutExtension(local.Info.GetFiles().First().Name);
        link.LinkClicked += link_LinkClicked;
        m_TableLayoutPanelLinks.RowStyles.Add(new RowStyle(SizeType.AutoSize));
        m_TableLayoutPanelLinks.Controls.Add(link, 1, index);
        m_LinkLabels.Add(link);
        // Only the first link is selected automatically, so showing the dialog marks the first
        // message as read.
        if (index == 0) {
          SelectMessage(link);
        }
      }
    }

    private void link_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
    {
      MessageLinkLabel link = (MessageLinkLabel)sender;
      SelectMessage(link);
    }

    private void m_ButtonOk_Click(object sender, EventArgs e)
    {
      Close();
    }

    private void SelectMessage(MessageLinkLabel link)
    {
      // Each setter calls Refresh, so the link is at once drawn bold and white.
      link.LinkVisited = true;
      link.LinkOpen = true;
      // Clears the open state of every other link, so at most one link is shown as open.
      m_LinkLabels.ForEach((MessageLinkLabel availableLink) => {
        if (availableLink != link && availableLink.LinkOpen) {
          availableLink.LinkOpen = false;
        }
      });
      ContentLocal local = (ContentLocal)link.Tag;
      ContentId id = local.Info.ContentId;
      ContentAppendix appendix = SchemaEndpoint.GetAppendix(id);
      // The page shown is index.htm under the content's appendix root on the schema endpoint.
      m_WebBrowser.Url = new Uri(appendix.CombineWithRoot("index.htm"));
      SpecialCulture culture = SpecialCulture.GetSpecialCulture(StartInfo.Instance.Language);
      ContentDateTime timeStamp = local.Info.Downloaded;
      // The download time is converted to local time and formatted with the culture of the start
      // language.
      string formattedTimeStamp = timeStamp.Value.ToLocalTime().ToString(culture);
      // The formatted time is passed into the localized title, replacing the designer's
      // placeholder title.
      Text = Telbetra.Framework.ApplicationServices.Resources.ResourceManager.Default.GetString("KC_MESSAGE_DIALOG_TEXT", formattedTimeStamp);
      // Marked read after display, so the next dialog built from the service shows this link as
      // visited.
      ShowMessageService.MarkMessageAsRead(id);
    }

    protected override void OnShown(EventArgs e)
    {
      base.OnShown(e);
      // A failure to force the window to the foreground is ignored; BringToFront still runs.
      try {
        Helper.SetForegroundWindowForced(Handle);
      }
      catch { }
      BringToFront();
    }

    protected override void Dispose(bool disposing)
    {
      m_LinkLabels.Clear();
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// The outer table has a fixed 200-pixel link column and a browser filling the rest; Load is
    /// hooked here.
    /// </summary>
    private void InitializeComponent()
    {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(MessageDialog));
      this.m_ButtonOk = new System.Windows.Forms.Button();
      this.m_WebBrowser = new System.Windows.Forms.WebBrowser();
      this.m_TableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.m_TableLayoutPanelLinks = new System.Windows.Forms.TableLayoutPanel();
      this.m_TableLayoutPanel.SuspendLayout();
      this.SuspendLayout();
      // 
      // m_ButtonOk
      // 
      this.m_ButtonOk.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
      this.m_ButtonOk.Location = new System.Drawing.Point(1068, 681);
      this.m_ButtonOk.Name = "m_ButtonOk";
      this.m_ButtonOk.Size = new System.Drawing.Size(75, 23);
      this.m_ButtonOk.TabIndex = 0;
      this.m_ButtonOk.Text = "&OK";
      this.m_ButtonOk.UseVisualStyleBackColor = true;
      this.m_ButtonOk.Click += m_ButtonOk_Click;
      // 
      // m_WebBrowser
      // 
      this.m_WebBrowser.AllowWebBrowserDrop = false;
      this.m_WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
      this.m_WebBrowser.Location = new System.Drawing.Point(202, 1);
      this.m_WebBrowser.Margin = new System.Windows.Forms.Padding(0);
      this.m_WebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
      this.m_WebBrowser.Name = "m_WebBrowser";
      this.m_WebBrowser.ScriptErrorsSuppressed = true;
      this.m_WebBrowser.Size = new System.Drawing.Size(928, 661);
      this.m_WebBrowser.TabIndex = 1;
      this.m_WebBrowser.WebBrowserShortcutsEnabled = false;
      // 
      // m_TableLayoutPanel
      // 
      this.m_TableLayoutPanel.Anchor = (System.Windows.Forms.AnchorStyles)(((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
              | System.Windows.Forms.AnchorStyles.Left)
              | System.Windows.Forms.AnchorStyles.Right)));
      this.m_TableLayoutPanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Single;
      this.m_TableLayoutPanel.ColumnCount = 2;
      this.m_TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
      this.m_TableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.m_TableLayoutPanel.Controls.Add(this.m_WebBrowser, 1, 0);
      this.m_TableLayoutPanel.Controls.Add(this.m_TableLayoutPanelLinks, 0, 0);
      this.m_TableLayoutPanel.Location = new System.Drawing.Point(12, 12);
      this.m_TableLayoutPanel.Name = "m_TableLayoutPanel";
      this.m_TableLayoutPanel.RowCount = 1;
      this.m_TableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.m_TableLayoutPanel.Size = new System.Drawing.Size(1131, 663);
      this.m_TableLayoutPanel.TabIndex = 2;
      // 
      // m_TableLayoutPanelLinks
      // 
      this.m_TableLayoutPanelLinks.AutoScroll = true;
      this.m_TableLayoutPanelLinks.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))),((int)(((byte)(155)))),((int)(((byte)(164)))));
      this.m_TableLayoutPanelLinks.ColumnCount = 1;
      this.m_TableLayoutPanelLinks.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.m_TableLayoutPanelLinks.Dock = System.Windows.Forms.DockStyle.Fill;
      this.m_TableLayoutPanelLinks.Location = new System.Drawing.Point(4, 4);
      this.m_TableLayoutPanelLinks.Name = "m_TableLayoutPanelLinks";
      this.m_TableLayoutPanelLinks.Padding = new System.Windows.Forms.Padding(0, 15, 0, 0);
      this.m_TableLayoutPanelLinks.RowCount = 1;
      this.m_TableLayoutPanelLinks.RowStyles.Add(new System.Windows.Forms.RowStyle());
      this.m_TableLayoutPanelLinks.Size = new System.Drawing.Size(194, 655);
      this.m_TableLayoutPanelLinks.TabIndex = 2;
      // 
      // MessageDialog
      // 
      this.AcceptButton = this.m_ButtonOk;
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(1155, 716);
      this.Controls.Add(this.m_TableLayoutPanel);
      this.Controls.Add(this.m_ButtonOk);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MinimumSize = new System.Drawing.Size(600, 480);
      this.Name = "MessageDialog";
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Mitteilung vom ";
      this.Load += MessageDialog_Load;
      this.m_TableLayoutPanel.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    private class MessageLinkLabel : LinkLabel
    {
      private bool m_Open;
      private bool m_Visited;

      public MessageLinkLabel()
        : base()
      {
        VisitedLinkColor = Color.White;
        ActiveLinkColor = Color.White;
        // AutoSize is off so the Width set in the Load handler holds.
        AutoSize = false;
        LinkBehavior = LinkBehavior.HoverUnderline;
        Margin = new Padding(10, 0, 0, 0);
      }

      public bool LinkOpen {
        get { return m_Open; }
        set {
          m_Open = value;
          Refresh();
        }
      }

      public bool LinkVisited {
        get { return m_Visited; }
        set {
          m_Visited = value;
          Refresh();
        }
      }

      /// <summary>
      /// Open links are bold white; closed links use a pale colour, regular if visited and italic
      /// if unread. Each call builds a new Font from the current one.
      /// </summary>
      public override void Refresh()
      {
        if (LinkOpen) {
          Font = new Font(Font, FontStyle.Bold);
          LinkColor = Color.White;
        }
        else {
          LinkColor = Color.FromArgb(164, 215, 220);
          if (LinkVisited) {
            Font = new Font(Font, FontStyle.Regular);
          }
          else {
            Font = new Font(Font, FontStyle.Italic);
          }
        }
        base.Refresh();
      }
    }
  }
}
