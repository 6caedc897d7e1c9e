/*
 * Shows a fixed set of flowmeter settings as list rows, polls them from the device every 1.5 s and
 * writes edits back. The constructor opens the shared connection and probes one read. Load builds
 * one row per item, with the item kept in the row's Tag, and starts a polling thread that hands
 * each refresh to the UI thread. Double-clicking a value either toggles a bool row at once or
 * places TxtEdit over the cell; Enter or leaving the box validates the text, then writes every
 * row. Closing stops the poll loop and the connection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace LanneRex {
	public partial class FTDisplay : Form {
		/// <summary>
		/// The list order sets the row order, and each item is stored as its row's Tag for the
		/// handlers to recover.
		/// </summary>
		private readonly List<FlowDataItem> _flowItems;
		/// <summary>
		/// The value cell under edit. It is set by a double-click and cleared by HideTextEditor, so
		/// while it is null a hide changes no cell.
		/// </summary>
		private ListViewItem.ListViewSubItem _selectedLsi;
		/// <summary>
		/// Read by the polling thread on each pass; once it is cleared, the loop ends after its
		/// current sleep.
		/// </summary>
		private bool _valid = true;

		public FTDisplay() {
			FlowmeterTools.Open(9600);
			// Read returns "" when the Modbus call throws, so an empty result means the device did
			// not answer.
			if (new FlowDataItem("Read_Test", FlowmeterTools.ValueAddress, FlowmeterTools.ExpectedValue).Read().Equals("")) {
				MessageBox.Show("No " + FlowmeterTools.PortName + " Detected!");
				Visible = false;
				Dispose();
				return;
			}
			InitializeComponent();
			SetStyle(ControlStyles.DoubleBuffer, true);
			// The runtime type of each default decides the access: a float means two holding
			// registers, a bool (the literal true here) means a coil, and a ushort means one
			// register.
			_flowItems = new List<FlowDataItem> {
				new FlowDataItem("Pulses/Unit", FlowmeterTools.ValueAddress, FlowmeterTools.ExpectedValue),
				new FlowDataItem("Mass Flow Units", FlowmeterTools.PulseAddress, FlowmeterTools.ExpectedPulse),
				new FlowDataItem("Scaling Method", FlowmeterTools.UnitsAddress, FlowmeterTools.ExpectedUnits),
				new FlowDataItem("Update Rate", FlowmeterTools.SpecialAddress, FlowmeterTools.ExpectedSpecial),
				new FlowDataItem("Modbus RTU", FlowmeterTools.RtuAddress, FlowmeterTools.ExpectedRtu),
				new FlowDataItem("Modbus Address", FlowmeterTools.ModAddress, FlowmeterTools.ExpectedMod),
				new FlowDataItem("Zero Calibration", FlowmeterTools.CalibrationAddress, true)
			};
		}

		private void FTDisplay_Load(object sender, EventArgs e) {

			bool failure = false;
			_flowItems.ForEach(item => {
				
				// A bool reads back as "True" or "False", which is why later parsing lowercases
				// the text.
				ListViewItem row = new ListViewItem(new[] { item.Description, item.Read().ToString() }) { Tag = item };
				DataView.Items.Add(row);

				// An empty cell means that item's read threw.
				if (row.SubItems[1].Text.Equals("")) {
					failure = true;
				}
			});

			if (!failure) {
				SetColors();
				// Polls every 1500 ms until _valid is cleared.
				new Thread(() => {
					while (_valid) {
						UpdateData();
						Thread.Sleep(1500);
					}
				}).Start();
			} else {
				MessageBox.Show("Not Able to Connect to " + FlowmeterTools.PortName);
				// BeginInvoke queues the close to run on the UI thread after Load returns.
				BeginInvoke((MethodInvoker)Close);
			}
		}

		/// <summary>
		/// Parses every row's text back into a value: "true" or "false" becomes bool, a float row's
		/// text float, anything else ushort. Every row with a value is rewritten, not only the edited one.
		/// </summary>
		private void WriteAll() {
			foreach(ListViewItem lvi in DataView.Items) {
				if (lvi.Tag is FlowDataItem fdi && !lvi.SubItems[1].Text.Equals("")) { 
					string text = lvi.SubItems[1].Text.ToLower();
					object value;
					if (text.Equals("true") || text.Equals("false")) {
						value = bool.Parse(text);
					} else {
						// A float row with text "1600" becomes 1600f and is written as two
						// registers; other rows go through Convert.ToUInt16.
						value = fdi.DefaultValue is float ? (object) Convert.ToSingle(text) : Convert.ToUInt16(text);
					}
					fdi.Write(value);
				}
			}
			SetColors();
		}

		private void UpdateData() {
			if (DataView.Items.Count == 0) {
				return;
			}
			// UpdateData runs on the polling thread, so the cell updates are marshalled to the UI
			// thread, and the poller waits until they finish.
			DataView.Invoke((MethodInvoker)(() => {
				foreach (ListViewItem lvi in DataView.Items) {
					lvi.SubItems[1].Text = ((FlowDataItem) lvi.Tag).Read().ToString();
				}
				SetColors();
			}));
		}

		/// <summary>
		/// A bool row turns green when it matches its default and white is used for a matching
		/// number. Any mismatch, or a cell left empty by a failed read, turns the row tomato.
		/// </summary>
		private void SetColors() {
			foreach(ListViewItem lvi in DataView.Items) {
				if (lvi.Tag is FlowDataItem fdi) {
					string text = lvi.SubItems[1].Text.ToLower();
					object value;
					if (text.Equals("true") || text.Equals("false")) {
						value = bool.Parse(text);
						lvi.BackColor = Convert.ToBoolean(fdi.DefaultValue).Equals(value) ? System.Drawing.Color.SeaGreen : System.Drawing.Color.Tomato;
					} else {
						// A float row shown as "1600" parses to 1600.0, which equals the widened
						// 1600f default, so the row is white; an empty cell fails TryParse and
						// turns tomato.
						lvi.BackColor = double.TryParse(text, out double number) && Convert.ToDouble(fdi.DefaultValue).Equals(number) ? System.Drawing.Color.White : System.Drawing.Color.Tomato;
					}

				}
			}
		}

		private void setAsDefaultToolStripMenuItem_Click(object sender, EventArgs e) {
			if (DataView.SelectedItems.Count == 0) {
				return;
			}
			ListViewItem.ListViewSubItem lsi = DataView.SelectedItems[0].SubItems[1];
			if (DataView.SelectedItems[0].Tag is FlowDataItem fdi) { 
				// Reads back after writing so the cell shows what the device now holds.
				fdi.WriteDefault();
				lsi.Text = fdi.Read().ToString();
			}
			SetColors();
		}

		private void HideTextEditor() {
			TxtEdit.Visible = false;

			string txt = TxtEdit.Text.Trim();
			if(_selectedLsi != null && !txt.Equals(string.Empty)) { 	// Validate Input
				// Accepts only the ASCII digits 0 to 9, up to 65535 outside a float row. Signs and
				// decimal points are rejected, and the cell keeps its old text.
				if (txt.Select(c => (int) c).All(code => code <= 57 && code >= 48) && (ushort.TryParse(txt, out _) ||
					DataView.Items.Cast<ListViewItem>().Any(i => i.SubItems.Contains(_selectedLsi) && ((FlowDataItem) i.Tag).DefaultValue is float))) {
					_selectedLsi.Text = TxtEdit.Text;
				}
			}
			// Clearing the selection keeps a later hide from reapplying this text.
			_selectedLsi = null;
			TxtEdit.Text = "";
		}

		private void TxtEdit_Leave(object sender, EventArgs e) {
			HideTextEditor();
			WriteAll();
		}
		
		private void TxtEdit_KeyUp(object sender, KeyEventArgs e) {
			if (e.KeyCode == Keys.Return || e.KeyCode == Keys.Return) {
				HideTextEditor();
				WriteAll();
			}
		}

		/// <summary>
		/// A click on the list only hides the editor; the commit happens in Leave or on Enter.
		/// </summary>
		private void DataView_MouseDown(object sender, MouseEventArgs e) {
			HideTextEditor();
		}

		private void DataView_MouseDoubleClick(object sender, MouseEventArgs e) {
			ListViewHitTestInfo info = DataView.HitTest(e.X, e.Y);
			_selectedLsi = info.SubItem;
			if (_selectedLsi == null) {
				return;
			}

			// A value cell in a bool row flips its text, "True" to "False", and writes at once,
			// without opening the editor.
			if (!ReferenceEquals(info.SubItem, info.Item.SubItems[0]) && ((FlowDataItem) DataView.SelectedItems[0].Tag).DefaultValue is bool) {
				info.SubItem.Text = (!bool.Parse(info.SubItem.Text)).ToString();
				WriteAll();
				return;
			}

			int width = _selectedLsi.Bounds.Width;
			int height = _selectedLsi.Bounds.Height - 5;
			int left = 2 + DataView.Left + info.SubItem.Bounds.Left;
			int top = DataView.Top + info.SubItem.Bounds.Top;
			// A description cell (column 0) is never editable.
			if (ReferenceEquals(info.SubItem, info.Item.SubItems[0])) {
				return;
			}
			// The editor sits over the value cell, shifted 2 px right and 5 px shorter.
			TxtEdit.Location = new System.Drawing.Point(left, top);
			TxtEdit.Size = new System.Drawing.Size(width, height);
			TxtEdit.Visible = true;
			TxtEdit.BringToFront();

			TxtEdit.Text = info.SubItem.Text;
			TxtEdit.Select();
			// Selecting all lets typing replace the old value.
			TxtEdit.SelectAll();
		}

		private void FTDisplay_FormClosing(object sender, FormClosingEventArgs e) {
			_valid = false;
			FlowmeterTools.Close();
		}
	}
}
