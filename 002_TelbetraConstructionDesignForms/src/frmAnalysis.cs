/*
 * Shows one shared progress window with a marquee bar for long-running work, driven only through
 * static methods. InitS stores the caption, icon and fallback owner handle. ShowS and CloseS nest
 * through a counter, so only the outermost ShowS creates the form and only the matching last
 * CloseS closes it. AutoCloseS closes it at any depth, and the title and progress setters do
 * nothing while no window is open.
 */
using Telbetra.Construction.Design.Shared;
using System;
using System.Drawing;
using System.Windows.Forms;
using KF = Telbetra.Framework;

namespace Telbetra.Construction.Design.Forms
{
	public partial class frmAnalysis : Form
	{
		// static
		private static frmAnalysis s_Instance = null;

		private static Icon s_Icon = null;
		private static string s_Caption = null;
		private static IntPtr s_hwndOwner = IntPtr.Zero;
		/// <summary>
		/// Counts unmatched ShowS calls; for example, ShowS, ShowS, CloseS leaves 1 and the window
		/// stays open.
		/// </summary>
		private static int s_Stack = 0;
		private static KF.UI.WindowOwner s_Owner = null;

		public static void InitS(IntPtr hwndConstructionOwner, string psText = "")
		{
			s_Stack = 0;
			if (Proxy.MainWindowProxy.HasInstance == true)
			// K3Tec
			{
				s_Caption = Proxy.MainWindowProxy.Instance.Text;
				s_Icon = Proxy.MainWindowProxy.Instance.Icon;
			}
			else
			{
				using ( Icon K = Icon.FromHandle(ImageProvider.Instance.GetBitmap("Telbetra").GetHicon()) )
				{
					s_Icon = K;
				}
			}
			// A null or empty psText keeps the caption already chosen above, or the earlier one if
			// there is no main window.
			if (String.IsNullOrEmpty(psText) == false)
			{
				s_Caption = psText;
			}
			s_hwndOwner = hwndConstructionOwner;
		}

		public static void ShowS(bool getCaptionFromMainWindow)
		{
			s_Stack++;
			if ( s_Stack == 1 )
			{
				if (getCaptionFromMainWindow == true && Proxy.MainWindowProxy.HasInstance == true)
				{
					s_Caption = Proxy.MainWindowProxy.Instance.Text;
				}
				
				s_Instance = new frmAnalysis();
				s_Instance.Text = s_Caption;
				s_Instance.Icon = s_Icon;
				s_Instance.Show(SystemSettings.Instance.ParentWindowHandle);
				// The window is owned by the main window while that is visible, otherwise by the
				// handle given to InitS.
				if (Proxy.MainWindowProxy.HasInstance == true &&  Proxy.MainWindowProxy.Instance.Visible == true )
				// K3Tec
				{
					s_Owner = new KF.UI.WindowOwner(s_Instance.Handle, Proxy.MainWindowProxy.Instance.Handle);
				}
				else
				{
					s_Owner = new KF.UI.WindowOwner(s_Instance.Handle, s_hwndOwner);
				}
			}
		}

		public static void CloseS()
		{
			// Stopping at zero keeps extra CloseS calls from driving the counter negative, which
			// would stop a later ShowS from reaching 1.
			if ( s_Stack > 0 )
			{
				s_Stack--;
			}
			if ( s_Stack == 0 && s_Instance != null )
			{
				s_Instance.Close();
				s_Instance = null;
				s_Owner = null;
			}
		}

		public static void AutoCloseS()
		{
			if ( s_Instance != null )
			{
				s_Stack = 0;
				s_Instance.Close();
				s_Instance = null;
				s_Owner = null;
			}
		}

		public static void ProgressSetzen( short piWert )
		{
			if ( s_Instance != null )
			{
				// The value must lie within the bar's Minimum and Maximum, 0 to 100 by default, or
				// the setter throws.
				s_Instance.progressBar.Value = piWert;
			}
		}

		public static void TitelSetzen( string psTitel )
		{
			if ( s_Instance != null )
			{
				s_Instance.Text = psTitel;
			}
		}

		public static void TitelZuruecksetzen()
		{
			if ( s_Instance != null )
			{
				s_Instance.Text = s_Caption;
			}
		}

		public frmAnalysis()
		{
			InitializeComponent();
		}

		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.ClassStyle |= 512; // disable close button
				return cp;
			}
		}

		#region Disposing support

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion
	}
}
