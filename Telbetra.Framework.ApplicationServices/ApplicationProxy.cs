using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Telbetra.Framework.Ipc;

namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The running program as the host sees it: raises Startup, runs the UI message loop without a main form until
    /// shutdown, then raises Exit.
    /// </summary>
    public class ApplicationProxy
    {
        private static ApplicationProxy s_Current;
        private readonly string m_Name;

        /// <summary>
        /// The program of the given kind and name; it becomes <see cref="Current"/>.
        /// </summary>
        public ApplicationProxy(ApplicationProxyType type, string appName, bool isStandalone)
        {
            m_Name = appName;
            IsStandalone = isStandalone;
            DataSettings = new DataSettings();
            s_Current = this;
        }

        /// <summary>Raised on the UI thread before the message loop starts.</summary>
        public event EventHandler<EventArgs> Startup;

        /// <summary>Raised after the message loop ended.</summary>
        public event EventHandler<EventArgs> Exit;

        /// <summary>The running program.</summary>
        public static ApplicationProxy Current
        {
            get { return s_Current; }
        }

        /// <summary>True when the program runs without its host.</summary>
        public bool IsStandalone { get; private set; }

        /// <summary>The data connections; the host may set its own.</summary>
        public IDataSettings DataSettings { get; set; }

        /// <summary>
        /// The program's title (the entry assembly's title, else its name); caption of its messages.
        /// </summary>
        public string ModuleDescription
        {
            get
            {
                Assembly entry = Assembly.GetEntryAssembly();
                var title = entry == null ? null : (AssemblyTitleAttribute)Attribute.GetCustomAttribute(entry, typeof(AssemblyTitleAttribute));
                return title != null && !string.IsNullOrEmpty(title.Title) ? title.Title : m_Name;
            }
        }

        /// <summary>
        /// Runs the program: installs the WinForms synchronization context, raises Startup, runs the message loop
        /// until the shutdown (ExitThread, e.g. an accepted terminate request), cancels the master process link's
        /// tokens and raises Exit.
        /// </summary>
        public void Run()
        {
            if (!(SynchronizationContext.Current is WindowsFormsSynchronizationContext))
            {
                SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            }

            Application.ThreadException += (sender, e) => HandleException(e.Exception);

            // Under Mono ExitThread ends only the innermost message loop (a dialog open when the shutdown began).
            CancellationTokenSource shutdown = null;
            MasterProcessLink.Instance.AddCancellationToken(ref shutdown);
            Application.Idle += (sender, e) =>
            {
                if (shutdown.IsCancellationRequested)
                {
                    Application.ExitThread();
                }
            };
            if (Startup != null)
            {
                Startup(this, EventArgs.Empty);
            }

            Application.Run();
            MasterProcessLink.Instance.Cancel();
            if (Exit != null)
            {
                Exit(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Shows an error that the program did not handle.
        /// </summary>
        public virtual void HandleException(Exception exception)
        {
            MessageBox.Show(exception.ToString(), ModuleDescription, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
