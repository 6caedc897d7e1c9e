/*
 * A tray-icon application context that hosts the OWIN web app until cancellation. The constructor
 * builds the icon with an Exit item and cancels the shared token on application exit. It then
 * starts Run without awaiting it, so startup failures appear only as balloon tips. If the server
 * is not listening after five seconds, a watchdog requests an elevated URL reservation and
 * relaunches the program with /restart.
 */
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LocalUpdate.Properties;
using LocalUpdate.Web;
using Microsoft.Owin.Hosting;

namespace LocalUpdate
{
	public class ProgramContext : ApplicationContext
	{
		private NotifyIcon _icon;
		private CancellationTokenSource _cancellationSource;

		/// <summary>
		/// This is the default listen prefix. Program may replace it before construction, and
		/// RunWebApp reads it when it starts.
		/// </summary>
		public static string Url = "http://+:80";

		public NotifyIcon Icon { get { return _icon; } }

		public ProgramContext()
		{
			_icon = new NotifyIcon { Icon = Resources.Icon, Visible=true, ContextMenu = new ContextMenu(new[] { new MenuItem("Exit", HandleExitClick) }) };
			_cancellationSource = new CancellationTokenSource();
			Application.ApplicationExit += (sender, args) => _cancellationSource.Cancel();

			// Faults that escape Run, including listener errors rethrown there, show the base
			// exception's message.
			Run(_cancellationSource.Token).ContinueWith(t => _icon.ShowBalloonTip(5000, "Beltador 3.0 - LocalUpdate", string.Format("Local Update failed to start. {0}", t.Exception.GetBaseException().Message), ToolTipIcon.Error), TaskContinuationOptions.OnlyOnFaulted | TaskContinuationOptions.ExecuteSynchronously);
		}

		private async Task Run(CancellationToken token)
		{
			try
			{
				await RunWebApp(token);
			}
			catch (System.Net.HttpListenerException e)
			{
				if(e.Message.Contains("Access is denied"))
				{
					_icon.ShowBalloonTip(5000, "Beltador 3.0 - LocalUpdate", string.Format("Local Update failed to start due to lack of permissions. {0}", e.Message), ToolTipIcon.Error);
				}
				else
				{
					throw;
				}
			}
		}

		private async Task RunWebApp(CancellationToken token)
		{
			// This is set once WebApp.Start returns. The watchdog reads it after its five-second
			// delay.
			var isRunning = false;

			Task.Run(async () =>
			{
				await Task.Delay(5000, token);

				if (!isRunning)
				{
					// The relaunched copy receives /restart, so it never repeats the reservation
					// and relaunch.
					if (Environment.GetCommandLineArgs().Contains("/restart"))
						return;

					var startInfo = new System.Diagnostics.ProcessStartInfo
					{
						Verb = "runas",
						FileName = "CMD",
						Arguments = "/C \"netsh http add urlacl url=http://+:80/ user=Everyone\"",
						WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden,
					};

					var process = System.Diagnostics.Process.Start(startInfo);

					process?.WaitForExit(5000);

					System.Diagnostics.Process.Start(Application.ExecutablePath, "/restart");
					Application.Exit();
				}
			}, token);

			using (WebApp.Start<Startup>(Url))
			{
				isRunning = true;

				_icon.ShowBalloonTip(5000, "Beltador 3.0 - LocalUpdate", "Local update listening on port 80", ToolTipIcon.Info);

				// This waits until the token is cancelled. The continuation absorbs the
				// cancellation, so the using block disposes the server without throwing.
				await Task.Delay(-1, token).ContinueWith(_ => { }, TaskContinuationOptions.OnlyOnCanceled);
			}
		}

		private void HandleExitClick(object sender, EventArgs args)
		{
			_icon.Icon = null;
			_icon.Visible = false;
			_cancellationSource.Cancel();
			Application.Exit();
		}
	}
}
