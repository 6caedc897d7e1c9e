using System;
using System.Configuration;
using System.Windows.Forms;
using LanneRex;

namespace LanneRexExample {
	/// <summary>
	/// Opens the settings grid, then, when it is closed, the register spy: both share FlowmeterTools' one port.
	/// </summary>
	public static class Program {
		[STAThread]
		public static void Main() {
			FlowmeterTools.PortName = ConfigurationManager.AppSettings["PortName"] ?? FlowmeterTools.PortName;
			Application.EnableVisualStyles();
			FTDisplay display = new FTDisplay();
			if (!display.IsDisposed) {
				Application.Run(display);
			}
			Application.Run(new RegisterSpy());
		}
	}
}
