/*
 * Shows a borderless, maximized form filled by a web browser that opens the given URL and is set
 * up according to the producer name. For one producer, navigation raised after its handler is
 * attached closes the form. For others, page script gets a scripting object, and CloseSession
 * closes the form.
 */
using System;
using System.Windows.Forms;
using Telbetra.Construction.Text;
namespace Telbetra.Construction.Design.Forms
{
	public class frmWebBrowser : DialogBase
	{
		/// <summary>
		/// Producer name, upper-cased before each comparison in the constructor and closing
		/// handler.
		/// </summary>
		string msProduzent;
		#region "Initialize"
		public frmWebBrowser(string url,string produzent)
		{
			InitializeComponent();
			msProduzent=produzent;
			// A null produzent throws here.
			if (msProduzent.ToUpper()=="TORVAVIK") {
				wbHtBrowser.ObjectForScripting=true;
				wbHtBrowser.ScriptErrorsSuppressed=true;
			}
			wbHtBrowser.Navigate(new Uri(url));
			if (msProduzent.ToUpper()=="DORMENIA") {
				wbHtBrowser.Navigating+=wbHtBrowser_Navigating;
			} else if (msProduzent.ToUpper()=="NORVIVEX") {
				wbHtBrowser.ObjectForScripting=new IExternalInterface(this);
			} else if (msProduzent.ToUpper()=="DPI") {
				wbHtBrowser.ObjectForScripting=new IExternalInterface(this);
			} else if (msProduzent.ToUpper()=="TORVAVIK") {
				// For TORVAVIK this replaces the true value set before navigation with the form
				// itself.
				wbHtBrowser.ObjectForScripting=this;
			}
			// Certificate check
	    	Certification.OverrideCertificateValidation();
		}
		#endregion
		private void wbHtBrowser_Navigating(System.Object sender, System.Windows.Forms.WebBrowserNavigatingEventArgs e)
		{
			Close();
		}
		public void CloseSession()
		{	
			Close();
		}
		private void frmWebBrowser_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			if (msProduzent.ToUpper()=="DORMENIA") {
				// Detaches the handler the constructor attached for this producer before the
				// browser is disposed.
				wbHtBrowser.Navigating-=wbHtBrowser_Navigating;
			}
			wbHtBrowser.Dispose();
			wbHtBrowser=null;
		}
		#region " Windows Form Designer generated code "
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		private System.Windows.Forms.WebBrowser wbHtBrowser;
		private System.ComponentModel.IContainer components;
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			this.wbHtBrowser = new System.Windows.Forms.WebBrowser();
			this.SuspendLayout();
			//
			//wbHtBrowser
			//
			this.wbHtBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
			this.wbHtBrowser.Location = new System.Drawing.Point(0, 0);
			this.wbHtBrowser.Margin = new System.Windows.Forms.Padding(0);
			this.wbHtBrowser.MinimumSize = new System.Drawing.Size(20, 20);
			this.wbHtBrowser.Name = "wbHtBrowser";
			this.wbHtBrowser.Size = new System.Drawing.Size(598, 448);
			this.wbHtBrowser.TabIndex = 0;
			//
			//frmWebBrowser
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(598, 448);
			this.Controls.Add(this.wbHtBrowser);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "frmWebBrowser";
			this.Tag = "C500204";
			this.Text = "Türkonfigurator";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.ResumeLayout(false);
		}
		#endregion
	}
}
