/*
 * Debug window for triggering the notification services by hand, shown at startup in place of
 * starting the server. Each of the five buttons builds a ServiceRequest with three parts: a target
 * string from a SystemEndpointServiceTarget for one schema and service name, a 'service_data'
 * dictionary holding at most one value, and the form's window handle. It then calls the shared
 * NotificationServer instance with workAsync false and ignores the result.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using Telbetra.Framework;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Shared;
using Telbetra.Contents;
using Telbetra.STS.Shared.Data;
using Telbetra.Framework.ApplicationServices;

namespace Telbetra.STS.Client.Notification
{
    /// <summary>
    /// Summary description for ServiceDebug.
    /// </summary>
    public class ServiceDebug : Form
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// One button per service the form can trigger; InitializeComponent wires each to its Click
        /// handler.
        /// </summary>
        private System.Windows.Forms.Button m_ButtonGlobalShowContents;
        private System.Windows.Forms.Button m_ButtonMessagingShowMessages;
        private System.Windows.Forms.Button m_ButtonLicensesGetNewLicenses;
        private System.Windows.Forms.Button m_ButtonGlobalPrepareExternalDownload;
        private System.Windows.Forms.Button m_ButtonGlobalImportExternalDownload;

        public ServiceDebug()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        private void m_ButtonGlobalShowContents_Click(object sender, EventArgs e)
        {
            ExchangeItemDictionary serviceData = new ExchangeItemDictionary("service_data");

            // The form's handle travels with the request so the service has this window available.
            ServiceRequest request = new ServiceRequest(new SystemEndpointServiceTarget(SchemaId.Global, "show_contents", false).ToString(), serviceData, Handle);

            // Going through Instance creates the server lazily, since this form's startup path
            // never started it; the call returns only once ExecuteService finishes.
            NotificationServer.Instance.ExecuteService(request, false);
        }

        private void m_ButtonMessagingShowMessages_Click(object sender, EventArgs e)
        {
            ExchangeItemDictionary serviceData = new ExchangeItemDictionary("service_data");
            // The only request here that sets a flag in its data; the others send either nothing
            // or a target directory.
            serviceData.Add(new ExchangeItemValue("show_notifications", true));

            ServiceRequest request = new ServiceRequest(new SystemEndpointServiceTarget(SchemaId.Messaging, "show_messages", false).ToString(), serviceData, Handle);

            // synchron ausführen
            NotificationServer.Instance.ExecuteService(request, false);
        }

        private void m_ButtonLicensesGetNewLicenses_Click(object sender, EventArgs e)
        {
            ExchangeItemDictionary serviceData = new ExchangeItemDictionary("service_data");

            ServiceRequest request = new ServiceRequest(new SystemEndpointServiceTarget(SchemaId.Licenses, "get_new_licenses", false).ToString(), serviceData, Handle);

            // The returned ServiceResult is dropped, so a failure that ExecuteService reports
            // inside it leaves no trace in this form.
            NotificationServer.Instance.ExecuteService(request, false);
        }

        private void m_ButtonGlobalPrepareExternalDownload_Click(object sender, EventArgs e)
        {
            ExchangeItemDictionary serviceData = new ExchangeItemDictionary("service_data");
            // Passes the application's data directory itself.
            serviceData.Add(new ExchangeItemValue("target_directory", Paths.GetDirectory(ApplicationDirectory.Data)));

            ServiceRequest request = new ServiceRequest(new SystemEndpointServiceTarget(SchemaId.Global, "prepare_external_download", false).ToString(), serviceData, Handle);

            NotificationServer.Instance.ExecuteService(request, false);
        }

        private void m_ButtonGlobalImportExternalDownload_Click(object sender, EventArgs e)
        {
            ExchangeItemDictionary serviceData = new ExchangeItemDictionary("service_data");
            // Passes the 'download_extern' subfolder, one level below the directory the prepare
            // button sends.
            serviceData.Add(new ExchangeItemValue("target_directory", Path.Combine(Paths.GetDirectory(ApplicationDirectory.Data), "download_extern")));

            ServiceRequest request = new ServiceRequest(new SystemEndpointServiceTarget(SchemaId.Global, "import_external_download", false).ToString(), serviceData, Handle);

            NotificationServer.Instance.ExecuteService(request, false);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is released here; the buttons are disposed with the
            // form's controls in the base call.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_ButtonGlobalShowContents = new System.Windows.Forms.Button();
            this.m_ButtonMessagingShowMessages = new System.Windows.Forms.Button();
            this.m_ButtonLicensesGetNewLicenses = new System.Windows.Forms.Button();
            this.m_ButtonGlobalPrepareExternalDownload = new System.Windows.Forms.Button();
            this.m_ButtonGlobalImportExternalDownload = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // m_ButtonGlobalShowContents
            // 
            this.m_ButtonGlobalShowContents.Location = new System.Drawing.Point(12, 12);
            this.m_ButtonGlobalShowContents.Name = "m_ButtonGlobalShowContents";
            this.m_ButtonGlobalShowContents.Size = new System.Drawing.Size(268, 23);
            this.m_ButtonGlobalShowContents.TabIndex = 0;
            this.m_ButtonGlobalShowContents.Text = "Global.ShowContents";
            this.m_ButtonGlobalShowContents.UseVisualStyleBackColor = true;
            this.m_ButtonGlobalShowContents.Click += new System.EventHandler(this.m_ButtonGlobalShowContents_Click);
            // 
            // m_ButtonMessagingShowMessages
            // 
            this.m_ButtonMessagingShowMessages.Location = new System.Drawing.Point(12, 41);
            this.m_ButtonMessagingShowMessages.Name = "m_ButtonMessagingShowMessages";
            this.m_ButtonMessagingShowMessages.Size = new System.Drawing.Size(268, 23);
            this.m_ButtonMessagingShowMessages.TabIndex = 1;
            this.m_ButtonMessagingShowMessages.Text = "Messaging.ShowMessages";
            this.m_ButtonMessagingShowMessages.UseVisualStyleBackColor = true;
            this.m_ButtonMessagingShowMessages.Click += new System.EventHandler(this.m_ButtonMessagingShowMessages_Click);
            // 
            // m_ButtonLicensesGetNewLicenses
            // 
            this.m_ButtonLicensesGetNewLicenses.Location = new System.Drawing.Point(12, 70);
            this.m_ButtonLicensesGetNewLicenses.Name = "m_ButtonLicensesGetNewLicenses";
            this.m_ButtonLicensesGetNewLicenses.Size = new System.Drawing.Size(268, 23);
            this.m_ButtonLicensesGetNewLicenses.TabIndex = 2;
            this.m_ButtonLicensesGetNewLicenses.Text = "Licenses.GetNewLicenses";
            this.m_ButtonLicensesGetNewLicenses.UseVisualStyleBackColor = true;
            this.m_ButtonLicensesGetNewLicenses.Click += new System.EventHandler(this.m_ButtonLicensesGetNewLicenses_Click);
            // 
            // m_ButtonGlobalPrepareExternalDownload
            // 
            this.m_ButtonGlobalPrepareExternalDownload.Location = new System.Drawing.Point(12, 99);
            this.m_ButtonGlobalPrepareExternalDownload.Name = "m_ButtonGlobalPrepareExternalDownload";
            this.m_ButtonGlobalPrepareExternalDownload.Size = new System.Drawing.Size(268, 23);
            this.m_ButtonGlobalPrepareExternalDownload.TabIndex = 3;
            this.m_ButtonGlobalPrepareExternalDownload.Text = "Global.PrepareExternalDownload";
            this.m_ButtonGlobalPrepareExternalDownload.UseVisualStyleBackColor = true;
            this.m_ButtonGlobalPrepareExternalDownload.Click += new System.EventHandler(this.m_ButtonGlobalPrepareExternalDownload_Click);
            // 
            // m_ButtonGlobalImportExternalDownload
            // 
            this.m_ButtonGlobalImportExternalDownload.Location = new System.Drawing.Point(12, 128);
            this.m_ButtonGlobalImportExternalDownload.Name = "m_ButtonGlobalImportExternalDownload";
            this.m_ButtonGlobalImportExternalDownload.Size = new System.Drawing.Size(268, 23);
            this.m_ButtonGlobalImportExternalDownload.TabIndex = 4;
            this.m_ButtonGlobalImportExternalDownload.Text = "Global.ImportExternalDownload";
            this.m_ButtonGlobalImportExternalDownload.UseVisualStyleBackColor = true;
            this.m_ButtonGlobalImportExternalDownload.Click += new System.EventHandler(this.m_ButtonGlobalImportExternalDownload_Click);
            // 
            // ServiceDebug
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 269);
            this.Controls.Add(this.m_ButtonGlobalImportExternalDownload);
            this.Controls.Add(this.m_ButtonGlobalPrepareExternalDownload);
            this.Controls.Add(this.m_ButtonLicensesGetNewLicenses);
            this.Controls.Add(this.m_ButtonMessagingShowMessages);
            this.Controls.Add(this.m_ButtonGlobalShowContents);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "ServiceDebug";
            this.Text = "Service Debug";
            this.ResumeLayout(false);

        }

        #endregion
    }
}
