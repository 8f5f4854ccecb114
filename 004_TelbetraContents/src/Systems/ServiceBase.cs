/*
 * Shared static helpers for system endpoint services: message boxes whose caption is the owner
 * window's title, a Yes/No download prompt, and the current culture and language taken from the
 * start info. They hold no state, so derived services may call them at any time. The only instance
 * member is the constructor, which passes the target to the base class. ServiceRequestBase gives
 * request payloads the exchange name "service_data".
 */
using System;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.Framework.ApplicationServices.Globalization;
using Telbetra.Framework.ApplicationServices.Windows;
using Telbetra.Framework.Exchange;
using Telbetra.Framework.Interop.Win32;
using Telbetra.Framework.UI;
using Telbetra.STS.Client;
using Telbetra.STS.Client.Packaging;
using Telbetra.STS.Client.Schema;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.Contents.Systems
{
	[Obfuscation(ApplyToMembers = true, Exclude = true, StripAfterObfuscation = true)]
	public abstract class ServiceBase : SystemEndpointService
	{
		/// <summary>
		/// Returns true only when the user picks Yes. All three arguments are required.
		/// textCallback receives the release status text first and the formatted total size second,
		/// and returns the prompt text. The caption is the owner's title, read into a 100-character
		/// buffer.
		/// </summary>
		protected static bool AskForDownloadPermission(IWin32Window dialogOwner, Func<string, string, string> textCallback, ContentReleaseInfo contentReleaseInfo)
		{
			if (dialogOwner == null)
			{
				throw new ArgumentNullException("dialogOwner");
			}
			if (textCallback == null)
			{
				throw new ArgumentNullException("textCallback");
			}
			if (contentReleaseInfo == null)
			{
				throw new ArgumentNullException("contentReleaseInfo");
			}

			StringBuilder titleSB = new StringBuilder(100);
			User32.GetWindowText(dialogOwner.Handle, titleSB, 100);
			string title = titleSB.ToString();
			// Status.Value is dereferenced without a check, so a release without a status value
			// fails here before any dialog appears.
			string status = contentReleaseInfo.Status.Value.ToString();
			string size = contentReleaseInfo.TotalSize.ToString(true);
			// Only a window of this process can own the box (Mono fails on a foreign or zero handle).
			DialogResult res = MessageBox.Show(Control.FromHandle(dialogOwner.Handle), textCallback(status, size), title, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
			return res == DialogResult.Yes;
		}

		protected static DialogResult ShowMessageBox(IWin32Window owner, string text)
		{
			if (owner == null)
			{
				throw new ArgumentNullException("owner");
			}
			string caption = GetWindowCaption(owner.Handle);
			return MessageBox.Show(Control.FromHandle(owner.Handle), text, caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		/// <summary>
		/// Details are shown only when non-empty, and the help link is passed only when
		/// showHelpButton is set. If DetailMessageBox throws, the fallback shows only the message,
		/// with OK and the asterisk icon. The caption, details, icon and help choice are all lost.
		/// </summary>
		protected static DialogResult ShowMessageBox(string caption, string message, string details = null, MessageBoxIcon icon = MessageBoxIcon.Asterisk, bool showHelpButton = false)
		{
			try
			{
				return DetailMessageBox.Show(caption, message, (string.IsNullOrEmpty(details) ? new string[0] : new[] { details }), icon, DetailMessageBoxOptions.None, (showHelpButton ? "https://support.vendor.example/FAQ/FAQ-STS.htm" : null));
			}
			catch
			{
				// A zero handle matches no control, so the fallback box has no owner.
				var win32Window = new Win32Window(IntPtr.Zero);
				return ShowMessageBox(win32Window, message);
			}
		}

		/// <summary>
		/// Also used by ShowMessageBox(IWin32Window, string) to take its caption from the owner's
		/// title.
		/// </summary>
		protected static string GetWindowCaption(IntPtr windowHandle)
		{
			var sb = new StringBuilder(100);
			User32.GetWindowText(windowHandle, sb, 100);

			return sb.ToString();
		}

		/// <summary>
		/// Both lookups derive from StartInfo.Instance.Language, so the culture and the language
		/// always agree.
		/// </summary>
		protected static SpecialCulture GetCurrentCulture()
		{
			return SpecialCulture.GetSpecialCulture(StartInfo.Instance.Language);
		}
		protected static LanguageId GetCurrentLanguage()
		{
			return new LanguageId(GetCurrentCulture().LCID);
		}

		protected ServiceBase(SystemEndpointServiceTarget target)
			: base(target)
		{
		}
	}

	/// <summary>
	/// Exchange data named "service_data". The parameterless constructor passes a null version to
	/// the base.
	/// </summary>
	[Obfuscation(ApplyToMembers = true, Exclude = true, StripAfterObfuscation = true)]
    public class ServiceRequestBase : ExchangeData
    {
        public ServiceRequestBase()
            : base(null, "service_data")
        {
        }

        public ServiceRequestBase(int? version)
            : base(version, "service_data")
        {
        }
    }
}
