/*
 * Builds a fixed dialog of one label and three buttons; each button's action writes one registry
 * value and then closes the form, so closing the window any other way stores nothing.
 */
using Microsoft.Win32;

using System;
using System.Windows.Forms;

namespace DataservAnalytics {
    /// <summary>
    /// Asks once whether usage and crash reports may be sent, and keeps the answer under
    /// HKCU\Software\Dataserv3: CollectAnalytics (True/False), or AnalyticsAskLater (now).
    /// </summary>
    public class AnalyticsPrompt : Form {
        public AnalyticsPrompt() {
            Text = "Usage Reporting";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(360, 110);
            Controls.Add(new Label {
                Text = "May this program send anonymous usage statistics and crash reports to help improve it?",
                Location = new System.Drawing.Point(12, 12),
                Size = new System.Drawing.Size(336, 40)
            });
            // Yes and No write bool's text forms "True" and "False" as strings under the same
            // value name; Ask Later leaves that value untouched.
            AddButton("Yes", 12, () => Save("CollectAnalytics", bool.TrueString));
            AddButton("No", 128, () => Save("CollectAnalytics", bool.FalseString));
            // The round-trip "o" format keeps the offset and fractional seconds, so DateTime.Parse
            // can read the time back exactly.
            AddButton("Ask Later", 244, () => Save("AnalyticsAskLater", DateTime.Now.ToString("o")));
        }

        /// <summary>
        /// Buttons are 104 wide at x 12, 128 and 244, which leaves 12-pixel gaps across the
        /// 360-pixel client area.
        /// </summary>
        private void AddButton(string text, int left, Action save) {
            var button = new Button { Text = text, Location = new System.Drawing.Point(left, 70), Size = new System.Drawing.Size(104, 28) };
            button.Click += (_, _) => {
                save();
                Close();
            };
            Controls.Add(button);
        }

        private static void Save(string name, string value) {
            using var key = Registry.CurrentUser.CreateSubKey(@"Software\Dataserv3");
            key.SetValue(name, value);
        }
    }
}
