/*
 * Reads a single address on demand: each click opens the shared connection, reads a coil, a float
 * or one holding register, shows "address: value", and closes again.
 */
using System;
using System.Windows.Forms;

namespace LanneRex {
	public partial class RegisterSpy : Form {
		public RegisterSpy() {
			InitializeComponent();
		}

		private void ValueButton_Click(object sender, EventArgs e) {
			try {
				FlowmeterTools.Open(9600);
				try {
				// A non-numeric or out-of-range address throws; the finally closes the connection
				// before the message box reports the error.
				ushort address = Convert.ToUInt16(Address.Text);
				if (Coil.Checked) {
				
					RegisterValue.Text = address + ": " + FlowmeterTools.ReadCoil(address);

				} else if (FloatData.Checked) {
					
					RegisterValue.Text = address + ": " + FlowmeterTools.ToFloat(FlowmeterTools.ReadElement(address, true));

				} else { 
					RegisterValue.Text = address + ": " + string.Join(",", FlowmeterTools.ReadElement(address));
				}
				} finally { FlowmeterTools.Close(); }
			} catch (Exception ex) { MessageBox.Show(ex.Message + " " + ex.StackTrace);}
		}
	}
}
