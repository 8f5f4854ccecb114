using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Telbetra.Framework;

namespace Telbetra.Contents.Systems
{
	public class ServiceWaitIndicator : Disposable
	{
		private Task m_Task;

		private ServiceWaitDialog m_Dialog;

		private ManualResetEventSlim m_Shown = new ManualResetEventSlim();

        public ServiceWaitIndicator(string text, IWin32Window owner)
		{
			// The dialog is created and run with its own message loop on a pool thread, so it
			// keeps animating while the caller's thread is busy.
			m_Task = Task.Run(() =>
			{
                m_Dialog = new ServiceWaitDialog(text, owner);
                m_Dialog.Shown += (sender, e) => m_Shown.Set();
                Application.Run(m_Dialog);
            });
		}

		protected override void OnDispose(bool disposing)
		{
			// Close must run on the dialog's own thread; it ends Application.Run and with it the
			// task. Invoke needs the dialog's handle, so wait until it is shown.
			m_Shown.Wait();
			m_Dialog.Invoke(new MethodInvoker(() =>
				{
					m_Dialog.Close();
				}));
		}
	}
}
