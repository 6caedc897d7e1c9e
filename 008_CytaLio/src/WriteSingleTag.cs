/*
 * A small form that asks for one new value for a named tag and sends it to the engine as a keypair
 * write at the stored host and port. DisplayForm must be called first. It stores the host, port
 * and tag name in fields that Write reads, then shows the form without blocking the owner.
 * Pressing Write, or Enter through AcceptButton, closes the form only when the engine reports
 * success.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace CytaLio
{
    /// <summary>
    /// Asks for a new value of one tag and writes it to the engine ("/Write?WriteStyle=KEYPAIR&amp;tag=value").
    /// </summary>
    public class WriteSingleTag : Form
    {
        private readonly TextBox valueBox = new TextBox { Dock = DockStyle.Top };
        private readonly Label nameLabel = new Label { Dock = DockStyle.Top, AutoSize = false, Height = 24 };
        private string host;
        private string port;
        private string tagName;

        public WriteSingleTag()
        {
            Text = "Write Tag";
            Size = new Size(460, 140);
            StartPosition = FormStartPosition.CenterParent;
            var write = new Button { Text = "Write", Dock = DockStyle.Bottom };
            // On failure the form stays open, so the value can be corrected and sent again.
            write.Click += (s, e) => { if (Write()) Close(); };
            AcceptButton = write;
            Controls.Add(write);
            Controls.Add(valueBox);
            Controls.Add(nameLabel);
        }

        public void DisplayForm(string host, string port, string tagName, IWin32Window owner)
        {
            this.host = host;
            this.port = port;
            this.tagName = tagName;
            nameLabel.Text = tagName;
            Show(owner);
        }

        /// <summary>Sends the write; the engine's message is shown when it refuses it.</summary>
        private bool Write()
        {
            var response = new DataSet();
            try
            {
                // int.Parse throws on a port that is not a number, and the catch below shows that
                // message. Only the typed value is escaped; the tag name goes into the query as it
                // stands.
                AlveZa.Extensions.ReadBeltadorEngineXML(response, host, int.Parse(port),
                    $"/Write?WriteStyle=KEYPAIR&{tagName}={Uri.EscapeDataString(valueBox.Text)}");
                DataRow row = response.Tables["Response"].Rows[0];
                // A ResponseStatus of "1" counts as success; any other status shows ObjectData as
                // the engine's message. A reply without a Response table or row throws, and the
                // catch shows that instead.
                if (Convert.ToString(row["ResponseStatus"]) == "1") return true;
                MessageBox.Show(this, Convert.ToString(row["ObjectData"]), Text);
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, Text);
            }
            return false;
        }
    }
}
