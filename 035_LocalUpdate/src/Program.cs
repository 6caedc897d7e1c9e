/*
 * Entry point. It reads optional /engine= and /url= arguments into the static engine folder and
 * listen URL. Only the process that creates the named mutex runs the tray context and web server;
 * any later instance shows an error balloon and exits.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LocalUpdate.Properties;
using LocalUpdate.Web;
using LocalUpdate.Web.Services;
using Microsoft.Owin.Hosting;

namespace LocalUpdate
{
	public class Program
	{
		[STAThread]
		private static void Main(string[] arguments)
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(true);

			// These must be set before ProgramContext is constructed, because its constructor
			// starts the web app using Url.
			EngineService.EngineFolder = Argument(arguments, "/engine=", EngineService.EngineFolder);
			ProgramContext.Url = Argument(arguments, "/url=", ProgramContext.Url);

			var createdNew = false;
			Mutex instanceMutex = null;

			try
			{
				// createdNew is true only when this process created the mutex, and initial
				// ownership is granted only in that case.
				instanceMutex = new Mutex(true, @"3F2C689F-B4A0-47A2-A016-59179913587C", out createdNew);

				if (createdNew)
				{
					var context = new ProgramContext();
					Application.Run(context);
				}
				else
					new NotifyIcon { Icon = Resources.Icon, Visible = true }.ShowBalloonTip(5000, "Beltador 3.0 - LocalUpdate", "Local Update is already running.", ToolTipIcon.Error);
			}
			finally
			{
				// Only the creating process owns the mutex, and ReleaseMutex throws when the
				// caller does not own it.
				if (createdNew)
					instanceMutex?.ReleaseMutex();
			}
		}

		// The value of a "/name=value" argument, or fallback.
		private static string Argument(string[] arguments, string name, string fallback)
		{
			return arguments.Where(a => a.StartsWith(name)).Select(a => a.Substring(name.Length)).DefaultIfEmpty(fallback).First();
		}
	}
}
